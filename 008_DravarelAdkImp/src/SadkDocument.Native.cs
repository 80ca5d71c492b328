/*
 * Wraps native kernel documents for the ADK. An application-owned document registers itself with
 * its application and shares that application's session lock, while a read-only one takes the
 * session lock its caller passes in. Layers and windows are looked up by link number or by name,
 * and a failed lookup throws. Save reads the path the kernel holds and hands it to SaveAs, which
 * writes under a document interlock and then marks the document owned.
 */
using System;
using System.Threading;
using AdkKernel;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    /// <summary>A document owned by the application: created, opened from a file or read from a stream.</summary>
    internal partial class SadkDocument
    {
        internal unsafe SadkDocument(AdkApplication application, AdkDoc* nativeDocument, FileState fileState)
        {
            this.m_application = application;
            this.m_gdsDocument = nativeDocument;
            this.m_fileState = fileState;
            // Each document gets its own reader-writer lock, but the session lock is the
            // application's, so all documents of one application share it.
            this.m_documentRwl = new ReaderWriterLock();
            this.m_sessionRwl = application.m_weft;
            this.m_inConversation = dummyConversation;
            application.m_documents.Add(this);
            // The wrapper is built only for what its constructor does, and no reference to it is
            // kept here.
            new Document(this);
        }

        public override Layer OpenLayer(int linkNumber, RequiredFileState requiredState)
        {
            if (requiredState == RequiredFileState.Owned)
                checkOwned(OpenLayerString);
            AdkLayer layer = layerOfLink(linkNumber);
            // A link number that matches no layer yields null, which is turned into an
            // out-of-range error naming the number.
            if (layer == null)
                throw new ArgumentOutOfRangeException("linkNumber", linkNumber, "no such layer");
            return layer;
        }

        public override Window OpenWindow(string name, RequiredFileState requiredState)
        {
            if (requiredState == RequiredFileState.Owned)
                checkOwned(OpenWindowString);
            // The window is searched among the window children of record 0 by its name field, and
            // ulong.MaxValue means no match. Each call returns a new AdkWindow.
            ulong rec = FindChild(0, RecKind.Window, "name", name);
            if (rec == ulong.MaxValue)
                throw new ArgumentOutOfRangeException("name", name, "no such window");
            return new AdkWindow(this, this, rec);
        }

        /// <summary>Saves to the file the document was opened from or last saved as.</summary>
        public override unsafe void Save()
        {
            checkOwned(SaveDocumentMustBeOwnedString);
            string path;
            // The interlock covers only the path read, so it is released before SaveAs opens its
            // own interlock.
            using (DocInterlock l = new DocInterlock(this, false, false))
                path = AdkNative.PathOf(l.adkDoc());
            if (path == null)
                throw new InvalidOperationException("the document has no file yet: save it with SaveAs");
            SaveAs(path);
        }

        public override unsafe void SaveAs(string pathname)
        {
            if (pathname == null)
                throw new ArgumentNullException("pathname");
            if (this.m_disposed)
                throw new ObjectDisposedException(typeof(Document).FullName);
            using (DocInterlock l = new DocInterlock(this, true, true))
                AdkNative.Save(l.adkDoc(), System.IO.Path.GetFullPath(pathname));
            // This is reached only when the native save returns without throwing, so a failed save
            // leaves the file state unchanged.
            this.m_fileState = FileState.Owned;
        }
    }

    partial class ConstDocument
    {
        /// <summary>Wraps a native document that this session does not own; it is never released here.</summary>
        internal unsafe ConstDocument(ISession session, ReaderWriterLock sessionLock, ConstMGDSDocument* nativeDocument)
        {
            this.m_session = session;
            this.m_gdsDocument = (AdkDoc*)nativeDocument;
            // A wrapped foreign document is read-only from the start, and nothing here changes
            // that.
            this.m_fileState = FileState.ReadOnly;
            this.m_documentRwl = new ReaderWriterLock();
            this.m_sessionRwl = sessionLock;
            this.m_inConversation = noConversation;
            new Document(this);
        }

        static void noConversation() { }

        protected override unsafe void DisposeUnmanaged()
        {
            this.m_gdsDocument = null;
        }
    }
}
