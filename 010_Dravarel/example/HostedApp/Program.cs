using System;
using System.IO;

namespace HostedApp {
  /// <summary>
  /// Writes to the file named by its first argument what it finds in its domain: the session
  /// MicroGDSHost set up there, and the rest of its arguments.
  /// </summary>
  static class Program {
    static void Main(string[] args) {
      Dravarel.Adk.MicroGDS.Session host = Dravarel.Adk.MicroGDS.Session.Host;
      File.WriteAllText(args[0], String.Format("domain {0}, session {1}, arguments [{2}]",
        AppDomain.CurrentDomain.FriendlyName, host == null ? "none" : host.GetType().FullName,
        String.Join("|", args, 1, args.Length - 1)));
    }
  }
}
