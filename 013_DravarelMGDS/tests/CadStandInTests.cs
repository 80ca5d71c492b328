/*
 * Runs the Cad, Conversation and CF wrappers against a CAD session found through this process's
 * own id. The drawing and scripted picks come from text files named by two environment variables.
 * The static constructor writes both files into a per-process temp folder before any test runs.
 * Each test opens a Conversation, works on the drawing, and ends it by disposing, which writes the
 * drawing back to the file. Tests that change the drawing can therefore change what later tests
 * read.
 */
using System;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace Dravarel.MGDS.Tests
{
  /// <summary>
  /// 013's Cad, Conversation and CF calls as the programs make them, on the CAD program's stand-in
  /// (stubs/cad). The session lives in the process, so these tests share one drawing and picks file.
  /// </summary>
  public class CadStandInTests
  {
    /// <summary>
    /// The process id in the folder name keeps two test runs at once from writing the same files.
    /// </summary>
    static readonly string Dir = Path.Combine(Path.GetTempPath(), "cadstandin-" + Process.GetCurrentProcess().Id);
    static readonly string Drawing = Path.Combine(Dir, "session.txt");

    static CadStandInTests()
    {
      Directory.CreateDirectory(Dir);
      // The drawing declares R*Note on its astyle line. It has one window, phase 1, layer 1 named
      // Ground, and object 1, BOX:, whose primitive's five points close the square (0,0)-(10,10).
      File.WriteAllText(Drawing, "astyle <TextMnemonic Name='R*Note' Prompt='note'/>\nwindow 2 Plan\n" +
        "phase 1 1 1 1 Ground\nlayer 1 Ground\nobject 1 BOX:\nprim Solid\n" +
        "pt 0 0 0\npt 10 0 0\npt 10 10 0\npt 0 10 0\npt 0 0 0\n");
      // GetArg takes these picks in order: a point at (10.5, 5), half a unit outside the box's
      // edge at x = 10, then a quit.
      File.WriteAllText(Path.Combine(Dir, "picks.txt"), "# picks\npoint 10.5 5\nquit\n");
      Environment.SetEnvironmentVariable("CADSTUB_DRAWING", Drawing);
      Environment.SetEnvironmentVariable("CADSTUB_PICKS", Path.Combine(Dir, "picks.txt"));
    }

    static Conversation Start()
    {
      var conv = new Conversation();
      // The id given is this process's own, the only one GetSessionIDs reports.
      conv.Start(Process.GetCurrentProcess().Id, 1000);
      return conv;
    }

    [Fact]
    public void ConversationStartsOnTheRunningSessionOnly()
    {
      int[] ids = new int[1];
      // Exactly one session is counted, and its id is the current process's.
      Assert.Equal(1, Cad.GetSessionCount());
      Assert.Equal(1, Cad.GetSessionIDs(ids, 1));
      Assert.Equal(Process.GetCurrentProcess().Id, ids[0]);
      using (var conv = Start())
      {
        Assert.True(conv.Started);
        conv.Stop();
        Assert.False(conv.Started);
      }
      var other = new Conversation();
      // Starting on any other id throws a CadException whose ApiFunction is Conversation.Start.
      var e = Assert.Throws<Cad.CadException>(() => other.Start(ids[0] + 1, 1000));
      Assert.Equal("Conversation.Start", e.ApiFunction);
    }

    [Fact]
    public void DrawnObjectIsReadBackAndWrittenOutOnStop()
    {
      using (var conv = Start())
      {
        // The new object is created after layer 1, the drawing's Ground layer, is made current.
        Cad.CurLayLink(1);
        Cad.CreateObject("TEST:LINE", new Cad.Vector(1000, 1000, 0));
        Cad.MoveTo(new Cad.Vector(1000, 1000, 0));
        Cad.LineTo(new Cad.Vector(1100, 1000, 0));
        Cad.LineTo(new Cad.Vector(1100, 1050, 0));
        // MoveTo gives the first point and each LineTo adds one, so the primitive has three.
        Assert.Equal(3, Cad.GetCurPriNP());
        var pts = new Cad.Vector[3];
        Cad.GetCurPriPts(3, pts);
        Assert.Equal(new Cad.Vector(1100, 1050, 0), pts[2]);
      }
      // The file is read after the using block, because the new object is written out when the
      // conversation stops.
      string written = File.ReadAllText(Drawing);
      Assert.Contains("TEST:LINE", written);
      Assert.Contains("pt 1100 1050 0", written);
    }

    [Fact]
    public void AttributeRoundTripsAndAnUndefinedOneFails()
    {
      using (var conv = Start())
      {
        Cad.CurObject(1, 1);
        Cad.GetAttVal("R*Note", out string val);
        Assert.Equal("", val);   // declared, not set
        Cad.AttVal("R*Note", "first\nsecond");
        Cad.GetAttVal("R*Note", out val);
        Assert.Equal("first\nsecond", val);
        // An attribute name the drawing never declares fails with the atGeneral and aeAttNotDef
        // pair, not with the no-document pair.
        var e = Assert.Throws<Cad.CadException>(() => Cad.GetAttVal("R*Missing", out val));
        Assert.True(e.ErrorOccurred(AppErrorType.atGeneral, AppError.aeAttNotDef));
        Assert.False(e.ErrorOccurred(AppErrorType.MGDS, AppError.RequiresDocument));
        Assert.Equal("Cad.GetAttVal", e.ApiFunction);
        // a phase past the last one is an answer, not an exception
        Assert.True(Cad.CurPhaseNum(1));
        Assert.False(Cad.CurPhaseNum(2));
      }
      // Once the conversation has ended there is no document, so even a read throws with
      // RequiresDocument.
      var noConv = Assert.Throws<Cad.CadException>(() => Cad.GetCurPriNP());
      Assert.True(noConv.ErrorOccurred(AppErrorType.MGDS, AppError.RequiresDocument));
    }

    [Fact]
    public void GetArgTakesTheScriptedPicks()
    {
      using (var conv = Start())
      {
        string snap = "";
        Cad.CurLayLink(1);   // no current object until the pick
        // An element snap at (10.5, 5) lands on the box, making object 1 current with its five
        // points.
        Assert.Equal(Snapped.Point, Cad.GetArg(out Cad.Vector pos, ref snap, "pick the box", Snap.iELE));
        Assert.Equal(new Cad.Vector(10.5, 5, 0), pos);
        Assert.Equal(1, Cad.GetCurObjLink());
        Assert.Equal(5, Cad.GetCurPriNP());
        // The second pick is the file's quit line.
        Assert.Equal(Snapped.Quit, Cad.GetArg(out pos, ref snap, "pick again", Snap.iELE));
      }
    }

    [Fact]
    public void FilerFindsTheObjectsOfAManFile()
    {
      string man = Path.Combine(Dir, "styles.man");
      // Only FRAME:A and FRAME:B match FRAME*. OTHER does not, and the lstyle line is not an
      // object.
      File.WriteAllText(man, "lstyle Dotted\nlayer 3 Styles\nobject 7 FRAME:A\nobject 8 OTHER\nlayer 4 Notes\nobject 1 FRAME:B\n");
      CF.Initialise();
      int id = CF.OpenManFile(man);
      string lay = "*", obj = "FRAME*";
      int llink = 0, olink = 0;
      // The layer and object patterns go in through the ref variables, and the first match's names
      // and links come back through the same variables.
      Assert.True(CF.FindFirstObject(id, FindObject.Attribute, ref lay, ref llink, ref obj, ref olink));
      Assert.Equal(("Styles", 3, "FRAME:A", 7), (lay, llink, obj, olink));
      Assert.True(CF.FindNextObject(id, out lay, out llink, out obj, out olink));
      Assert.Equal(("Notes", 4, "FRAME:B", 1), (lay, llink, obj, olink));
      // After FRAME:B no match is left, so FindNextObject returns false.
      Assert.False(CF.FindNextObject(id, out lay, out llink, out obj, out olink));
      CF.CloseManFile(id);
      CF.Shutdown();
      // Opening a .man file that was never written throws CFException.
      Assert.Throws<CF.CFException>(() => CF.OpenManFile(Path.Combine(Dir, "none.man")));
    }
  }
}
