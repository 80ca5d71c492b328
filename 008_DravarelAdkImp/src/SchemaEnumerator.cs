/*
 * Steps through schemas one at a time. Next moves the index and asks extract for the schema at the
 * new position, while Schema returns the current one without moving.
 */
using System;
using System.Collections.Generic;

namespace Dravarel.AdkImp
{
    sealed partial class SchemaEnumerator : Dravarel.Adk.Internal.SchemaEnumerator
    {
        AdkDocument m_document;
        List<IntPtr> m_styles;
        int m_index;
        AdkSchema m_style;


        public override Dravarel.Adk.Schema Schema
        {
            get { return this.m_style; }
        }

        public sealed override Dravarel.Adk.Schema Next ()
        {
            // Once extract yields null, Next stops advancing and keeps returning null.
            if (this.m_style != null)
            {
                this.m_index = this.m_index + 1;
                this.m_style = this.extract ();
            }
            return this.m_style;
        }
    }
}
