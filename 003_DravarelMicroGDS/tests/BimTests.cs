/*
 * Calls the BIM intelligent classes through the hooks the CAD program uses: OnEdit, OnPlaced,
 * OnOtherPlaced, OnLinkedPlaced, OnPlacing and OnSelectionChanged. Results are checked by the
 * volumes and extents of the generated clumps, the link attributes written on each object, and the
 * settings of the edited views. Most tests build a 6000 mm three-layer wall with wall() and place
 * openings in it. Placing follows a fixed order: the opening's OnPlaced, then the wall's
 * OnOtherPlaced, then OnEdit on the opening, and last on the wall, so the wall cuts with cutters
 * already fitted to it.
 */
using System.Linq;

using Dravarel.Adk;
using Dravarel.Adk.UI;
using Dravarel.MicroGDS.BIM;
using Xunit;
using mIfc = Dravarel.MicroGDS.Ifc;

namespace Dravarel.MicroGDS.Tests {
  /// <summary>
  /// The BIM classes called as the CAD program calls them, on a drawing made through the host
  /// session that MicroGDSHost gives each domain.
  /// </summary>
  public class BimTests {
    readonly Layer layer;

    /// <summary>
    /// xUnit builds a new instance of this class for each test, so every test gets its own "bim"
    /// document and "BIM" layer.
    /// </summary>
    public BimTests() {
      Dravarel.MgdsImp.Session.SetHost();
      layer = Layer.Create(Document.Create(Dravarel.Adk.MicroGDS.Session.Host, "bim"), "BIM");
    }

    static void store(IAttributed on, params AttVal[] values) {
      foreach (AttVal v in values) {
        v.StoreTo(on);
      }
    }

    /// <summary>
    /// Layer i takes three values under the suffix "#i": its thickness, its material name and a
    /// section linestyle that is always "DEFAULT".
    /// </summary>
    static AttVal[] materialLayer(int i, double thickness, string name) => new[] {
      AttVal.Length("IfcMaterialLayer#LayerThickness#" + i, thickness),
      AttVal.Text("IfcMaterial#Name#" + i, name), AttVal.Text("IfcMaterial#MGDSSection-Linestyle#" + i, "DEFAULT") };

    static Hit objHit(PlainObj obj, Point at) =>
      new Hit(obj.Document, HitGeometry.Obj | HitGeometry.Position, SnapType.Fixed, at, default(Arc), obj.Layer, obj, null, 0, 0, Justification.CenterCenter);

    /// <summary>
    /// The wall's line runs from (0,0,0) to (6000,0,0) and is 2700 high. Its layers are 100 BRICK,
    /// a 50 layer with only a thickness, and 100 BLOCK, for 250 in all.
    /// </summary>
    PlainObj wall() {
      PlainObj w = PlainObj.Create(layer, null, "IfcWallStandardCase");
      LinePrimitive axis = LinePrimitive.Create(w, null, new Polyline(new Point(0, 0, 0), new Point(6000, 0, 0)), "DEFAULT");
      store(axis, AttVal.Length("IfcExtrudedAreaSolid#Depth", 2700), AttVal.Length("IfcMaterialLayer#LayerThickness#2", 50));
      store(axis, materialLayer(1, 100, "BRICK").Concat(materialLayer(3, 100, "BLOCK")).ToArray());
      // A text primitive the wall class should not keep; the first test checks that OnEdit has
      // removed it.
      TextPrimitive.Create(w, null, new RichString("old"), "DEFAULT", new Point(0, 0, 0), Justification.CenterCenter);
      new WallStandardCase().OnEdit(null, w);
      return w;
    }

    [Fact]
    public void WallFromALineGetsAClumpPerSolidLayerAndItsOffsets() {
      PlainObj w = wall();
      Assert.Equal(new[] { "BRICK", "BLOCK" }, w.GetPrimitives<ClumpPrimitive>().Select(c => c.MaterialName).ToArray());
      // Only the two named layers get a clump, each 6000 × 100 × 2700 = 1.62e9 mm³; the 50 layer
      // gets none.
      Assert.All(w.GetPrimitives<ClumpPrimitive>(), c => Assert.Equal(6000 * 100 * 2700.0, c.Volume(), 0));
      Assert.Empty(w.GetPrimitives<TextPrimitive>());
      LinePrimitive axis = w.GetPrimitives<LinePrimitive>().Single();
      // All 250 of the wall's thickness lies to the left of the axis, which for a line along +x is
      // +y; nothing lies to the right.
      Assert.Equal(250, ((LengthAttributeDatum)axis.AttributeData["*IOILeftOffset"])[0], 6);
      Assert.Equal(0, ((LengthAttributeDatum)axis.AttributeData["*IOIRightOffset"])[0], 6);
    }

    [Fact]
    public void SlabFromAClosedOutlineGetsAClumpPerLayer() {
      PlainObj slab = PlainObj.Create(layer, null, "IfcSlab");
      LinePrimitive.Create(slab, null, new Polyline(new Point(0, 0, 0), new Point(6000, 0, 0), new Point(6000, 4000, 0), new Point(0, 4000, 0), new Point(0, 0, 0)), "DEFAULT");
      // An open diagonal line next to the closed outline; Single below shows it adds no clump, yet
      // it still takes the SLAB linestyle.
      LinePrimitive.Create(slab, null, new Polyline(new Point(0, 0, 0), new Point(1000, 1000, 0)), "DEFAULT");
      store(slab, materialLayer(1, 200, "CONCRETE"));
      store(slab, AttVal.Text("IfcSlab#MGDSLinestyle", "SLAB"));
      new Slab().OnEdit(null, slab);
      Assert.Equal(6000 * 4000 * 200.0, slab.GetPrimitives<ClumpPrimitive>().Single().Volume(), 0);
      Assert.All(slab.GetPrimitives<LinePrimitive>(), l => Assert.Equal("SLAB", l.LinestyleName));
    }

    [Fact]
    public void DoorGetsItsCutterAndWhenPlacedInAWallIsLinkedBothWays() {
      PlainObj w = wall(), door = PlainObj.Create(layer, null, "IfcDoor");
      door.Axes = new Axes(new Point(1000, 0, 0));
      var doorClass = new Door();
      doorClass.OnEdit(null, door);
      ClumpPrimitive cutter = door.GetPrimitives<ClumpPrimitive>().Single(c => c.AttributeData["*IOICutter"] != null);
      // 1000 wide, 2250 high, through the wall and 100 past each side of the 50/50 default.
      Assert.Equal(1000 * 2250 * 300.0, cutter.Volume(), 0);
      Assert.Contains(door.GetPrimitives<LinePrimitive>(), l => l.LinestyleName == "MASK");

      Hit what = objHit(door, door.Axes.Origin), where = objHit(w, door.Axes.Origin);
      doorClass.OnPlaced(what, where);
      Hit inserted = ((LinkAttributeDatum)door.AttributeData["*IOIInsertedIn"])[0];
      // The insertion link points at the wall's axis line, not just at the wall object that was
      // hit.
      Assert.Equal(w.GetPrimitives<LinePrimitive>().Single().LinkNumber, inserted.Primitive.LinkNumber);
      var wallClass = new WallStandardCase();
      wallClass.OnOtherPlaced(where, what);
      // The wall's OnOtherPlaced records the door among its cutters.
      Assert.Equal(door.LinkNumber, ((LinkAttributeDatum)w.AttributeData["*IOICutters"]).Cast<Hit>().Single().Obj.LinkNumber);
    }

    [Fact]
    public void DoorPlacedInAWallIsFittedToItsFullThickness() {
      PlainObj w = wall(), door = PlainObj.Create(layer, null, "IfcDoor");
      door.Axes = new Axes(new Point(1000, 0, 0));
      store(door, AttVal.Length("IfcDoorLiningProperties#LiningThickness", 40));
      var doorClass = new Door();
      doorClass.OnPlaced(objHit(door, door.Axes.Origin), objHit(w, door.Axes.Origin));
      doorClass.OnEdit(door, door);
      Hit inserted = ((LinkAttributeDatum)door.AttributeData["*IOIInsertedIn"])[0];
      // The door's origin at x 1000 on the 6000 segment gives 1000 / 6000 ≈ 0.1667 along it.
      Assert.Equal(1000 / 6000.0, inserted.LineSegmentDistanceAlong, 9);
      Extent cutter = door.GetPrimitives<ClumpPrimitive>().Single(c => c.AttributeData["*IOICutter"] != null).Extent;
      // Once fitted, the cutter spans the wall's y 0..250 plus 100 past each face, giving y
      // −100..350.
      Assert.Equal(new[] { -100, 350.0 }, new[] { cutter.Lo.Y, cutter.Hi.Y });
      Extent lining = door.GetPrimitives<ClumpPrimitive>().First().Extent;
      // The first clump, the lining, spans the whole 250 thickness, whatever lining thickness is
      // stored.
      Assert.Equal(250, lining.Hi.Y - lining.Lo.Y, 6);
    }

    [Fact]
    public void WallEditedWithADoorPlacedInItLosesTheDoorsShareOfEachLeaf() {
      PlainObj w = wall(), door = PlainObj.Create(layer, null, "IfcDoor");
      door.Axes = new Axes(new Point(1000, 0, 0));
      var doorClass = new Door();
      var wallClass = new WallStandardCase();
      Hit what = objHit(door, door.Axes.Origin), where = objHit(w, door.Axes.Origin);
      doorClass.OnPlaced(what, where);
      wallClass.OnOtherPlaced(where, what);
      // The door is edited before the wall so its cutter is already fitted when the wall subtracts
      // it.
      doorClass.OnEdit(door, door);
      wallClass.OnEdit(w, w);
      // Each 6000 x 2700 x 100 leaf less the door's 1000 x 2250 opening through it.
      Assert.Equal(new[] { 1.395e9, 1.395e9 }, w.GetPrimitives<ClumpPrimitive>().Select(c => System.Math.Round(c.Volume())));
      Assert.All(w.GetPrimitives<ClumpPrimitive>(), c => Assert.True(c.IsSolid));
    }

    [Fact]
    public void DoorMovedOffItsWallNoLongerCutsItAndPlacedBackTwiceCutsItOnce() {
      PlainObj w = wall(), door = PlainObj.Create(layer, null, "IfcDoor"), window = PlainObj.Create(layer, null, "IfcWindow");
      door.Axes = new Axes(new Point(1000, 0, 0));
      window.Axes = new Axes(new Point(4000, 0, 0));
      store(window, AttVal.Length("IfcWindow#OverallWidth", 1200), AttVal.Length("IfcWindow#OverallHeight", 1000), AttVal.Length("IfcOpening#MGDSBaseHeight", 900));
      var wallClass = new WallStandardCase();
      Hit doorHit = objHit(door, door.Axes.Origin), onWall = objHit(w, door.Axes.Origin);
      // Each opening goes through the same four calls, so both door and window end up linked to
      // the wall as cutters.
      foreach ((PlainObj o, WallOpening c) in new (PlainObj, WallOpening)[] { (door, new Door()), (window, new Dravarel.MicroGDS.BIM.Window()) }) {
        c.OnEdit(null, o);
        c.OnPlaced(objHit(o, o.Axes.Origin), objHit(w, o.Axes.Origin));
        wallClass.OnOtherPlaced(objHit(w, o.Axes.Origin), objHit(o, o.Axes.Origin));
        c.OnEdit(o, o);
      }
      Hit onLayer = new Hit(layer.Document, HitGeometry.Layer, SnapType.Fixed, default(Point), default(Arc), layer, null, null, 0, 0, Justification.CenterCenter);
      new Door().OnPlaced(doorHit, onLayer);
      // The wall hears that the door went to a bare layer hit and drops it from its cutters before
      // being edited again.
      wallClass.OnLinkedPlaced(w, doorHit, onLayer);
      wallClass.OnEdit(w, w);
      Assert.Null(door.AttributeData["*IOIInsertedIn"]);
      // Only the window's link remains.
      Assert.Single((LinkAttributeDatum)w.AttributeData["*IOICutters"]);
      // Each 6000 x 2700 x 100 leaf less only the window's 1200 x 1000 opening.
      Assert.Equal(new[] { 1.5e9, 1.5e9 }, w.GetPrimitives<ClumpPrimitive>().Select(c => System.Math.Round(c.Volume())));
      // Placing the door back on the wall twice adds one link, not two, so the count with the
      // window is 2.
      wallClass.OnLinkedPlaced(w, doorHit, onWall);
      wallClass.OnLinkedPlaced(w, doorHit, onWall);
      Assert.Equal(2, ((LinkAttributeDatum)w.AttributeData["*IOICutters"]).Count);
    }

    [Fact]
    public void WindowGetsItsCutterAndAChangedBaseHeightConstrainsIt() {
      PlainObj before = PlainObj.Create(layer, null, "IfcWindow"), window = PlainObj.Create(layer, null, "IfcWindow");
      store(before, AttVal.Length("IfcOpening#MGDSBaseHeight", 0));
      store(window, AttVal.Length("IfcWindow#OverallWidth", 1200), AttVal.Length("IfcWindow#OverallHeight", 1000),
        AttVal.Length("IfcOpening#MGDSBaseHeight", 900), AttVal.Enum("IfcOpening#MGDSBaseHeightMode", mIfc.BaseHeightMode.FREE));
      // "before" stores a base height of 0 and "window" stores 900, so the edit sees a changed
      // base height and sets the mode from FREE to CONSTRAINED.
      new Dravarel.MicroGDS.BIM.Window().OnEdit(before, window);
      ClumpPrimitive cutter = window.GetPrimitives<ClumpPrimitive>().Single(c => c.AttributeData["*IOICutter"] != null);
      // The cutter has the same 300 depth as an unplaced door's: 1200 × 1000 × 300.
      Assert.Equal(1200 * 1000 * 300.0, cutter.Volume(), 0);
      Assert.Equal((int)mIfc.BaseHeightMode.CONSTRAINED, ((EnumerationAttributeDatum)window.AttributeData["IfcOpening#MGDSBaseHeightMode"])[0]);
    }

    [Fact]
    public void UserOpeningCopiesItsTagsAndDropsStaleCopies() {
      PlainObj opening = PlainObj.Create(layer, null, "Opening");
      LinePrimitive tagged = LinePrimitive.Create(opening, null, new Polyline(new Point(0, 0, 0), new Point(1, 0, 0)), "DEFAULT");
      LinePrimitive stale = LinePrimitive.Create(opening, null, new Polyline(new Point(0, 0, 0), new Point(0, 1, 0)), "DEFAULT");
      store(tagged, AttVal.Text("IOICutter", "Yes"));
      store(stale, AttVal.Text("*IOICutter", "Yes"));
      // A primitive tagged "IOICutter" gets a "*IOICutter" copy, and one carrying "*IOICutter"
      // without the source tag loses it.
      new UserOpening().OnEdit(null, opening);
      Assert.Equal("Yes", ((TextAttributeDatum)tagged.AttributeData["*IOICutter"]).Text);
      Assert.Null(stale.AttributeData["*IOICutter"]);
    }

    [Fact]
    public void UserOpeningAcceptsOnlyAHitWithAPoint() {
      PlainObj w = wall();
      Hit onLayer = new Hit(layer.Document, HitGeometry.Layer, SnapType.Fixed, default(Point), default(Arc), layer, null, null, 0, 0, Justification.CenterCenter);
      // An object hit carrying a position is accepted, and a hit on a layer alone is refused.
      Assert.Equal(HitGeometry.ALLOWED, new UserOpening().OnPlacing(objHit(w, new Point(2500, 0, 0))));
      Assert.Equal(HitGeometry.ALLOWED_REJECT, new UserOpening().OnPlacing(onLayer));
    }

    [Fact]
    public void DetailViewCutsAtTheWindowsSectionHeight() {
      PlainObj w = wall();
      Dravarel.Adk.Window plan = Dravarel.Adk.Window.Create(layer.Document, "Plan");
      Phase.Create(plan, null, layer.LinkNumber, PhaseStatus.Editable);
      View old = new View(), v = new View();
      v.DrawingStyle = "Detail";
      new DetailView().OnEdit(plan, old, ref v);
      Plane cut = ((ViewClipPlanes)v.GetClip()).Planes.Single();
      Assert.Equal(-1, cut.Normal.Z, 9);
      // No section height is stored on this window, and the cut still lies at z 1500 with a
      // downward normal.
      Assert.Equal(1500, cut.Project(new Point(0, 0, 0)).Z, 6);
      Assert.Equal(View.ProjectionType.PARALLEL, v.ViewType);
    }

    /// <summary>
    /// The phase links the new window to the test's layer by its link number, with editable status.
    /// </summary>
    Dravarel.Adk.Window plan() {
      Dravarel.Adk.Window p = Dravarel.Adk.Window.Create(layer.Document, "Plan");
      Phase.Create(p, null, layer.LinkNumber, PhaseStatus.Editable);
      return p;
    }

    /// <summary>
    /// The drawing style is the class's own name, for example "ElevationView", and the edit starts
    /// from a blank previous view.
    /// </summary>
    View init(SimpleView kind) {
      View v = new View();
      v.DrawingStyle = kind.GetType().Name;
      kind.OnEdit(plan(), new View(), ref v);
      return v;
    }

    [Fact]
    public void ElevationViewLooksAlongTheWindowsY() {
      // The wall is made only so that the layer has content for the view to frame.
      wall();
      View v = init(new ElevationView());
      Assert.Equal(View.ProjectionType.PARALLEL, v.ViewType);
      Assert.Equal(1, (v.Look - v.Eye).Unit.Y, 9);
      Assert.Null(v.GetClip());
    }

    [Fact]
    public void PerspectiveViewLooksAtTheMiddleOfTheWindowsExtent() {
      wall();
      View v = init(new PerspectiveView());
      Assert.Equal(View.ProjectionType.PERSPECTIVE, v.ViewType);
      // The middle of the wall's extent, x 0..6000, y 0..250, z 0..2700, is (3000, 125, 1350).
      Assert.Equal(new[] { 3000, 125, 1350.0 }, new[] { v.Look.X, v.Look.Y, v.Look.Z });
    }

    [Fact]
    public void SelectingTheSoleWallMarksItsAxisInTheViewer() {
      PlainObj w = wall();
      // Disposing the form also disposes the viewer, which was added to it as a child control.
      using (var form = new System.Windows.Forms.Form()) {
        var viewer = new Dravarel.Adk.UI.Controls.Viewer();
        form.Controls.Add(viewer);
        viewer.Window = plan();
        var selection = new Dravarel.Adk.Selection(layer.Document);
        selection.Add(w);
        new GAView().OnSelectionChanged(viewer, selection);
        // Exactly one primitive is marked, and it is the wall's axis line.
        Assert.Equal(w.GetPrimitives<LinePrimitive>().Single().LinkNumber, viewer.ExtraData.GetPrimitives<Primitive>().Single().LinkNumber);
      }
    }
  }
}
