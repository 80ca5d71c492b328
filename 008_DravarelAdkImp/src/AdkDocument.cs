/*
 * Supplies the locking and disposal scaffolding for the managed document wrappers. Two
 * ReaderWriterLocks guard the native state: a session lock and one lock per document. AppInterlock
 * takes the session lock for writing. DocInterlock takes the session lock for reading, then the
 * document lock for reading or writing. Both release their locks on Dispose. AdkDocument is the
 * abstract base wrapper: it checks disposal before many operations, loads its localized exception
 * messages lazily, and hands out enumerators, checkpoints and colour maps built on itself. On
 * Dispose(true) it raises Disposed and frees native state while holding a DocInterlock.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Dravarel.Adk.Internal;
using System.Threading;
using Adk = Dravarel.Adk;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using VELVOVO;
using System.Resources;

namespace Dravarel.AdkImp
{
	/// <summary>
	/// Holds the session lock for writing for as long as the object lives, so DocInterlock
	/// constructors that take the session reader lock wait until it is disposed. Dispose must run
	/// once per instance, on the acquiring thread, because each run releases one writer-lock hold.
	/// </summary>
	internal class AppInterlock : IDisposable
	{
		private ReaderWriterLock appLock;
		public AppInterlock(ReaderWriterLock appLock)
		{
			this.appLock = appLock;
			// AcquireWriterLock while this thread holds a reader lock would wait on itself, so the
			// assert catches that in debug builds. A timeout of -1 means wait indefinitely.
			System.Diagnostics.Debug.Assert(!this.appLock.IsReaderLockHeld);

			this.appLock.AcquireWriterLock(-1);
		}

		/// <summary>
		/// Runs the document's conversation check before locking, so if the check throws, no lock
		/// has been taken. Only the session lock is taken, not the document's own lock.
		/// </summary>
		public AppInterlock(AdkDocument doc)
		{
			appLock = doc.m_sessionRwl;
			doc.m_inConversation();

			appLock.AcquireWriterLock(-1);
		}

		private void disposeUnmanaged()
		{
			appLock.ReleaseWriterLock();
		}

		protected virtual void Dispose([System.Runtime.InteropServices.MarshalAs(
										   System.Runtime.InteropServices.UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				// clean up any managed resources here
				// (e.g. GDI+ objects, forms, etc.)
				this.disposeUnmanaged();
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
	}


    /// <summary>
    /// Holds the session lock for reading plus one document's lock. This lets work on separate
    /// documents proceed together while an AppInterlock shuts it all out. Locks are taken session
    /// first, document second, and released in reverse order.
    /// </summary>
    internal class DocInterlock : IDisposable
    {
        private ReaderWriterLock appLock;
        private ReaderWriterLock docLock;
        private unsafe AdkDoc* m_gdsDocument;
        /// <summary>
        /// Selects which document-lock release disposeUnmanaged performs; it must match the mode
        /// used at acquisition.
        /// </summary>
        private Boolean docWriteLock;

        /// <summary>
        /// Write-mode constructor used by the dispose paths. On an already disposed document it
        /// takes no locks and nulls its fields, so Dispose does nothing and adkDoc returns null
        /// instead of throwing.
        /// </summary>
        public unsafe DocInterlock(AdkDocument doc)
        {
            this.appLock = doc.m_sessionRwl;
            this.docLock = doc.m_documentRwl;
            this.m_gdsDocument = doc.m_gdsDocument;
            this.docWriteLock = true;

            if (doc.m_disposed)
            {
                this.appLock = null;
                this.docLock = null;
                this.m_gdsDocument = null;

            }
            else
            {
                System.Diagnostics.Debug.Assert(!this.docLock.IsReaderLockHeld);

                this.appLock.AcquireReaderLock(-1);

                this.docLock.AcquireWriterLock(-1);
            }
        }

        /// <summary>
        /// General constructor. It throws ObjectDisposedException before taking any lock,
        /// optionally runs the conversation check, then takes the session reader lock and the
        /// document lock in the requested mode. With write=false it ends up holding two reader
        /// locks.
        /// </summary>
        public unsafe DocInterlock(AdkDocument doc, Boolean write, Boolean needsConversation)
        {
            this.appLock = doc.m_sessionRwl;
            this.docLock = doc.m_documentRwl;
            this.m_gdsDocument = doc.m_gdsDocument;
            this.docWriteLock = write;

            if (doc.m_disposed)
                throw new ObjectDisposedException(typeof(Dravarel.Adk.Document).FullName);

            if (needsConversation)
                doc.m_inConversation();

            // Only a write request needs this assert: taking another reader lock while holding one
            // is allowed, but the writer lock would block on this thread's own reader hold.
            System.Diagnostics.Debug.Assert(!(this.docWriteLock && this.docLock.IsReaderLockHeld));

            this.appLock.AcquireReaderLock(-1);

            if (this.docWriteLock)
                this.docLock.AcquireWriterLock(-1);
            else
                this.docLock.AcquireReaderLock(-1);
        }

        /// <summary>
        /// Takes no locks of its own and leaves both lock fields null, so Dispose releases nothing.
        /// Access relies on the caller already holding the AppInterlock.
        /// </summary>
        public unsafe DocInterlock(AdkDocument doc, AppInterlock biggerLock)
        {
            this.m_gdsDocument = doc.m_gdsDocument;
            if (null == biggerLock)
                throw (new ArgumentNullException("biggerLock"));
        }

        /// <summary>
        /// Releases in the reverse order of acquisition. The null tests cover the disposed-document
        /// case and the AppInterlock-backed constructor.
        /// </summary>
        private void disposeUnmanaged()
        {
            if (null != this.docLock)
            {
                if (this.docWriteLock)
                    this.docLock.ReleaseWriterLock();
            else
                    this.docLock.ReleaseReaderLock();
            }

            if (null != this.appLock)
                this.appLock.ReleaseReaderLock();
        }


        /// <summary>
        /// Native document pointer captured at construction; null when the first constructor found
        /// the document already disposed.
        /// </summary>
        public unsafe AdkDoc* adkDoc()
        {
            return this.m_gdsDocument;
        }

        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                // clean up any managed resources here
                // (e.g. GDI+ objects, forms, etc.)
                disposeUnmanaged();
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
    }

    [Serializable]
    internal abstract partial class AdkDocument : Adk.Internal.IDocument, Adk.Internal.IDocumentHelper
    {
        #region Public Members
        public abstract Adk.ISession Session
        {
            get;
        }

        #endregion

        #region Protected Members

        /// <summary>
        /// Public wrapper that this helper belongs to. Unlike the fields below it carries no
        /// NonSerialized attribute, so it is included when the object is serialized.
        /// </summary>
        internal Adk.Document m_document;

        [NonSerialized]
        internal unsafe AdkDoc* m_gdsDocument;

        [NonSerialized]
        internal ReaderWriterLock m_documentRwl;

        [NonSerialized]
        internal ReaderWriterLock m_sessionRwl;

        [NonSerialized]
        internal CheckConversation m_inConversation;

        /// <summary>
        /// Localized messages, null until loadLocalizedResources runs. Being NonSerialized, they
        /// are null again after deserialization and reload on first use.
        /// </summary>
        [NonSerialized]
        protected string m_CreateLayerString;
        [NonSerialized]
        protected string m_CreateWindowString;
        [NonSerialized]
        protected string m_OpenWindowString;
        [NonSerialized]
        protected string m_OpenLayerString;
        [NonSerialized]
        protected string m_ProjectWorkspaceLabelString;
        [NonSerialized]
        protected string m_SaveProjectReadOnlyString;
        [NonSerialized]
        protected string m_SaveDocumentMustBeOwnedString;
        [NonSerialized]
        protected string m_SaveDocumentNoPrincipalWindowString;
        [NonSerialized]
        protected string m_SetPrincipalWindowString;
        [NonSerialized]
        protected string m_SetNameString;
        [NonSerialized]
        protected string m_SaveAsString;


        [NonSerialized]
        protected internal bool m_disposed;

        [NonSerialized]
        private Dravarel.Adk.WindowCollection m_windows;
        [NonSerialized]
        private Dravarel.Adk.LayerCollection m_layers;

        #endregion

        #region Public Event Members

        public virtual event EventHandler Disposed;

        #endregion

        #region Protected Event Wrappers

        /// <summary>
        /// Invokes Disposed without a null test, so callers must first check for subscribers, as
        /// raiseDisposed does; with none it would throw NullReferenceException.
        /// </summary>
        [System.Runtime.CompilerServices.SpecialName]
        protected virtual void raise_Disposed(Object sender, EventArgs e)
        {
            this.Disposed(sender, e);
        }

        #endregion

        #region Public Properties

        public virtual Dravarel.Adk.ColorMap ColorMap
        {
            get
            {
                if (this.m_disposed)
                    throw new ObjectDisposedException(typeof(Dravarel.Adk.Document).FullName);

                // A new ColorMapImp bound to this document is built on every read, so two reads
                // give two distinct objects.
                return new ColorMapImp(this);
            }
        }

        #endregion

        #region Protected Methods

        /// <summary>
        /// Fills all eleven message fields in one pass from the Dravarel.AdkImp.Localizable
        /// resources in this assembly, using the current UI culture. GetString returns null for a
        /// missing key, so a missing entry stays null and each later read of its property reloads
        /// everything.
        /// </summary>
        protected void loadLocalizedResources()
        {
            ResourceManager rm = new ResourceManager("Dravarel.AdkImp.Localizable", typeof(AdkDocument).Assembly);

            m_CreateLayerString = rm.GetString("CreateLayer.InvalidOperationException");
            m_CreateWindowString = rm.GetString("CreateWindow.InvalidOperationException");
            m_OpenWindowString = rm.GetString("OpenWindow.InvalidOperationException");
            m_OpenLayerString = rm.GetString("OpenLayer.InvalidOperationException");
            m_ProjectWorkspaceLabelString = rm.GetString("ProjectWorkspaceLabel.InvalidOperationException");
            m_SaveProjectReadOnlyString = rm.GetString("SaveProjectReadOnly.InvalidOperationException");
            m_SaveDocumentMustBeOwnedString = rm.GetString("SaveDocumentMustBeOwned.InvalidOperationException");
            m_SaveDocumentNoPrincipalWindowString = rm.GetString("SaveDocumentNoPrincipalWindow.InvalidOperationException");
            m_SetPrincipalWindowString = rm.GetString("SetPrincipalWindow.InvalidOperationException");
            m_SetNameString = rm.GetString("SetName.InvalidOperationException");
            m_SaveAsString = rm.GetString("SaveAs.InvalidOperationException");
        }

        /// <summary>
        /// Returns the localized string for the exception that occurs if the
        /// CreateLayer function is called on an invalid document.
        /// </summary>
        protected string CreateLayerString
        {
            get
            {
                // Each message property loads on first use. The first read of any of them fills
                // all eleven, so the other properties skip the load afterwards.
                if (m_CreateLayerString == null)
                    loadLocalizedResources();
                return m_CreateLayerString;
            }
        }

        /// <summary>
        /// Returns the localized string for the exception that occurs if the
        /// CreateWindow function is called on an invalid document.
        /// </summary>
        protected string CreateWindowString
        {
            get
            {
                if (m_CreateWindowString == null)
                    loadLocalizedResources();
                return m_CreateWindowString;
            }
        }

        /// <summary>
        /// Returns the localized string for the exception that occurs if the
        /// OpenWindow function is called on an invalid document.
        /// </summary>
        protected string OpenWindowString
        {
            get
            {
                if (m_OpenWindowString == null)
                    loadLocalizedResources();
                return m_OpenWindowString;
            }
        }

        /// <summary>
        /// Returns the localized string for the exception that occurs if the
        /// OpenLayer function is called on an invalid document.
        /// </summary>
        protected string OpenLayerString
        {
            get
            {
                if (m_OpenLayerString == null)
                    loadLocalizedResources();
                return m_OpenLayerString;
            }
        }

        /// <summary>
        /// Returns the localized string for the exception that occurs if the
        /// property ProjectWorkspaceLabel is set on an invalid document.
        /// </summary>
        protected string ProjectWorkspaceLabelString
        {
            get
            {
                if (m_ProjectWorkspaceLabelString == null)
                    loadLocalizedResources();
                return m_ProjectWorkspaceLabelString;
            }
        }

        /// <summary>
        /// Returns the localized string for the exception that occurs if the
        /// Save function is called on a readonly project.
        /// </summary>
        protected string SaveProjectReadOnlyString
        {
            get
            {
                if (m_SaveProjectReadOnlyString == null)
                    loadLocalizedResources();
                return m_SaveProjectReadOnlyString;
            }
        }

        /// <summary>
        /// Returns the localized string for the exception that occurs if the
        /// Save function is called on a document that is not owned.
        /// </summary>
        protected string SaveDocumentMustBeOwnedString
        {
            get
            {
                if (m_SaveDocumentMustBeOwnedString == null)
                    loadLocalizedResources();
                return m_SaveDocumentMustBeOwnedString;
            }
        }

        /// <summary>
        /// Returns the localized string for the exception that occurs if the
        /// Save function is called on a document without a primary window.
        /// </summary>
        protected string SaveDocumentNoPrincipalWindowString
        {
            get
            {
                if (m_SaveDocumentNoPrincipalWindowString == null)
                    loadLocalizedResources();
                return m_SaveDocumentNoPrincipalWindowString;
            }
        }

        /// <summary>
        /// Returns the localized string for the exception that occurs if the
        /// set property PrincipalWindow is called on an invalid document.
        /// </summary>
        protected string SetPrincipalWindowString
        {
            get
            {
                if (m_SetPrincipalWindowString == null)
                    loadLocalizedResources();
                return m_SetPrincipalWindowString;
            }
        }

        /// <summary>
        /// Returns the localized string for the exception that occurs if the
        /// set property Name is called on an invalid document.
        /// </summary>
        protected string SetNameString
        {
            get
            {
                if (m_SetNameString == null)
                    loadLocalizedResources();
                return m_SetNameString;
            }
        }

        /// <summary>
        /// Returns the localized string for the exception that occurs if the
        /// SaveAs function is called on an invalid document.
        /// </summary>
        protected string SaveAsString
        {
            get
            {
                if (m_SaveAsString == null)
                    loadLocalizedResources();
                return m_SaveAsString;
            }
        }

        #endregion

        #region Public Methods

        public virtual Adk.Document Document
        {
            // Plain accessors with no disposal check, so the wrapper link stays readable and
            // settable after Dispose.
            get { return this.m_document; }
            set { this.m_document = value; }
        }

        public abstract Adk.Layer OpenLayer(int linkNumber, Adk.RequiredFileState requiredState);
        public abstract Adk.Window OpenWindow(String name, Adk.RequiredFileState requiredState);

        public abstract void Save();
        public abstract void SaveAs(String pathname);

        public virtual Dravarel.Adk.Layer CreateLayer(Dravarel.Adk.Layer existing)
        {
            if (this.m_disposed)
                throw new ObjectDisposedException(typeof(Dravarel.Adk.Document).FullName);

            throw new NotImplementedException();
        }

        public virtual void Adopt(Dravarel.Adk.Window existing)
        {
            if (this.m_disposed)
                throw new ObjectDisposedException(typeof(Dravarel.Adk.Document).FullName);

            throw new NotImplementedException();
        }

        public virtual void Adopt(Dravarel.Adk.Layer existing)
        {
            if (this.m_disposed)
                throw new ObjectDisposedException(typeof(Dravarel.Adk.Document).FullName);

            throw new NotImplementedException();
        }

        public virtual Dravarel.Adk.Window CreateWindow(String name, Dravarel.Adk.Window existing)
        {
            if (this.m_disposed)
                throw new ObjectDisposedException(typeof(Dravarel.Adk.Document).FullName);

            throw new NotImplementedException();
        }

        public virtual void PasteFrom(System.IO.Stream stream, String basePathOrUri)
        {
            if (this.m_disposed)
                throw new ObjectDisposedException(typeof(Dravarel.Adk.Document).FullName);

            throw new NotImplementedException();
        }



        /// <summary>
        /// Checks disposal first, then rejects non-project documents with
        /// InvalidOperationException. The enumerable receives the pattern before the type, the
        /// reverse of this method's parameter order.
        /// </summary>
        public virtual IEnumerable<Adk.Alias> GetAliases(int aliasType, String aliasSearchPattern)
        {
            if (this.m_disposed)
                throw new ObjectDisposedException(typeof(Dravarel.Adk.Document).FullName);

            if (!this.IsProject)
                throw new System.InvalidOperationException("single-user document alias query");

            return new Dravarel.AdkImp.AliasInfoEnumerable(this, aliasSearchPattern, aliasType);
        }

        public virtual Dravarel.Adk.Alias GetAlias(int aliasType, String name)
        {
            // The int is cast to AliasTable.FileClass unchecked, since C# enum casts accept any
            // value; this method performs no disposal or project check itself.
            Dravarel.Adk.Alias ret = new AliasInfoImp(this, (AliasTable.FileClass)aliasType, name);

            if (null != ret.Expandable)
                ;
            return ret;
        }

        public virtual Dravarel.Adk.Checkpoint GetCheckpoint()
        {
            if (this.m_disposed)
                throw new ObjectDisposedException(typeof(Dravarel.Adk.Document).FullName);

            // Builds a new AdkCheckpoint on every call.
            return new Dravarel.AdkImp.AdkCheckpoint(this);
        }

        /// <summary>
        /// Holds the session reader lock and this document's writer lock, with no conversation
        /// check, for the whole Module1.brt call, and passes the held interlock into it. If the
        /// document is already disposed, the constructor throws before the try, so no release is
        /// attempted.
        /// </summary>
        public virtual unsafe Dravarel.Adk.UI.Hit GetHit(IntPtr link)
        {
            DocInterlock interlock = new DocInterlock(this, true, false);
            try
            {
                return Module1.brt(this, interlock, (KRLink*)link.ToPointer());
            }
            finally
            {
                // Runs even when brt throws, releasing both locks.
                interlock.Dispose();
            }
        }

        public virtual Dravarel.Adk.Internal.LayerEnumerator LayerEnumerator()
        {
            return new Dravarel.AdkImp.LayerEnumerator(this);
        }

        public virtual Dravarel.Adk.Internal.WindowEnumerator WindowEnumerator()
        {
            return new Dravarel.AdkImp.WindowEnumerator(this);
        }

        /// <summary>
        /// This and the following style and schema enumerators share one pattern: a disposal check,
        /// then a new enumerator over this document.
        /// </summary>
        public virtual Dravarel.Adk.Internal.CharstyleEnumerator CharstyleEnumerator()
        {
            if (this.m_disposed)
                throw new ObjectDisposedException(typeof(Dravarel.Adk.Document).FullName);

            return new Dravarel.AdkImp.CharstyleEnumerator(this);
        }

        public virtual Dravarel.Adk.Internal.LightstyleEnumerator LightstyleEnumerator()
        {
            if (this.m_disposed)
                throw new ObjectDisposedException(typeof(Dravarel.Adk.Document).FullName);

            return new Dravarel.AdkImp.LightstyleEnumerator(this);
        }

        public virtual Dravarel.Adk.Internal.LinestyleEnumerator LinestyleEnumerator()
        {
            if (this.m_disposed)
                throw new ObjectDisposedException(typeof(Dravarel.Adk.Document).FullName);

            return new Dravarel.AdkImp.LinestyleEnumerator(this);
        }

        public virtual Dravarel.Adk.Internal.MaterialEnumerator MaterialEnumerator()
        {
            if (this.m_disposed)
                throw new ObjectDisposedException(typeof(Dravarel.Adk.Document).FullName);

            return new Dravarel.AdkImp.MaterialEnumerator(this);
        }

        public virtual Dravarel.Adk.Internal.MnemonicEnumerator MnemonicEnumerator()
        {
            if (this.m_disposed)
                throw new ObjectDisposedException(typeof(Dravarel.Adk.Document).FullName);

            return new Dravarel.AdkImp.MnemonicEnumerator(this);
        }

        public virtual Dravarel.Adk.Internal.SchemaEnumerator SchemaEnumerator()
        {
            if (this.m_disposed)
                throw new ObjectDisposedException(typeof(Dravarel.Adk.Document).FullName);

            return new Dravarel.AdkImp.SchemaEnumerator(this);
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Finalizer path: marks the document disposed and frees native state with no locking, no
        /// Disposed event and no change to the lock fields.
        /// </summary>
        private void raiseDisposeOnce()
        {
            if (m_disposed == false)
			{
				m_disposed = true;

				this.DisposeUnmanaged();
			}
        }

        private void raiseDisposed()
        {
            // Makes concurrent Dispose(true) calls on this object run one at a time.
            lock (this)
            {
                // Taken before the flag test. If the document is already disposed, this interlock
                // holds no locks. Otherwise it holds the session reader lock and the document
                // writer lock, keeping other DocInterlocks that take this document's lock out
                // during teardown.
                DocInterlock EVERYTHING = new DocInterlock(this);
                try
                {
                    if (!this.m_disposed)
                    {
                        // Set before raising Disposed, so handlers already see the document as
                        // disposed and a re-entrant Dispose on this thread does nothing.
                        this.m_disposed = true;

                        if (null != this.Disposed)
                            this.raise_Disposed(this, EventArgs.Empty);

						this.DisposeUnmanaged();

                        // Nulling these fields does not affect the release in finally, because the
                        // interlock kept its own references to both locks.
                        this.m_sessionRwl = null;
                        this.m_documentRwl = null;
                    }
                }
                finally
                {
                    EVERYTHING.Dispose();
                }
            }
        }

        #endregion

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            // don't attach or detach handlers or release locks twice!
            // Dispose can be called from client code and the finalizer
            if (disposing)
            {
                // Managed path: locks, raises Disposed once and frees native state.
                this.raiseDisposed();
            }
            else
            {
                raiseDisposeOnce();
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

    }
}
