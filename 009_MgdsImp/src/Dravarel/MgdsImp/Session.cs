using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Threading;

using Dravarel.Adk;
using Dravarel.Adk.Internal;
using Dravarel.Adk.MicroGDS;
using Dravarel.Adk.UI;
using Document = Dravarel.Adk.MicroGDS.Document;

namespace Dravarel.MgdsImp {
  /// <summary>
  /// The concrete MicroGDS session of one AppDomain that MicroGDSHost starts: conversations are
  /// serialised by the CAD program's session semaphore, and the session-global features are those of
  /// the application session it runs over.
  /// </summary>
  public class Session : Dravarel.Adk.MicroGDS.Session, ISessionHelper, IDocumentOwner {
    readonly ISessionHelper application;
    readonly Semaphore mutex;
    readonly ConversationController controller;
    // the thread holding the semaphore through this session, and how many conversations it nests
    Thread owner;
    int depth;
    // filename:document mapping of this domain; see IDocumentOwner.updateDocumentList
    readonly Dictionary<string, Document> documents = new Dictionary<string, Document>(StringComparer.OrdinalIgnoreCase);

    /// <param name="application">the CAD program's session (documents, folders, caches)</param>
    internal Session(ISessionHelper application) {
      this.application = application;
      // One semaphore per CAD process, shared by the sessions of all its domains: unlike a mutex it
      // may be released from any thread, as a Conversation's finaliser does.
      this.mutex = new Semaphore(1, 1, "MicroGDS session " + Process.GetCurrentProcess().Id);
      this.controller = new Controller(this.mutex.SafeWaitHandle, this);
    }

    // Waits for the semaphore, at once for the thread already holding it (a nested conversation).
    class Controller : ConversationController {
      readonly Session session;
      internal Controller(Microsoft.Win32.SafeHandles.SafeWaitHandle h, Session s) : base(h, s) { session = s; }
      public override bool WaitOne(int millisecondsTimeout, bool exitContext) {
        if (session.owner != Thread.CurrentThread && !base.WaitOne(millisecondsTimeout, exitContext)) {
          return false;
        }
        session.owner = Thread.CurrentThread;
        session.depth++;
        return true;
      }
    }

    /// <summary>
    /// Called by MicroGDSHost inside each new AppDomain before anything else runs there. The CAD
    /// program's session is the ADK implementation's (008, over the kernel stand-in here).
    /// </summary>
    public static void SetHost() {
      Host = new Session(new Dravarel.Adk.UI.Session());
    }

    public override string FontFolder {
      get { return application.FontFolder; }
      set { application.FontFolder = value; }
    }

    public override string RendererFileFolder {
      get { return application.RendererFileFolder; }
      set { application.RendererFileFolder = value; }
    }

    public override bool ShowDiagnostics {
      get { return application.ShowDiagnostics; }
      set { application.ShowDiagnostics = value; }
    }

    public override bool CheckFilesOnOpen {
      get { return application.CheckFilesOnOpen; }
      set { application.CheckFilesOnOpen = value; }
    }

    public override DocumentCollection Documents {
      get { return application.Documents; }
    }

    public override double RasterCache {
      get { return application.RasterCache; }
      set { application.RasterCache = value; }
    }

    public override ConversationController ConversationController {
      get { return controller; }
    }

    /// <summary>
    /// This domain's document for the CAD program's active document, the one it opened last.
    /// </summary>
    public override Document CurrentDocument {
      get {
        Dravarel.Adk.Document active = null;
        foreach (Dravarel.Adk.Document d in application.Documents) {
          active = d;
        }
        if (active == null) {
          return null;
        }
        Document mine;
        if (!documents.TryGetValue(active.Name, out mine) || ((MgdsDocument)mine.Implementation).application != active) {
          mine = new Document(new MgdsDocument(active));
          documents[active.Name] = mine;
        }
        return mine;
      }
    }

    // The semaphore, held through the controller, is all the CAD program's side of a conversation needs.
    protected internal override void StartConversation() {
    }

    protected internal override void CloseConversation() {
    }

    protected internal override void ReleaseMutex() {
      if (--depth == 0) {
        owner = null;
        mutex.Release();
      }
    }

    // Documents are opened and created by the application, as are ADK applications' own documents.
    IGlobals ISessionHelper.GlobalsImp => application.GlobalsImp;
    Dravarel.Adk.Document ISessionHelper.OpenDocument(string pathname, RequiredFileState requiredState) => application.OpenDocument(pathname, requiredState);
    Dravarel.Adk.Document ISessionHelper.CreateDocument(string name, Stream stream, string basePathOrUri) => application.CreateDocument(name, stream, basePathOrUri);
    Dravarel.Adk.Document ISessionHelper.CreateDocument(string name) => application.CreateDocument(name);
    Dravarel.Adk.Internal.IDocumentHelper ISessionHelper.FindDocument(IntPtr nativeDocument) => application.FindDocument(nativeDocument);
    Dravarel.Adk.Internal.IDocumentHelper ISessionHelper.TempDocument(IntPtr nativeDocument) => application.TempDocument(nativeDocument);
    IViewer ISessionHelper.FindViewer(IntPtr viewerId) => application.FindViewer(viewerId);
    void ISessionHelper.StartLightConversation() => application.StartLightConversation();
    void ISessionHelper.CloseLightConversation() => application.CloseLightConversation();

    /// <summary>
    /// Forgets the documents that are no longer open in the application.
    /// </summary>
    void IDocumentOwner.updateDocumentList() {
      foreach (KeyValuePair<string, Document> entry in new List<KeyValuePair<string, Document>>(documents)) {
        bool open = false;
        foreach (Dravarel.Adk.Document d in application.Documents) {
          open |= d == ((MgdsDocument)entry.Value.Implementation).application;
        }
        if (!open) {
          documents.Remove(entry.Key);
        }
      }
    }
  }
}
