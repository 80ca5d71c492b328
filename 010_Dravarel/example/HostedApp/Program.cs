using System;
using System.IO;

namespace HostedApp {
  /// <summary>
  /// Writes to the file named by its first argument what it finds in its domain: the session
  /// MicroGDSHost set up there, and the rest of its arguments; then, as an ADK application talks to
  /// the CAD program, what it reads back of the current document of a drawing it creates.
  /// </summary>
  static class Program {
    static void Main(string[] args) {
      Dravarel.Adk.MicroGDS.Session host = Dravarel.Adk.MicroGDS.Session.Host;
      string talk;
      using (new Dravarel.Adk.MicroGDS.Conversation(host)) {
        Dravarel.Adk.Document.Create(host, "HostedApp");
        Dravarel.Adk.MicroGDS.Document current = host.CurrentDocument;
        current.SetLayerLike = Dravarel.Adk.Layer.Create(current, "Plan");
        current.SetLinestyleName = "Dashed";
        talk = String.Format("current document {0}, layer {1}, line style {2}", current.Name, current.SetLayerLike.Layer.Name, current.SetLinestyleName);
      }
      File.WriteAllText(args[0], String.Format("domain {0}, session {1}, arguments [{2}]; conversation: {3}",
        AppDomain.CurrentDomain.FriendlyName, host == null ? "none" : host.GetType().FullName,
        String.Join("|", args, 1, args.Length - 1), talk));
    }
  }
}
