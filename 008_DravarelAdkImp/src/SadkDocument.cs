/*
 * Concrete document owned by an AdkApplication: its session comes from that application, and
 * disposing it removes it from the application's document collection. Dispose(true) runs its own
 * locked teardown and then the base class's. Dispose(false) frees native state without locks, then
 * runs the base finalizer path.
 */
using System;
using System.Collections.Generic;
using Dravarel.Adk;
using System.IO;
using Dravarel.Adk.Internal;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace Dravarel.AdkImp
{
    [Serializable]
    internal partial class SadkDocument : AdkDocument
    {
        // serializable subtype member initializers are destroyed on deserialization
        internal AdkApplication m_application;

        private void disposeUnmanaged()
        {
            if (false == this.m_disposed)
            {
                this.m_disposed = true;
                this.DisposeUnmanaged();
            }
        }

        /// <summary>
        /// Holds a write-mode DocInterlock while it marks the document disposed, frees native state
        /// and unregisters from the application. When base.Dispose(true) runs next, it finds
        /// m_disposed already set and skips its guarded block, including the Disposed event.
        /// </summary>
        private void raiseDispose()
        {
            DocInterlock VOCAL = new DocInterlock(this);
            try
            {
                if (false == this.m_disposed)
                {
                    this.m_disposed = true;

                    this.DisposeUnmanaged();

                    this.m_application.m_documents.Remove(this);
                    // Session checks m_disposed first, so after this it throws
                    // ObjectDisposedException rather than reading the nulled field.
                    this.m_application = null;
                }
            }
            finally
            {
                VOCAL.Dispose();
            }
        }

        public override ISession Session
        {
            get
            {
                if (this.m_disposed)
                    throw new ObjectDisposedException(typeof(Document).FullName);

                return m_application.GetSession();
            }
        }

        public override void PasteFrom(Stream stream, String basePathOrUri)
        {
            if (this.m_disposed)
                throw new ObjectDisposedException(typeof(Document).FullName);

            throw new NotImplementedException();
        }

        private static void dummyConversation()
        {

        }

#region IDisposable Pattern Members
        [HandleProcessCorruptedStateExceptions]
        protected override void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                // The finally makes the base cleanup run even when raiseDispose throws.
                try
                {
                    this.raiseDispose();
                }
                finally
                {
                    base.Dispose(true);
                }
            }
            else
            {
                // Same guarantee on the finalizer path: the base cleanup runs even if the local
                // one throws.
                try
                {
                    this.disposeUnmanaged();
                }
                finally
                {
                    base.Dispose(false);
                }
            }
        }
#endregion
    }
}
