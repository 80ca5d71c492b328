/*
 * Steps through light styles one at a time. Next moves the index and asks extract for the style at
 * the new position, while Lightstyle returns the current style without moving.
 */
using System;
using System.Collections.Generic;

namespace Dravarel.AdkImp
{
    sealed partial class LightstyleEnumerator : Dravarel.Adk.Internal.LightstyleEnumerator
    {
        AdkDocument m_document;
        List<IntPtr> m_styles;
        int m_index;
        AdkLightstyle m_style;

        public override Dravarel.Adk.Lightstyle Lightstyle
        {
            get { return this.m_style; }
        }

        public sealed override Dravarel.Adk.Lightstyle Next ()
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
