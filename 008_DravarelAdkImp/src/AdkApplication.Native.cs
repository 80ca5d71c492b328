using System;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using AdkKernel;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    /// <summary>The application's kernel half: it opens, creates and closes the kernel's documents.</summary>
    internal partial class AdkApplication
    {
        /// <summary>
        /// The session owns the application; messages go to the given handlers. The creating thread's
        /// exit disposes it.
        /// </summary>
        internal AdkApplication(ISession session, WarningMessage warning, InformationMessage information, DiagnosticMessage diagnostic)
        {
            this.m_session = session;
            this.m_weft = new ReaderWriterLock();
            this.m_documents = new AdkDocumentCollection();
            this.m_warning = warning;
            this.m_information = information;
            this.m_diagnostic = diagnostic;
            this.m_thread = Thread.CurrentThread;
            Application.ThreadExit += new EventHandler(this.onThreadExit);
        }

        /// <summary>Closes every document the application still holds.</summary>
        private void disposeUnmanaged()
        {
            AdkDocumentCollection documents = this.m_documents;
            if (documents == null)
                return;
            foreach (Document doc in new System.Collections.ArrayList(documents))
                doc.Close();
        }

        /// <summary>
        /// Opens a drawing file. ReadOnly opens it read-only; OwnIfPossible owns it when the file may
        /// be written; Owned refuses a file that may not. Failures are reported as errors and thrown.
        /// </summary>
        internal unsafe Document OpenDocument(string pathname, RequiredFileState requiredState)
        {
            if (this.m_disposed)
                throw new ObjectDisposedException("Dravarel.Adk.AdkApplication");
            this.traceMessage("Opening " + pathname);
            try
            {
                bool writable = (File.GetAttributes(pathname) & FileAttributes.ReadOnly) == 0;
                if (requiredState == RequiredFileState.Owned && !writable)
                    throw new UnauthorizedAccessException(pathname + " is read-only");
                AdkDoc* doc = AdkNative.OpenDocument(pathname);
                FileState state = requiredState != RequiredFileState.ReadOnly && writable ? FileState.Owned : FileState.ReadOnly;
                return new SadkDocument(this, doc, state).Document;
            }
            catch (Exception e)
            {
                this.RaiseError(pathname + ": " + e.Message);
                throw;
            }
        }

        internal unsafe Document CreateDocument(string name)
        {
            if (this.m_disposed)
                throw new ObjectDisposedException("Dravarel.Adk.AdkApplication");
            return new SadkDocument(this, AdkNative.CreateDocument(name), FileState.Owned).Document;
        }

        /// <summary>A new document named name, holding the drawing read from the stream.</summary>
        internal unsafe Document CreateDocument(string name, Stream stream, string basePathOrUri)
        {
            if (this.m_disposed)
                throw new ObjectDisposedException("Dravarel.Adk.AdkApplication");
            return new SadkDocument(this, AdkNative.ReadDocument(name, stream), FileState.Owned).Document;
        }
    }
}
