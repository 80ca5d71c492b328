/*
 * Loads MicroGDSHost.dll from its own folder and calls static non-public methods of its Host type
 * by reflection. Each method takes one string and returns an int, which is printed. It starts the
 * hosted application and polls for its output file. Then it creates the plug-in domain, loads one
 * command that exists and one that does not, and reads back the failure text from the returned
 * handle. It then purges, exits, and optionally bootstraps. The value returned by ExitInstance
 * becomes the process exit code.
 */
using System;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;

namespace MicroGDSHostExample {
  /// <summary>
  /// Plays the CAD program: loads MicroGDSHost and calls Host's entry points by reflection, with
  /// the program in app/ and the plug-in folder plugin/ beside this exe.
  /// </summary>
  static class Program {
    static MethodInfo entry(Type host, string name) =>
      host.GetMethod(name, BindingFlags.NonPublic | BindingFlags.Static);

    static int call(Type host, string name, string argument) {
      int result = (int)entry(host, name).Invoke(null, new object[] { argument });
      Console.WriteLine("{0}({1}) = {2}", name, argument, result);
      return result;
    }

    static int Main(string[] args) {
      string here = AppDomain.CurrentDomain.BaseDirectory;
      Type host = Assembly.UnsafeLoadFrom(Path.Combine(here, "MicroGDSHost.dll")).GetType("Dravarel.MicroGDSHost.Host", true);
      string plugin = Path.Combine(here, "plugin");
      string output = Path.Combine(Path.GetTempPath(), "HostedApp.txt");
      File.Delete(output);

      call(host, "StartApplication", "\"" + Path.Combine(here, "app", "HostedApp.exe") + "\" \"" + output + "\" hello world");
      // Polls at most 100 times, 100 ms apart, so it waits about 10 seconds before reporting that
      // nothing was written.
      for (int i = 0; i < 100 && !File.Exists(output); i++) {
        Thread.Sleep(100);
      }
      Console.WriteLine("HostedApp wrote: {0}", File.Exists(output) ? File.ReadAllText(output) : "nothing");

      call(host, "CreatePluginAppDomain", plugin);
      call(host, "LoadCommand", "\"" + plugin + "\" ExampleCommands.PickCommand, ExampleCommands");
      // A load that fails returns the id of a GCHandle to the failure text instead of a factory
      // id. That handle is read and then freed here, and only its first line is printed.
      int saved = call(host, "LoadCommand", "\"" + plugin + "\" ExampleCommands.NoSuchCommand, ExampleCommands");
      GCHandle text = GCHandle.FromIntPtr(new IntPtr(saved));
      Console.WriteLine("saved exception: {0}", ((string)text.Target).Split('\n')[0]);
      text.Free();
      call(host, "PurgeClosedDocuments", "");
      int abandoned = call(host, "ExitInstance", "");
      if (args.Length > 0) {
        // The box stays until it is closed.
        call(host, "Bootstrap", args[0]);
      }
      return abandoned;
    }
  }
}
