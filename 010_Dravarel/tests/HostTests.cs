/*
 * Drives the Host type of MicroGDSHost.dll through its non-public static methods, each found by
 * name and called by reflection with one string. A zero int means nothing was started or loaded,
 * and for a failed LoadCommand the int is a GCHandle to the saved exception text, which saved
 * reads and frees. The tests expect the example program in app/ and the plug-in in plugin/ under
 * the base directory.
 */
using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace Dravarel.MicroGDSHost.Tests {
  /// <summary>
  /// Calls Host's entry points by reflection, as the CAD program (and the example) does, with the
  /// example's program in app/ and its plug-in folder plugin/.
  /// </summary>
  public class HostTests {
    /// <summary>
    /// Passing true makes GetType throw when the type is absent, so every test fails at type
    /// initialisation rather than on a null.
    /// </summary>
    static readonly Type host = Assembly.LoadFrom("MicroGDSHost.dll").GetType("Dravarel.MicroGDSHost.Host", true);
    static readonly string here = AppDomain.CurrentDomain.BaseDirectory;
    static readonly string plugin = Path.Combine(here, "plugin");

    /// <summary>
    /// A name with no matching non-public static method makes GetMethod return null, and the call
    /// then fails with NullReferenceException.
    /// </summary>
    static object invoke(string name, string argument) =>
      host.GetMethod(name, BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, new object[] { argument });

    static int call(string name, string argument) => (int)invoke(name, argument);

    /// <summary>
    /// The handle is freed once its text is read, so each id may be passed here only once.
    /// </summary>
    static string saved(int id) {
      GCHandle h = GCHandle.FromIntPtr(new IntPtr(id));
      string text = (string)h.Target;
      h.Free();
      return text;
    }

    [Fact]
    public void StartApplicationRunsMainInItsOwnDomainWithTheSessionSet() {
      string output = Path.Combine(here, "started.txt");
      File.Delete(output);
      int domain = call("StartApplication", "\"" + Path.Combine(here, "app", "HostedApp.exe") + "\" \"" + output + "\" \"a b\" c");
      // StartApplication returns before the program writes, so this polls up to 100 times at 100
      // ms, about ten seconds, for a non-empty file.
      for (int i = 0; i < 100 && !(File.Exists(output) && new FileInfo(output).Length > 0); i++) {
        Thread.Sleep(100);
      }
      Assert.NotEqual(0, domain);
      // The quoted "a b" arrives as one argument, which is joined with c as a b|c.
      Assert.Equal("domain HostedApp, session Dravarel.MgdsImp.Session, arguments [a b|c]; conversation: current document HostedApp, layer Plan, line style Dashed", File.ReadAllText(output));
    }

    [Fact]
    public void StartApplicationStartsNothingForAnEmptyLineOrAMissingFile() {
      Assert.Equal(0, call("StartApplication", ""));
      Assert.Equal(0, call("StartApplication", Path.Combine(here, "app", "NoSuchApp.exe") + " x"));
    }

    [Fact]
    public void LoadCommandGivesAFactoryForACommandOfThePluginFolder() {
      int factory = call("LoadCommand", "\"" + plugin + "\" ExampleCommands.PickCommand, ExampleCommands");
      Assert.NotEqual(0, factory);
      Assert.Equal(0, call("PurgeClosedDocuments", ""));
    }

    [Theory]
    [InlineData(" ExampleCommands.NoSuchCommand, ExampleCommands", "TypeLoadException")]
    [InlineData(" System.String", "is not a Dravarel.Adk.UI.ICommand")]
    [InlineData("", "NullReferenceException")]
    public void LoadCommandWithABadTypeGivesTheSavedExceptionString(string rest, string expected) {
      // The folder is quoted and the rest is appended to it, so the empty case passes the folder
      // alone.
      string text = saved(call("LoadCommand", "\"" + plugin + "\"" + rest));
      Assert.Contains(expected, text);
    }

    [Fact]
    public void ExitInstanceUnloadsThePluginDomainsAndAbandonsNone() {
      call("CreatePluginAppDomain", plugin);
      Assert.Equal(0, call("ExitInstance", ""));
      var started = (IDictionary)host.GetField("startedApplications", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
      Assert.Empty(started);
    }

    [Fact]
    public void ExitInstanceLeavesNoEntryOfAProgramItEnded() {
      // The program waits for its conversation while the CAD program holds the session.
      Dravarel.MgdsImp.Session.SetHost();
      using (new Dravarel.Adk.MicroGDS.Conversation(Dravarel.Adk.MicroGDS.Session.Host)) {
        call("StartApplication", "\"" + Path.Combine(here, "app", "HostedApp.exe") + "\" \"" + Path.Combine(here, "ended.txt") + "\"");
        // The pause lets the program start and wait on the held conversation before ExitInstance
        // is called.
        Thread.Sleep(500);
        Assert.Equal(0, call("ExitInstance", ""));
      }
      Assert.Empty((IDictionary)host.GetField("startedApplications", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null));
    }

    [Fact]
    public void BootstrapShowsItsArgumentOnAThreadOfItsOwn() {
      int thread = call("Bootstrap", "hello from the CAD program");
      Form box = null;
      for (int i = 0; i < 100 && box == null; i++) {
        Thread.Sleep(100);
        box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Text == "Bootstrap");
      }
      Assert.NotEqual(Thread.CurrentThread.ManagedThreadId, thread);
      Assert.NotNull(box);
      // The box belongs to another thread, so it is closed through Invoke on that thread.
      box.Invoke(new Action(box.Close));
    }

    /// <summary>
    /// Each single space is a separator, so a double space gives an empty word and a leading space
    /// gives a leading one, while a trailing space adds nothing.
    /// </summary>
    [Theory]
    [InlineData("app.exe a b", new[] { "app.exe", "a", "b" })]
    [InlineData("a  b", new[] { "a", "", "b" })]
    [InlineData(" a", new[] { "", "a" })]
    [InlineData("a ", new[] { "a" })]
    [InlineData("\"my app.exe\" x\"y z\"", new[] { "my app.exe", "xy z" })]
    [InlineData("\"say \"\"hi\"\"\"", new[] { "say \"hi\"" })]
    [InlineData("\"unclosed quote", new[] { "unclosed quote" })]
    public void CommandLineSplitsOnSingleSpacesOutsideQuotes(string line, string[] words) {
      Assert.Equal(words, ((System.Collections.Generic.IEnumerable<string>)invoke("splitCommandline", line)).ToArray());
    }

    [Fact]
    public void LoadCommandArgumentSplitsAtTheFirstUnquotedSpace() {
      // Only the first unquoted space splits, so the type name keeps its comma and its later
      // spaces.
      Assert.Equal(new[] { "my plugins", "A.B, C D" }, (string[])invoke("splitAppBaseAndAssemblyQualifiedTypeName", "\"my plugins\" A.B, C D"));
    }
  }
}
