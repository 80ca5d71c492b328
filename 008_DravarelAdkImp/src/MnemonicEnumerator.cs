/*
 * Steps through mnemonics one at a time. Next moves the index and asks extract for the mnemonic at
 * the new position, while Mnemonic returns the current one without moving.
 */
using System;
using System.Collections.Generic;

namespace Dravarel.AdkImp
{
    sealed partial class MnemonicEnumerator : Dravarel.Adk.Internal.MnemonicEnumerator
    {
        AdkDocument m_document;
        List<IntPtr> m_styles;
        int m_index;
        AdkMnemonic m_style;

        public override Dravarel.Adk.Mnemonic Mnemonic
        {
            get { return this.m_style; }
        }

        public sealed override Dravarel.Adk.Mnemonic Next ()
        {
            // After extract yields null, the index stays put and every later Next returns null.
            if (this.m_style != null)
            {
                this.m_index = this.m_index + 1;
                this.m_style = this.extract ();
            }
            return this.m_style;
        }
    }
}
