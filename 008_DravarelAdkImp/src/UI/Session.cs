/*
 * Offers an ADK application to Windows Forms as a component. The application is created with this
 * session's warning, information and diagnostic callbacks, and the session becomes the global one.
 * Opening, creating and finding documents go through the ISessionHelper members, which forward to
 * the application. Warnings and information messages are raised as events, synchronously, from the
 * application's callbacks.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using Dravarel.Adk.Internal;
using Dravarel.AdkImp;

namespace Dravarel.Adk.UI
{
    /// <summary>
    /// The ADK session as a component a form can hold: it opens and creates documents through the
    /// application and passes the application's warnings and information on as events.
    /// </summary>
    [DesignerCategory("Component")]
    public class Session : Component, ISession, ISessionHelper
    {
        public delegate void WarningEventHandler(object sender, WarningEventArgs e);
        public delegate void InformationEventHandler(object sender, InformationEventArgs e);

        public class WarningEventArgs : EventArgs
        {
            public WarningEventArgs(string message) { Message = message; }
            public string Message { get; private set; }
        }

        public class InformationEventArgs : EventArgs
        {
            public InformationEventArgs(string message) { Message = message; }
            public string Message { get; private set; }
        }

        public event WarningEventHandler Warning;
        public event InformationEventHandler Information;

        /// <summary>
        /// The application is created with the session and disposed with it, and the document
        /// members here forward to it.
        /// </summary>
        private readonly AdkApplication m_application;
        private bool m_showDiagnostics;
        private bool m_checkFilesOnOpen;
        /// <summary>
        /// Folder paths start empty and are never null, because setting null stores an empty
        /// string.
        /// </summary>
        private string m_fontFolder = "";
        private string m_rendererFileFolder = "";

        public Session()
        {
            // The callbacks passed here are this session's own methods. Globals always holds the
            // most recently constructed session.
            m_application = new AdkApplication(this, onWarning, onInformation, onDiagnostic);
            Globals.Session = this;
        }

        void onWarning(string message)
        {
            // The event is copied to a local before the null check, so a handler removed on
            // another thread cannot leave a null to be called.
            WarningEventHandler ev = Warning;
            if (ev != null) ev(this, new WarningEventArgs(message));
        }

        void onInformation(string message)
        {
            InformationEventHandler ev = Information;
            if (ev != null) ev(this, new InformationEventArgs(message));
        }

        /// <summary>Diagnostic trace messages reach the Information event while ShowDiagnostics is on.</summary>
        void onDiagnostic(string message)
        {
            // With ShowDiagnostics off, a diagnostic is discarded, not queued for later.
            if (m_showDiagnostics) onInformation(message);
        }

        [Description("The vector-font directory"), Category("Behavior")]
        public string FontFolder { get { return m_fontFolder; } set { m_fontFolder = value ?? ""; } }

        [Description("The renderer file directory"), Category("Behavior")]
        public string RendererFileFolder { get { return m_rendererFileFolder; } set { m_rendererFileFolder = value ?? ""; } }

        /// <summary>
        /// The flag is read on each diagnostic, so a change takes effect from the next message.
        /// </summary>
        [Description("Controls the generation of diagnostic trace messages, mainly for support purposes"), Category("Behavior")]
        public bool ShowDiagnostics { get { return m_showDiagnostics; } set { m_showDiagnostics = value; } }

        [Description("Controls whether documents are checked for validity when opened"), Category("Behavior")]
        public bool CheckFilesOnOpen { get { return m_checkFilesOnOpen; } set { m_checkFilesOnOpen = value; } }

        [Browsable(false)]
        public DocumentCollection Documents { get { return m_application.Documents; } }

        [Description("Represents the size of the raster tile cache, as a fraction of the size of the computer's memory"), Category("Behavior")]
        public double RasterCache
        {
            // Both accessors go straight to the application, so the component keeps no copy of the
            // value.
            get { return m_application.RasterCacheSize; }
            set { m_application.RasterCacheSize = value; }
        }

        IGlobals ISessionHelper.GlobalsImp { get { return m_application.GlobalsImp; } }

        Document ISessionHelper.OpenDocument(string pathname, RequiredFileState requiredState)
        {
            // The required file state is passed through unchanged to the application's open.
            return m_application.OpenDocument(pathname, requiredState);
        }

        Document ISessionHelper.CreateDocument(string name, Stream stream, string basePathOrUri)
        {
            return m_application.CreateDocument(name, stream, basePathOrUri);
        }

        Document ISessionHelper.CreateDocument(string name)
        {
            return m_application.CreateDocument(name);
        }

        /// <summary>
        /// The native pointer is handed to the application as it is. FindDocument and TempDocument
        /// differ only in which application method answers.
        /// </summary>
        IDocumentHelper ISessionHelper.FindDocument(IntPtr nativeDocument) { return m_application.FindDocument(nativeDocument); }

        IDocumentHelper ISessionHelper.TempDocument(IntPtr nativeDocument) { return m_application.TempDocument(nativeDocument); }

        /// <summary>A viewer's id is its window handle.</summary>
        IViewer ISessionHelper.FindViewer(IntPtr viewerId) { return Control.FromHandle(viewerId) as IViewer; }

        /// <summary>A session of its own holds no conversation with a running CAD program, so there is none to start.</summary>
        void ISessionHelper.StartLightConversation() { }

        /// <summary>
        /// Closing likewise has nothing to end.
        /// </summary>
        void ISessionHelper.CloseLightConversation() { }

        protected override void Dispose(bool disposing)
        {
            // The application is disposed only on an explicit Dispose, not when disposing is
            // false.
            if (disposing)
                ((IDisposable)m_application).Dispose();
            base.Dispose(disposing);
        }
    }
}
