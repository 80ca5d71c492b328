/*
 * Holds the application-level state for the ADK layer: the session, a shared ReaderWriterLock, the
 * owned document collection and the message callbacks. Callers report warnings, errors and
 * backup-opened paths through the Raise methods, which forward each message to whatever delegate
 * is stored at that moment. Warnings and errors also pass through the diagnostic trace first.
 * FindDocument maps a native document pointer to a managed wrapper: it looks first among owned
 * documents, then among weakly held read-only wrappers, and creates a new wrapper when neither
 * matches. Teardown runs from Dispose, or from onThreadExit when the stored creator thread exits.
 * It clears the document, session, callback and thread references.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Dravarel.Adk;
using Dravarel.Adk.Internal;
using System.IO;
using System.Security.Policy;
using System.Threading;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using VELVOVO;
using MGDS14M5;

namespace Dravarel.AdkImp
{
    internal partial class AdkApplication : IDisposable
    {

        public delegate void DiagnosticMessage(string message);

        public unsafe delegate void HoverSnapHandler(SNAP* nativeSnap, int hoverSnapper);

        public event HoverSnapHandler
            HoverSnap;

        [SpecialName]
        protected unsafe void raise_HoverSnap(SNAP* nativeSnap, int hoverSnapper)
        {
            // Copying the event into a local before the null test means a subscriber removed on
            // another thread between the test and the call cannot cause a NullReferenceException.
            HoverSnapHandler ev = HoverSnap;

            if (null != ev)
                ev(nativeSnap, hoverSnapper);
        }

        public delegate void InformationMessage(string message);

        public delegate void WarnBackupOpenedPath(string pathname);

        public delegate void WarningMessage(string message);

        /// <summary>
        /// Sends the message to the diagnostic trace first, then to the stored information callback
        /// if one is set; with no callbacks set it does nothing.
        /// </summary>
        internal void RaiseWarning(string message)
        {
            this.traceMessage(message);

            InformationMessage ev = this.m_information;

            if (null != ev)
                ev(message);
        }

        /// <summary>
        /// Same shape as RaiseWarning: trace first, then the stored warning callback if any.
        /// </summary>
        internal void RaiseError(string message)
        {
            this.traceMessage(message);

            WarningMessage ev = this.m_warning;

            if (null != ev)
                ev(message);
        }

        /// <summary>
        /// Unlike the two methods above, this one does not go through traceMessage, so backup paths
        /// never reach the diagnostic delegate.
        /// </summary>
        internal void RaiseWarnBackupOpened(string filespec)
        {
            WarnBackupOpenedPath ev = this.m_backupOpened;

            if (null != ev)
                ev(filespec);
        }

        /// <summary>
        /// Every RaiseWarning and RaiseError call passes through here; when no diagnostic delegate
        /// is stored the message is simply dropped.
        /// </summary>
        internal void traceMessage(string message)
        {
            DiagnosticMessage ev = this.m_diagnostic;

            if (null != ev)
                ev(message);
        }

        /// <summary>
        /// Same behaviour as raise_HoverSnap; both copy the event to a local before testing it for
        /// null.
        /// </summary>
        internal unsafe void RaiseHoverSnap(SNAP* snap, int lParam)
        {
            HoverSnapHandler ev = this.HoverSnap;

            if (null != ev)
                ev(snap, lParam);
        }


        /// <summary>
        /// Builds a new AppDomain rooted at a directory and returns its numeric Id. With a null
        /// pointer the base comes from MGDSServices.ResolveFilePath; otherwise the null-terminated
        /// UTF-16 string is read into a managed String. For a base of C:\Plugins\Tools the domain
        /// is named Tools and its ApplicationBase is the full path. The domain object itself is not
        /// kept, so callers can identify it only by the returned Id.
        /// </summary>
        internal unsafe uint CreatePluginAppDomain(char* szApplicationBase)
        {
            DirectoryInfo di = (szApplicationBase == null)
                                   ? new DirectoryInfo(MGDSServices.ResolveFilePath("%GDS_ADK_HOME%, Plugin"))
                                   : new DirectoryInfo(new String(szApplicationBase));

            var adkPluginDomainSetup = new AppDomainSetup();
            adkPluginDomainSetup.ApplicationBase = di.FullName;
            adkPluginDomainSetup.ApplicationName = di.Name;

            var adkPluginDomain = AppDomain.CreateDomain(adkPluginDomainSetup.ApplicationName,
                                                         null,
                                                         adkPluginDomainSetup);

            return (uint)adkPluginDomain.Id;
        }

        internal ISession GetSession()
        {
            return m_session;
            }

        /// <summary>
        /// Windows Forms raises Application.ThreadExit for each exiting thread that ran a message
        /// loop, hence the thread comparison below; disposeManaged unsubscribes this handler.
        /// </summary>
        private void onThreadExit(Object sender, System.EventArgs e)
        {
            // only kill ourselves if the windows thread that created us is exiting
            if (this.m_thread == Thread.CurrentThread)
                ((IDisposable)this).Dispose();
        }

        /// <summary>
        /// Finalizer-side cleanup: it releases only native resources, and only while m_disposed is
        /// still false; it leaves m_disposed unchanged.
        /// </summary>
        private void finalizeUnmanaged()
        {
            if (!this.m_disposed)
                this.disposeUnmanaged();
        }

        private void disposeManaged()
        {
            // Locking this object makes concurrent Dispose calls run one at a time. Setting
            // m_disposed before any teardown means a second caller, and a later finalizeUnmanaged,
            // both skip the work.
            lock (this)
            {
                if (!this.m_disposed)
                {
                    this.m_disposed = true;

                    this.disposeUnmanaged();

                    // get rid of thread ref so we don't add more than one handler
                    Application.ThreadExit -= new EventHandler(this.onThreadExit);

                    // clean up any references to our wrappers so we don't cause leaks
                    this.m_documents = null;

                    this.m_session = null;

                    this.m_warning = null;
                    this.m_information = null;
                    this.m_diagnostic = null;
                    this.m_backupOpened = null;
                    this.m_thread = null;
                }
            }
        }

        /// <summary>
        /// Dispose(true) from client code takes the locked managed path, which also releases native
        /// resources; Dispose(false) takes only the native-resource path.
        /// </summary>
        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                this.disposeManaged();
            }
            else
            {
                // get rid of unmanaged stuff
                this.finalizeUnmanaged();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            // Take yourself off the Finalization queue
            // to prevent finalization code for this object
            // from executing a second time.
            GC.SuppressFinalize(this);
        }

        #region Private Members

        /// <summary>
        /// Session handed out by GetSession and passed to every ConstDocument wrapper that
        /// FindDocument and TempDocument create.
        /// </summary>
        internal ISession m_session;
        [NonSerialized]
        internal unsafe AdkApp* m_gdsApplication;
        /// <summary>
        /// Lock passed to each ConstDocument wrapper alongside the session.
        /// </summary>
        [NonSerialized]
        internal ReaderWriterLock m_weft;
        [NonSerialized]
        internal bool m_disposed;
        [NonSerialized]
        internal AdkDocumentCollection m_documents;
        [NonSerialized]
        internal WarningMessage m_warning;
        [NonSerialized]
        internal InformationMessage m_information;
        [NonSerialized]
        internal DiagnosticMessage m_diagnostic;
        [NonSerialized]
        internal WarnBackupOpenedPath m_backupOpened;
        [NonSerialized]
        internal AdkLicense m_license;
        [NonSerialized]
        internal AdkGlobals m_globals;
        /// <summary>
        /// Thread compared in onThreadExit; cleared on dispose.
        /// </summary>
        [NonSerialized]
        private Thread m_thread;

        #endregion

#region "other* documents"
        /// <summary>
        /// Weak references let the read-only wrappers created by FindDocument be collected once
        /// nothing else uses them. A collected entry has a null Target and is skipped. The list is
        /// created on the first miss.
        /// </summary>
        private List<WeakReference> m_otherDocs;
#endregion

        public IGlobals GlobalsImp
        {
            get
            {
                // Created on the first read and reused on every later read.
                return this.m_globals ?? (this.m_globals = new AdkGlobals());
        }
        }

        [Description("Gets all the open Documents for this Application")]
        [Category("Behavior")]
        public Adk.DocumentCollection Documents
        {
            get
            {
                // Both this getter and RasterCacheSize check m_disposed first, so after Dispose
                // they throw instead of returning the nulled collection or reaching native code.
                if (this.m_disposed)
                    throw new System.ObjectDisposedException("Dravarel.Adk.AdkApplication");

                return this.m_documents;
            }
        }

        [Description("Represents the size of the raster tile cache, as a fraction of the size of the computer's memory")]
        [Category("Behavior")]
        public double RasterCacheSize
        {
            get
            {
                if (this.m_disposed)
                    throw new System.ObjectDisposedException("Dravarel.Adk.AdkApplication");

				// Getter and setter forward to Module1.dlm and Module1.dll after the disposal
				// check; no range check is applied here.
				return Module1.dlm();
            }
            set
            {
                if (this.m_disposed)
                    throw new System.ObjectDisposedException("Dravarel.Adk.AdkApplication");
                Module1.dll(value);
            }
        }

        public override String ToString()
        {
            return "Dravarel.Adk.AdkApplication  ^ STCK *";
        }

        /// <summary>
        /// Finds or creates the managed wrapper for a native document pointer in three steps: owned
        /// documents, then cached read-only wrappers, then a new read-only wrapper cached weakly.
        /// Repeated calls with the same pointer return the same wrapper while that wrapper stays
        /// reachable.
        /// </summary>
        public unsafe IDocumentHelper FindDocument(IntPtr nativeDocument)
        {
            // search for it in our list...
            foreach (object obj in this.m_documents)
            {
                // GDS object limitations require the cast up front
                AdkDocument doc = (AdkDocument)((Document)obj).Helper;

                // Matching is by the native tag; a Helper that is not an AdkDocument makes the
                // cast above throw InvalidCastException.
                if (doc.mgdsDocumentTag() == nativeDocument)
                    return doc;
            }

            // ...then in the other* list...
            List<WeakReference> otherDocList = this.m_otherDocs;

            if (null != otherDocList)
            {
                foreach (WeakReference outer in otherDocList)
                {
                    // Target is null once the wrapper has been collected, so the null test guards
                    // the tag call.
                    ConstDocument doc = (ConstDocument)outer.Target;
                    if (null != doc && doc.mgdsDocumentTag() == nativeDocument)
                        return doc;
            }
            }

            // ...otherwise create a new wrapper for it
            if (null == this.m_otherDocs)
                this.m_otherDocs = new List<WeakReference>();

            ConstDocument newDoc = new ConstDocument(this.m_session, this.m_weft, (ConstMGDSDocument*)nativeDocument.ToPointer());

            this.m_otherDocs.Add(new WeakReference(newDoc));


            return newDoc;
        }

        /// <summary>
        /// Always makes a fresh wrapper and records it nowhere, so FindDocument will not return it
        /// and two calls give two distinct objects.
        /// </summary>
        public unsafe IDocumentHelper TempDocument(IntPtr nativeDocument)
        {
            // create a new wrapper for it
            return new ConstDocument(this.m_session, this.m_weft, (ConstMGDSDocument*)nativeDocument.ToPointer());
        }
    }
}
