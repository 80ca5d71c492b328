/*
 * Checks that a Conversation on the host session holds its ConversationController, so a session
 * set up on another thread cannot take it until the conversation is disposed or finalized. It also
 * checks that the host's CurrentDocument is the last opened document and keeps the same settings
 * object until that document is closed. Once closed documents are purged, CurrentDocument falls
 * back to the document still open. Each test calls SetHost before touching Session.Host.
 */
using System;
using System.Threading;
using Xunit;

namespace Dravarel.Adk.MicroGDS.Tests {
  public class ConversationTests {
    // Whether another domain's session (on another thread) could start a conversation now.
    static bool otherSessionCanConverse() {
      // Written by the worker thread and read only after Join has returned, so the result is
      // complete when it is read.
      bool acquired = false;
      Thread t = new Thread(() => {
        Dravarel.MgdsImp.Session.SetHost();
        ConversationController other = Session.Host.ConversationController;
        // A zero timeout makes this a try rather than a wait, so the probe cannot block while the
        // test's conversation holds the controller. When it succeeds, the controller is released
        // on the same thread that took it, so the probe leaves it as it found it.
        acquired = other.WaitOne(0);
        if (acquired) {
          other.ReleaseMutex();
        }
      });
      t.Start();
      t.Join();
      return acquired;
    }

    [Fact]
    public void AConversationHoldsTheSessionMutexUntilDisposed() {
      Dravarel.MgdsImp.Session.SetHost();
      Conversation c = new Conversation(Session.Host);
      Assert.False(otherSessionCanConverse());
      c.Dispose();
      Assert.True(otherSessionCanConverse());
      // A second Dispose must not release the mutex again.
      c.Dispose();
    }

    [Fact]
    public void AForgottenConversationIsClosedByTheCollector() {
      Dravarel.MgdsImp.Session.SetHost();
      // No local of this method refers to the conversation, so after the collection and the
      // pending finalizers have run, only its finalizer can have freed the controller.
      new Action(() => new Conversation(Session.Host))();
      GC.Collect();
      GC.WaitForPendingFinalizers();
      Assert.True(otherSessionCanConverse());
    }

    [Fact]
    public void CurrentDocumentIsTheLastOpenedAndKeepsItsSettingsUntilClosed() {
      Dravarel.MgdsImp.Session.SetHost();
      Session host = Session.Host;
      using (new Conversation(host)) {
        Dravarel.Adk.Document.Create(host, "first");
        Dravarel.Adk.Document second = Dravarel.Adk.Document.Create(host, "second");
        Document current = host.CurrentDocument;
        Assert.Equal("second", current.Name);
        current.SetLinestyleName = "DASHED";
        // Setting a value on the current document must not replace it; the same instance comes
        // back.
        Assert.Same(current, host.CurrentDocument);
        second.Close();
        new Dravarel.MgdsImp.HostCommand().PurgeClosedDocuments();
        Assert.Equal("first", host.CurrentDocument.Name);
        // After the purge, "first" becomes current, and the value set on "second" does not carry
        // over to it.
        Assert.Null(host.CurrentDocument.SetLinestyleName);
      }
    }

    [Fact]
    public void CurrentDocumentOfADrawingClosedAndOpenedAgainUnderItsNameIsTheOpenOne() {
      Dravarel.MgdsImp.Session.SetHost();
      Session host = Session.Host;
      using (new Conversation(host)) {
        Dravarel.Adk.Document.Create(host, "first");
        host.CurrentDocument.Close();
        Dravarel.Adk.Document.Create(host, "first");
        new Dravarel.MgdsImp.HostCommand().PurgeClosedDocuments();
        Assert.Equal("first", host.CurrentDocument.Name);
      }
    }
  }
}
