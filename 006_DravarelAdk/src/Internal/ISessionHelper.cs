using System;
using System.IO;

using Dravarel.Adk.UI;

namespace Dravarel.Adk.Internal {
    /// <summary>
    /// Extends the public session with document and viewer lookup by native handle.
    /// </summary>
    internal interface ISessionHelper : ISession {
        IGlobals GlobalsImp { get; }

        /// <summary>
        /// The requiredState argument tells the session what file state the document must be opened
        /// in.
        /// </summary>
        Document OpenDocument(string pathname, RequiredFileState requiredState);

        /// <returns> created document
        /// </returns>
        Document CreateDocument(string name, Stream stream, string basePathOrUri);

        /// <returns> created document
        /// </returns>
        Document CreateDocument(string name);

        /// <returns> document with ocd implementation, or null
        /// </returns>
        IDocumentHelper FindDocument(IntPtr nativeDocument);
        /// <summary>
        /// Unlike FindDocument, this returns a temporary document helper for a native handle.
        /// </summary>
        IDocumentHelper TempDocument(IntPtr nativeDocument);
        /// <summary>
        /// Viewers are looked up by a native viewer id.
        /// </summary>
        IViewer FindViewer(IntPtr viewerId);

        /// <summary>
        /// Start and close should be called as a pair.
        /// </summary>
        void StartLightConversation();
        void CloseLightConversation();
    }
}
