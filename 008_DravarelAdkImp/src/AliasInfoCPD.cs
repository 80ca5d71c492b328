/*
 * Read-only alias that exposes a name, a path or URI and an expandable flag. Every setter, and
 * Delete, throws NotSupportedException.
 */
using System;
using System.Runtime.InteropServices;

namespace Dravarel.AdkImp
{
    class AliasInfoCPD : Dravarel.Adk.Alias
    {
        private string m_name;
        private string m_directory;
        private bool m_expandable;
        public override string Name
        {
            get { return m_name; }
            // Assignment is rejected, so a caller that tries to rename this alias gets
            // NotSupportedException.
            set { throw new NotSupportedException(); }
        }
        public override string PathOrUri
        {
            get { return m_directory; }
            set { throw new NotSupportedException(); }
        }
        public override bool Expandable
        {
            // U1 marshals the bool as one byte for interop callers; managed callers see an
            // ordinary bool.
            [return: MarshalAs(UnmanagedType.U1)]
            get { return  m_expandable; }
            [param: MarshalAs(UnmanagedType.U1)]
            set { throw new NotSupportedException(); }
        }
        public override void Delete()
        {
            throw new NotSupportedException();
        }
    }
}
