/*
 * Steps through character styles one at a time. Next moves the index and asks extract for the
 * style at the new position, while Charstyle returns the current style without moving.
 */
using System;
using System.Collections.Generic;

namespace Dravarel.AdkImp
{
    sealed partial class CharstyleEnumerator : Dravarel.Adk.Internal.CharstyleEnumerator
    {
        AdkDocument m_document;
        List<IntPtr> m_styles;
        int m_index;
        AdkCharstyle m_style;

        public override Dravarel.Adk.Charstyle Charstyle
        {
            get { return this.m_style; }
        }

        public sealed override Dravarel.Adk.Charstyle Next ()
        {
            // Once extract yields null, Next stops advancing and returns null on every later call.
            if (this.m_style != null)
            {
                this.m_index = this.m_index + 1;
                this.m_style = this.extract ();
            }
            return this.m_style;
        }
    }
}
