/*
 * Serializable document variant that exposes its session but rejects opening layers or windows and
 * saving. Each of these operations throws InvalidOperationException.
 */
using Dravarel.Adk;
using System;

namespace Dravarel.AdkImp
{
    [Serializable]
    partial class ConstDocument : AdkDocument
    {
        private ISession m_session;
        public override ISession Session
        {
            get
            {
                return this.m_session;
            }
        }

        /// <summary>
        /// The return null is never reached; it satisfies the return type because the compiler
        /// cannot tell that the helper always throws.
        /// </summary>
        public override Layer OpenLayer (int linkNumber, RequiredFileState requiredState) { throwNoModificationsPossible (); return null; }
        public override Window OpenWindow (string name, RequiredFileState requiredState) { throwNoModificationsPossible (); return null; }
        public override void Save () {throwNoModificationsPossible (); }
        public override void SaveAs (string pathname) {throwNoModificationsPossible (); }
        private static void throwNoModificationsPossible() { throw new System.InvalidOperationException (); }
    }
}
