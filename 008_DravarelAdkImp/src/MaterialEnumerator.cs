/*
 * Steps through materials one at a time. Next moves the index and asks extract for the material at
 * the new position, while Material returns the current one without moving.
 */
using System;
using System.Collections.Generic;

namespace Dravarel.AdkImp
{
    sealed partial class MaterialEnumerator : Dravarel.Adk.Internal.MaterialEnumerator
    {
        AdkDocument m_document;
        List<IntPtr> m_styles;
        int m_index;
        AdkMaterial m_style;

        public override Dravarel.Adk.Material Material
        {
            get { return this.m_style; }
        }

        public sealed override Dravarel.Adk.Material Next ()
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
