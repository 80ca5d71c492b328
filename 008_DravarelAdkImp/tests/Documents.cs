/*
 * Exercises documents, windows, saved views, phases, layers, linestyles and the colour map in
 * xUnit tests. Each test runs on its own session and an empty, uniquely named temporary folder,
 * and Dispose removes both. The round-trip tests build a document, save it into that folder, close
 * it, reopen it by path and then compare what was read back with what was built.
 */
using System;
using System.IO;
using System.Linq;
using Dravarel.Adk;
using Xunit;
using Path = System.IO.Path;

namespace Dravarel.AdkImp.Tests
{
    /// <summary>Documents, windows, saved views and layers through 006's API over the kernel stand-in.</summary>
    public class Documents : IDisposable
    {
        readonly Dravarel.Adk.UI.Session session = new Dravarel.Adk.UI.Session();
        /// <summary>
        /// The "N" format gives 32 hex digits with no hyphens, so folders of concurrent runs never
        /// share a name.
        /// </summary>
        readonly string folder = Path.Combine(Path.GetTempPath(), "adkimp-" + Guid.NewGuid().ToString("N"));

        public Documents() { Directory.CreateDirectory(folder); }

        public void Dispose()
        {
            session.Dispose();
            // Passing true deletes recursively, so the .drw files the tests saved go too; a
            // non-recursive delete would throw on a non-empty folder.
            Directory.Delete(folder, true);
        }

        /// <summary>
        /// Builds a new View on each call, so the comparison in the round-trip test only passes if
        /// View equality compares values rather than references.
        /// </summary>
        static View frontView()
        {
            var v = new View();
            v.Center = new Dravarel.Adk.Point(12.5, -3, 0);
            v.Width = 250;
            v.Height = 125;
            return v;
        }

        [Fact]
        public void CreatedDrawingIsSavedAndOpensAgainWithItsWindowViewAndLayer()
        {
            string path = Path.Combine(folder, "plan.drw");
            Document doc = Document.Create(session, "plan");
            Window window = Window.Create(doc, "Ground floor");
            Layer walls = Layer.Create(doc, "Walls");
            // A null second argument puts the phase into an empty list; the ordering test shows
            // that passing an existing phase inserts the new one before it.
            Phase.Create(window, null, walls.LinkNumber, PhaseStatus.Editable);
            SavedView front = SavedView.Create(window, "Front", frontView());
            window.SetDefaultSavedView(front);
            doc.SaveAs(path);
            Assert.False(doc.IsModified);
            doc.Close();
            // Closing removes the document from the session, so the reopen that follows cannot be
            // satisfied by the still-open instance.
            Assert.Equal(0, session.Documents.Count);

            Document again = Document.Open(session, path);
            // A reopened document is registered in the session under the path it was opened from.
            Assert.Same(again, session.Documents[path]);
            Window w = again.Windows["Ground floor"];
            Assert.NotNull(w);
            Assert.Equal("Front", w.DefaultSavedView.Name);
            Assert.Equal(frontView(), w.SavedViews.Single().View);
            Layer layer = again.Layers.Single();
            Assert.Equal("Walls", layer.Name);
            // The phase still finds its layer after the reopen because it is tied to the layer's
            // link number, which is saved with it.
            Assert.Equal(layer.Name, w.Phases.Single().Layer().Name);
            Assert.Equal(PhaseStatus.Editable, w.Phases.Single().Status);
        }

        [Fact]
        public void FileThatIsNoDrawingIsRefusedAndReportedAsWarning()
        {
            string path = Path.Combine(folder, "notes.txt");
            File.WriteAllText(path, "not a drawing");
            string warned = null;
            // The handler keeps only the latest warning message; the test expects that warning to
            // name the refused file.
            session.Warning += (s, e) => warned = e.Message;
            Assert.Throws<InvalidDataException>(() => Document.Open(session, path));
            Assert.Contains("notes.txt", warned);
            Assert.Equal(0, session.Documents.Count);
        }

        [Fact]
        public void ReadOnlyDocumentRefusesNewLayersAndSave()
        {
            string path = Path.Combine(folder, "ro.drw");
            Document doc = Document.Create(session, "ro");
            doc.SaveAs(path);
            doc.Close();
            // The file is saved and closed first, so this open finds it on disk and applies the
            // read-only requirement.
            Document ro = Document.Open(session, path, RequiredFileState.ReadOnly);
            Assert.Equal(FileState.ReadOnly, ro.FileState);
            Assert.Throws<InvalidOperationException>(() => Layer.Create(ro, "x"));
            Assert.Throws<InvalidOperationException>(() => ro.Save());
        }

        [Fact]
        public void PhasesKeepTheirOrderStylesTheirNamesAndThePaletteItsColours()
        {
            Document doc = Document.Create(session, "order");
            Window w = Window.Create(doc, "W");
            Phase last = Phase.Create(w, null, 2, PhaseStatus.Visible);
            // Passing the first phase as the second argument places link number 1 before it, which
            // gives the order 1, 2.
            Phase.Create(w, last, 1, PhaseStatus.Hittable);
            Assert.Equal(new[] { 1, 2 }, w.Phases.Select(p => p.LayerLinkNumber).ToArray());
            Linestyle.Create(doc, "Dashed", new LinestyleDefinition());
            Assert.Equal("Dashed", doc.Linestyles.Single().Name);
            // A second linestyle with a name already used in the document is refused with
            // ArgumentException.
            Assert.Throws<ArgumentException>(() => Linestyle.Create(doc, "Dashed", new LinestyleDefinition()));
            ColorDefinition teal = ColorDefinition.FromArgb(unchecked((int)0xFF008080));
            doc.ColorMap[9] = teal;
            Assert.Equal(teal, doc.ColorMap[9]);
            Assert.Equal(9, doc.ColorMap[teal]);
            // Looking up a colour that was never put into the map gives -1, not an exception.
            Assert.Equal(-1, doc.ColorMap[ColorDefinition.FromArgb(unchecked((int)0xFF123456))]);
        }
    }
}
