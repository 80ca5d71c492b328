/*
 * Tests objects, their primitives and attribute data, checkpoints, selections, assemblies and
 * clump solids in xUnit. Each test gets its own session and temporary folder, and Dispose removes
 * both. Several tests save a document, reopen it and then read the object back from its single
 * layer. Others check that changes are undone: a checkpoint restore undoes a transform, and a
 * transform that fails partway leaves the object as it was. The cube helper builds a closed
 * polyface whose shared edges are reused in reverse, so a volume and area can be measured.
 */
using System;
using System.IO;
using System.Linq;
using Dravarel.Adk;
using Dravarel.Adk.UI;
using Xunit;
using Path = System.IO.Path;

namespace Dravarel.AdkImp.Tests
{
    /// <summary>Objects, primitives, their attributes, checkpoints and selections through 006's API.</summary>
    public class Objects : IDisposable
    {
        readonly Session session = new Session();
        readonly string folder = Path.Combine(Path.GetTempPath(), "adkimp-" + Guid.NewGuid().ToString("N"));

        public Objects() { Directory.CreateDirectory(folder); }

        public void Dispose()
        {
            session.Dispose();
            Directory.Delete(folder, true);
        }

        /// <summary>
        /// Builds a new three-point polyline on each call: (0,0,0) to (4,0,0) to (4,3,0). The
        /// comparisons below therefore compare points by value, not the same instance.
        /// </summary>
        static Polyline line() { return new Polyline(new Dravarel.Adk.Point(0, 0, 0), new Dravarel.Adk.Point(4, 0, 0), new Dravarel.Adk.Point(4, 3, 0)); }

        [Fact]
        public void ObjectWithLineTextAndAttributesIsSavedAndReadBack()
        {
            string path = Path.Combine(folder, "wall.drw");
            Document doc = Document.Create(session, "wall");
            Layer layer = Layer.Create(doc, "Walls");
            PlainObj wall = PlainObj.Create(layer, null, "Wall");
            LinePrimitive edge = LinePrimitive.Create(wall, null, line(), "Solid");
            TextPrimitive label = TextPrimitive.Create(wall, null, new RichString("North wall"), "Std", new Dravarel.Adk.Point(1, 2, 0), Justification.CenterCenter);
            TextAttributeDatum.Create(wall, "Name").Add("W1");
            LengthAttributeDatum.Create(wall, "Height").Add(2.75);
            // The link hit points at the wall object on its layer. After the reopen, the test only
            // checks that the hit still refers to an object with the same link number.
            LinkAttributeDatum.Create(edge, "Owner").Add(new Hit(doc, HitGeometry.Obj, SnapType.Fixed, new Dravarel.Adk.Point(0, 0, 0), default(Arc), layer, wall, null, 0, 0, Justification.BottomLeft));
            doc.SaveAs(path);
            doc.Close();

            Document again = Document.Open(session, path);
            PlainObj obj = (PlainObj)again.Layers.Single().Objs.Single();
            Assert.Equal("Wall", obj.OcdName);
            // Both point lists are cast to Point so that the two sequences are compared element by
            // element.
            Assert.Equal(line().Points.Cast<Dravarel.Adk.Point>(), obj.GetPrimitives<LinePrimitive>().Single().Polyline.Points.Cast<Dravarel.Adk.Point>());
            TextPrimitive text = obj.GetPrimitives<TextPrimitive>().Single();
            // The text read back may end in paragraph separators, so they are trimmed before it is
            // compared with the text that was written.
            Assert.Equal("North wall", text.Text.Text.TrimEnd(RichString.ParagraphSeparator));
            Assert.Equal(new Dravarel.Adk.Point(1, 2, 0), text.Axes.Origin);
            Assert.Equal(Justification.CenterCenter, text.Justification);
            Assert.Equal("W1", ((TextAttributeDatum)obj.AttributeData["Name"])[0]);
            // The length is compared to 9 decimal places rather than exactly.
            Assert.Equal(2.75, ((LengthAttributeDatum)obj.FindAttribute("O", "Height"))[0], 9);
            Hit owner = ((LinkAttributeDatum)obj.GetPrimitives<LinePrimitive>().Single().AttributeData["Owner"])[0];
            Assert.Equal(obj.LinkNumber, owner.Obj.LinkNumber);
        }

        [Fact]
        public void CheckpointPutsBackATransformedObject()
        {
            Document doc = Document.Create(session, "cp");
            PlainObj obj = PlainObj.Create(Layer.Create(doc, "L"), null, "Thing");
            LinePrimitive prim = LinePrimitive.Create(obj, null, line(), "Solid");
            // The transformation maps axes with origin (10,0,0) onto default axes, which moves
            // everything +10 in x. For example, the first point (0,0,0) becomes (10,0,0).
            var shift = new Transformation(new Axes(new Dravarel.Adk.Point(10, 0, 0)), new Axes());
            using (Checkpoint cp = doc.GetCheckpoint())
            {
                obj.Transform(shift);
                Assert.Equal(new Dravarel.Adk.Point(10, 0, 0), prim.Polyline.Points[0]);
                // The restore happens inside the using block, and the checkpoint still reports
                // itself available afterwards. The asserts after the block then see the original
                // points and default axes.
                cp.Restore();
                Assert.True(cp.Available);
            }
            Assert.Equal(new Dravarel.Adk.Point(0, 0, 0), prim.Polyline.Points[0]);
            Assert.Equal(new Axes(), obj.Axes);
        }

        [Fact]
        public void TransformThatFailsPartWayLeavesTheObjectAsItWas()
        {
            Document doc = Document.Create(session, "fail");
            PlainObj obj = PlainObj.Create(Layer.Create(doc, "L"), null, "Thing");
            LinePrimitive good = LinePrimitive.Create(obj, null, line(), "Solid");
            // This second primitive makes Transform throw. The asserts then check that the first
            // primitive and the object's axes were left untouched, meaning the transform is all or
            // nothing.
            LinePrimitive.CreateXml(obj, null, "<line arcs='0 0 0 1'/>");
            var shift = new Transformation(new Axes(new Dravarel.Adk.Point(10, 0, 0)), new Axes());
            Assert.Throws<InvalidOperationException>(() => obj.Transform(shift));
            Assert.Equal(new Axes(), obj.Axes);
            Assert.Equal(new Dravarel.Adk.Point(0, 0, 0), good.Polyline.Points[0]);
        }

        [Fact]
        public void SelectionHoldsWhatWasAddedUntilRemovedOrCleared()
        {
            Document doc = Document.Create(session, "sel");
            Layer layer = Layer.Create(doc, "L");
            PlainObj a = PlainObj.Create(layer, null, "A"), b = PlainObj.Create(layer, null, "B");
            LinePrimitive prim = LinePrimitive.Create(b, null, line(), "Solid");
            using (var sel = new Dravarel.Adk.Selection(doc))
            {
                sel.Add(a);
                sel.Add(prim);
                // Adding the same object a second time keeps a single entry, and items stay in the
                // order they were first added.
                sel.Add(a);
                Assert.Equal(new object[] { a, prim }, sel.Items.Cast<object>().ToArray());
                // GetObjs also yields b, which was never added itself, because it owns the
                // selected primitive.
                Assert.Equal(new[] { a, b }, sel.GetObjs<PlainObj>().ToArray());
                sel.Remove(a);
                Assert.Equal(new object[] { prim }, sel.Items.Cast<object>().ToArray());
                sel.Clear();
                Assert.Empty(sel.Items.Cast<object>());
            }
        }

        [Fact]
        public void SelectionGivesTheLayerOfConsecutiveObjectsOnce()
        {
            Document doc = Document.Create(session, "layers");
            Layer a = Layer.Create(doc, "A"), b = Layer.Create(doc, "B");
            using (var sel = new Dravarel.Adk.Selection(doc))
            {
                sel.Add(PlainObj.Create(a, null, "X"));
                sel.Add(PlainObj.Create(a, null, "Y"));
                sel.Add(PlainObj.Create(b, null, "Z"));
                // X and Y lie on layer A one after the other, then Z on B, so layer A is reported
                // once and the result is A, B.
                Assert.Equal(new[] { a, b }, sel.GetLayers().ToArray());
            }
        }

        [Fact]
        public void ClassUsedOnlyInAnAssemblyIsFoundFromTheLayer()
        {
            Document doc = Document.Create(session, "asm");
            Layer layer = Layer.Create(doc, "L");
            Assembly group = Assembly.Create(layer, null, "Group");
            PlainObj door = PlainObj.Create(group, null, "Door");
            // The layer lists only its top-level objects, so the door inside the assembly is
            // missing here. It is found by GetObjs below, and its class appears in Ocds.
            Assert.Equal(new Obj[] { group }, layer.Objs.ToArray());
            Assert.Equal(new[] { door }, layer.GetObjs<PlainObj>().ToArray());
            Assert.Equal(new[] { "Group", "Door" }, layer.Ocds.Select(o => o.Name).ToArray());
            // Moving the door onto the layer with a null position empties the assembly and makes
            // the layer its owner.
            door.MoveTo(layer, null);
            Assert.Empty(group.Objs);
            Assert.Same(layer, door.LayerLike);
        }

        [Fact]
        public void ClumpKeepsItsPolyfaceAndMeasuresItsVolume()
        {
            string path = Path.Combine(folder, "box.drw");
            Document doc = Document.Create(session, "box");
            PlainObj obj = PlainObj.Create(Layer.Create(doc, "L"), null, "Box");
            ClumpPrimitive.Create(obj, null, cube(2), "Concrete", "Solid", false);
            doc.SaveAs(path);
            doc.Close();
            ClumpPrimitive clump = ((PlainObj)Document.Open(session, path).Layers.Single().Objs.Single()).GetPrimitives<ClumpPrimitive>().Single();
            Assert.True(clump.IsSolid);
            // For a cube of side 2, the volume is 2³ = 8 and the area is 6 × 2² = 24, both checked
            // to 9 decimal places.
            Assert.Equal(8.0, clump.Volume(), 9);
            Assert.Equal(24.0, clump.Area(), 9);
            Assert.Equal("Concrete", clump.MaterialName);
        }

        /// <summary>A cube of side s, faces anticlockwise seen from outside.</summary>
        static Polyface cube(double s)
        {
            var pf = new Polyface();
            var v = new Vertex[8];
            // The bits of i pick the corner: bit 0 gives x, bit 1 gives y and bit 2 gives z. For
            // example, i = 5 (binary 101) gives (s, 0, s).
            for (int i = 0; i < 8; i++) v[i] = pf.Vertices.Add(new Dravarel.Adk.Point((i & 1) * s, ((i >> 1) & 1) * s, ((i >> 2) & 1) * s));
            int[][] faces = { new[] { 0, 2, 3, 1 }, new[] { 4, 5, 7, 6 }, new[] { 0, 1, 5, 4 }, new[] { 2, 6, 7, 3 }, new[] { 0, 4, 6, 2 }, new[] { 1, 3, 7, 5 } };
            // Keyed by directed vertex pair. When a face walks an edge that an earlier face walked
            // the other way, it reuses that edge reversed. This way each of the 12 edges is
            // created once and shared by its two faces.
            var edges = new System.Collections.Generic.Dictionary<Tuple<int, int>, Edge>();
            foreach (int[] f in faces)
                pf.Faces.Add(Enumerable.Range(0, 4).Select(k =>
                {
                    int from = f[k], to = f[(k + 1) % 4];
                    Edge e;
                    if (edges.TryGetValue(Tuple.Create(to, from), out e)) return e.Reversed;
                    return edges[Tuple.Create(from, to)] = pf.Edges.Add(v[from], v[to], false);
                }).ToList());
            return pf;
        }
    }
}
