using System;
using System.Linq;

using Dravarel.Adk;
using Dravarel.Adk.UI;
using Dravarel.MicroGDS.BIM;

namespace BimExample {
  /// <summary>
  /// Plays the CAD program: in a domain with the host session, it makes a drawing, calls the BIM
  /// classes as objects are edited and placed (a wall from a line, a door, a window and a user's
  /// opening placed in it, a slab from a closed outline, then each view kind), as linked objects
  /// hear of a move, as a base height changes, as a viewer's selection changes and as the door
  /// moves off the wall, and prints what they wrote.
  /// </summary>
  static class Program {
    // The CAD program finds an object's intelligent class by name.
    static T intelligent<T>(string name) =>
      (T)Activator.CreateInstance(typeof(WallStandardCase).Assembly.GetType("Dravarel.MicroGDS.BIM." + name, true));

    static void store(IAttributed on, params AttVal[] values) {
      foreach (AttVal v in values) {
        v.StoreTo(on);
      }
    }

    static Hit objHit(PlainObj obj, Point at) =>
      new Hit(obj.Document, HitGeometry.Obj | HitGeometry.Position, SnapType.Fixed, at, default(Arc), obj.Layer, obj, null, 0, 0, Justification.CenterCenter);

    // What the CAD program does when 'what' is placed on 'where': both classes hear of it, and the
    // placed object is edited again.
    static void place(PlainObj what, IIntelligentObject whatClass, PlainObj where, IIntelligentObject whereClass) {
      Hit whatHit = objHit(what, what.Axes.Origin), whereHit = objHit(where, what.Axes.Origin);
      whatClass.OnPlaced(whatHit, whereHit);
      whereClass.OnOtherPlaced(whereHit, whatHit);
      whatClass.OnEdit(what, what);
    }

    static string span(Primitive p) =>
      string.Format("x {0:0}..{1:0}, y {2:0}..{3:0}, z {4:0}..{5:0}", p.Extent.Lo.X, p.Extent.Hi.X, p.Extent.Lo.Y, p.Extent.Hi.Y, p.Extent.Lo.Z, p.Extent.Hi.Z);

    static void report(string name, PlainObj obj) {
      Console.WriteLine("{0}: {1}", name, string.Join(", ", obj.Primitives.Cast<Primitive>().Select(p =>
        p is ClumpPrimitive c ? string.Format("clump {0} {1:0.###} m3", c.MaterialName, c.Volume() * 1e-9) : p.GetType().Name)));
      foreach (string mnem in new[] { "*IOICutters", "*IOIInsertedIn" }) {
        if (obj.AttributeData[mnem] is LinkAttributeDatum links) {
          Console.WriteLine("  {0}: {1} link(s)", mnem, links.Count);
        }
      }
      if (obj.AttributeData["*IOIInsertedIn"] is LinkAttributeDatum inserted && (inserted[0].HitGeometry & HitGeometry.LineSegmentPosition) == HitGeometry.LineSegmentPosition) {
        Console.WriteLine("  in the wall line's segment {0} at {1:0.###} along", inserted[0].LineSegmentNumber, inserted[0].LineSegmentDistanceAlong);
      }
      foreach (ClumpPrimitive c in obj.GetPrimitives<ClumpPrimitive>().Where(c => c.AttributeData["*IOICutter"] != null)) {
        Console.WriteLine("  cutter {0}", span(c));
      }
      LinePrimitive line = obj.GetPrimitives<LinePrimitive>().FirstOrDefault();
      foreach (string mnem in new[] { "*IOILeftOffset", "*IOIRightOffset" }) {
        if (line?.AttributeData[mnem] is LengthAttributeDatum offset) {
          Console.WriteLine("  {0} = {1}", mnem, offset[0]);
        }
      }
    }

    static void Main() {
      Dravarel.MgdsImp.Session.SetHost();
      Document doc = Document.Create(Dravarel.Adk.MicroGDS.Session.Host, "bim");
      Layer layer = Layer.Create(doc, "BIM");

      // A 6 m wall, 2.7 m high: 100 brick, a 50 cavity, 100 block.
      IIntelligentObject wallClass = intelligent<IIntelligentObject>("WallStandardCase");
      PlainObj wall = PlainObj.Create(layer, null, "IfcWallStandardCase");
      LinePrimitive axis = LinePrimitive.Create(wall, null, new Polyline(new Point(0, 0, 0), new Point(6000, 0, 0)), "DEFAULT");
      store(axis, AttVal.Length("IfcExtrudedAreaSolid#Depth", 2700),
        AttVal.Length("IfcMaterialLayer#LayerThickness#1", 100), AttVal.Text("IfcMaterial#Name#1", "BRICK"), AttVal.Text("IfcMaterial#MGDSSection-Linestyle#1", "DEFAULT"),
        AttVal.Length("IfcMaterialLayer#LayerThickness#2", 50),
        AttVal.Length("IfcMaterialLayer#LayerThickness#3", 100), AttVal.Text("IfcMaterial#Name#3", "BLOCK"), AttVal.Text("IfcMaterial#MGDSSection-Linestyle#3", "DEFAULT"));
      wallClass.OnEdit(null, wall);
      report("wall", wall);

      // A door at 1 m and a window at 4 m along the wall.
      IIntelligentObject doorClass = intelligent<IIntelligentObject>("Door");
      PlainObj door = PlainObj.Create(layer, null, "IfcDoor");
      door.Axes = new Axes(new Point(1000, 0, 0));
      store(door, AttVal.Length("IfcDoorLiningProperties#LiningThickness", 40));
      doorClass.OnEdit(null, door);
      // While the door is dragged over the wall it asks what it may be placed on.
      Console.WriteLine("dragging the door: it asks for 0x{0:X}", doorClass.OnPlacing(objHit(door, door.Axes.Origin)));
      place(door, doorClass, wall, wallClass);
      report("door", door);
      Console.WriteLine("  lining {0}", span(door.GetPrimitives<ClumpPrimitive>().First()));

      IIntelligentObject windowClass = intelligent<IIntelligentObject>("Window");
      PlainObj window = PlainObj.Create(layer, null, "IfcWindow");
      window.Axes = new Axes(new Point(4000, 0, 0));
      store(window, AttVal.Length("IfcWindow#OverallWidth", 1200), AttVal.Length("IfcWindow#OverallHeight", 1000),
        AttVal.Length("IfcOpening#MGDSBaseHeight", 900));
      windowClass.OnEdit(null, window);
      place(window, windowClass, wall, wallClass);
      report("window", window);

      // A hole the user drew: a box tagged as a cutter, and a plan line shown in M(arked) views.
      IIntelligentObject userClass = intelligent<IIntelligentObject>("UserOpening");
      PlainObj hole = PlainObj.Create(layer, null, "Opening");
      hole.Axes = new Axes(new Point(2500, 0, 1500));
      Polyface box = Polyface.Extrude(new Point(0, 400, 0), new Point(0, -150, 0), new Vector(0, 0, 1), null, new Polyline(new Point(2500, 1500, 0), new Point(3100, 1500, 0), new Point(3100, 2100, 0), new Point(2500, 2100, 0), new Point(2500, 1500, 0)));
      store(ClumpPrimitive.Create(hole, null, box, "DEFAULT", "DEFAULT", false), AttVal.Text("IOICutter", "Yes"));
      store(LinePrimitive.Create(hole, null, new Polyline(new Point(2500, 0, 0), new Point(3100, 0, 0)), "DEFAULT"), AttVal.Text("IOIRepresentations", "GM"));
      Hit onLayer = new Hit(doc, HitGeometry.Layer, SnapType.Fixed, default(Point), default(Arc), layer, null, null, 0, 0, Justification.CenterCenter);
      Console.WriteLine("user opening: a point hit is {0}, a layer hit {1}", userClass.OnPlacing(objHit(wall, hole.Axes.Origin)) == HitGeometry.ALLOWED ? "accepted" : "refused",
        userClass.OnPlacing(onLayer) == HitGeometry.ALLOWED ? "accepted" : "refused");
      userClass.OnEdit(null, hole);
      place(hole, userClass, wall, wallClass);
      foreach (Primitive p in hole.Primitives) {
        Console.WriteLine("  {0} {1}: *IOICutter {2}, *IOIRepresentations {3}", p is ClumpPrimitive ? "clump" : "line", span(p),
          (p.AttributeData["*IOICutter"] as TextAttributeDatum)?.Text ?? "-", (p.AttributeData["*IOIRepresentations"] as TextAttributeDatum)?.Text ?? "-");
      }
      // The wall edited again: its openings' cutters are cut out of each leaf.
      wallClass.OnEdit(wall, wall);
      report("wall with openings", wall);

      // A 200 concrete slab under a 6 m x 4 m outline.
      IIntelligentObject slabClass = intelligent<IIntelligentObject>("Slab");
      PlainObj slab = PlainObj.Create(layer, null, "IfcSlab");
      LinePrimitive.Create(slab, null, new Polyline(new Point(0, 0, 0), new Point(6000, 0, 0), new Point(6000, 4000, 0), new Point(0, 4000, 0), new Point(0, 0, 0)), "DEFAULT");
      store(slab, AttVal.Length("IfcMaterialLayer#LayerThickness#1", 200), AttVal.Text("IfcMaterial#Name#1", "CONCRETE"), AttVal.Text("IfcMaterial#MGDSSection-Linestyle#1", "DEFAULT"));
      slabClass.OnEdit(null, slab);
      report("slab", slab);

      // A window's view given the general-arrangement drawing style.
      Dravarel.Adk.Window w = Dravarel.Adk.Window.Create(doc, "Plan");
      Phase.Create(w, null, layer.LinkNumber, PhaseStatus.Editable);
      View before = new View(), after = new View();
      after.DrawingStyle = "GA";
      intelligent<IIntelligentView>("GAView").OnEdit(w, before, ref after);
      Console.WriteLine("view: {0}, {1:0} x {2:0} around {3}", after.ViewType, after.Width, after.Height, after.Center);

      // The window's other view kinds; the detail and ceiling views cut at the window's heights.
      store(w, AttVal.Length("IVISectionHeight", 1200), AttVal.Length("IVICeilingSectionHeight", 2400));
      foreach (string kind in new[] { "DetailView", "CeilingView", "ElevationView", "PerspectiveView" }) {
        View v = new View();
        v.DrawingStyle = kind;
        intelligent<IIntelligentView>(kind).OnEdit(w, new View(), ref v);
        Plane? cut = (v.GetClip() as ViewClipPlanes)?.Planes.Single();
        Console.WriteLine("{0}: {1}, {2:0} x {3:0} around {4}, looking along ({5:0.##}, {6:0.##}, {7:0.##}){8}", kind, v.ViewType, v.Width, v.Height, v.Center,
          (v.Look - v.Eye).Unit.X, (v.Look - v.Eye).Unit.Y, (v.Look - v.Eye).Unit.Z,
          cut != null ? string.Format(", cut at z {0:0} facing {1}", cut.Value.Project(new Point(0, 0, 0)).Z, cut.Value.Normal.Z > 0 ? "up" : "down")
          : v.ViewType == View.ProjectionType.PERSPECTIVE ? string.Format(" at {0} from {1:0} away", v.Look, (v.Eye - v.Look).Length) : "");
      }

      // The wall moved 500 across: the openings linked to it hear of it and are edited again.
      wall.Transform(new Transformation(new Axes(new Point(0, 500, 0)), new Axes()));
      Hit moved = objHit(wall, wall.Axes.Origin),
        movedTo = new Hit(doc, HitGeometry.Layer | HitGeometry.Position, SnapType.Fixed, wall.Axes.Origin, default(Arc), layer, null, null, 0, 0, Justification.CenterCenter);
      wallClass.OnPlaced(moved, movedTo);
      foreach ((PlainObj o, IIntelligentObject c) in new[] { (door, doorClass), (window, windowClass) }) {
        c.OnLinkedPlaced(o, moved, movedTo);
        c.OnEdit(o, o);
        Console.WriteLine("after the wall moved, {0} cutter {1}", o.OcdName, span(o.GetPrimitives<ClumpPrimitive>().Single(p => p.AttributeData["*IOICutter"] != null)));
      }

      // The window's base height changed while it was FREE: it is CONSTRAINED again.
      store(window, AttVal.Enum("IfcOpening#MGDSBaseHeightMode", Dravarel.MicroGDS.Ifc.BaseHeightMode.FREE));
      windowClass.OnEdit(window, window);
      Obj old = window.CopyTo(layer, null);
      store(window, AttVal.Length("IfcOpening#MGDSBaseHeight", 1100));
      windowClass.OnEdit(old, window);
      old.Delete();
      Console.WriteLine("window base height 900 -> 1100 while FREE: mode {0}, cutter {1}",
        (Dravarel.MicroGDS.Ifc.BaseHeightMode)((EnumerationAttributeDatum)window.AttributeData["IfcOpening#MGDSBaseHeightMode"])[0],
        span(window.GetPrimitives<ClumpPrimitive>().Single(p => p.AttributeData["*IOICutter"] != null)));

      // A viewer over the window: selecting the wall marks its primitives shown in M views.
      using (System.Windows.Forms.Form form = new System.Windows.Forms.Form()) {
        Dravarel.Adk.UI.Controls.Viewer viewer = new Dravarel.Adk.UI.Controls.Viewer();
        form.Controls.Add(viewer);
        viewer.Window = w;
        Dravarel.Adk.Selection selection = new Dravarel.Adk.Selection(doc);
        selection.Add(wall);
        intelligent<IIntelligentView>("GAView").OnSelectionChanged(viewer, selection);
        Console.WriteLine("selecting the wall marks: {0}", string.Join(", ", viewer.ExtraData.GetPrimitives<Primitive>().Select(p => p.GetType().Name + " " + span(p))));
      }

      // The door placed on the layer instead: the wall hears of it and, edited again, no longer cuts it.
      Hit doorHit = objHit(door, door.Axes.Origin);
      doorClass.OnPlaced(doorHit, onLayer);
      wallClass.OnLinkedPlaced(wall, doorHit, onLayer);
      wallClass.OnEdit(wall, wall);
      report("wall after the door moved off it", wall);
    }
  }
}
