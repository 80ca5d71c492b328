/*
 * Gives light style wrappers value equality on their document and native name pointer, and builds
 * the hash code from the same two fields.
 */
using System;
using Dravarel.Adk;
using System.Runtime.InteropServices;

namespace Dravarel.AdkImp
{
    partial class AdkLightstyle : Dravarel.Adk.Lightstyle
    {
        AdkDocument m_document;
        IntPtr m_name;

        [return: MarshalAs(UnmanagedType.U1)]
        public override bool Equals (Dravarel.Adk.Lightstyle other)
        {
            if (other == null)
                return false;

            Type otherType = other.GetType ();
            // Exact runtime types must match, so a derived instance never equals a base one.
            if (this.GetType () != otherType)
                return false;

            AdkLightstyle style = (AdkLightstyle) other;
            // The names are compared as IntPtr values, so equality needs the same pointer, not
            // equal text.
            return (
                style.m_document == this.m_document &&
                style.m_name == this.m_name) ? true : false;
        }

        public override int GetHashCode ()
        {
            return
                this.m_document.GetHashCode () ^
                this.m_name.GetHashCode ();
        }
    }
}
