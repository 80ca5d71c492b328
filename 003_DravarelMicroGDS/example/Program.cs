using System;
using System.Linq;

using Dravarel.Adk;
using Dravarel.Adk.UI;
using Dravarel.MicroGDS.BIM;

namespace BimExample {
  /// <summary>
  /// Plays the CAD program: in a domain with the host session, it makes a drawing, calls the BIM
  /// classes as objects are edited and placed (a wall from a line, a door and a window placed in
  /// it, a slab from a closed outline, then a general-arrangement view), and prints what they wrote.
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
    // placed object is edited again. (Editing the wall again would cut the openings' cutters out of
    // its solids: solid booleans the kernel stand-in does not have.)
    static void place(PlainObj what, IIntelligentObject whatClass, PlainObj where, IIntelligentObject whereClass) {
      Hit whatHit = objHit(what, what.Axes.Origin), whereHit = objHit(where, what.Axes.Origin);
      whatClass.OnPlaced(whatHit, whereHit);
      whereClass.OnOtherPlaced(whereHit, whatHit);
      whatClass.OnEdit(what, what);
    }

    static void report(string name, PlainObj obj) {
      Console.WriteLine("{0}: {1}", name, string.Join(", ", obj.Primitives.Cast<Primitive>().Select(p =>
        p is ClumpPrimitive c ? string.Format("clump {0} {1:0.###} m3", c.MaterialName, c.Volume() * 1e-9) : p.GetType().Name)));
      foreach (string mnem in new[] { "*IOICutters", "*IOIInsertedIn" }) {
        if (obj.AttributeData[mnem] is LinkAttributeDatum links) {
          Console.WriteLine("  {0}: {1} link(s)", mnem, links.Count);
        }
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
      place(door, doorClass, wall, wallClass);
      report("door", door);

      IIntelligentObject windowClass = intelligent<IIntelligentObject>("Window");
      PlainObj window = PlainObj.Create(layer, null, "IfcWindow");
      window.Axes = new Axes(new Point(4000, 0, 0));
      store(window, AttVal.Length("IfcWindow#OverallWidth", 1200), AttVal.Length("IfcWindow#OverallHeight", 1000),
        AttVal.Length("IfcOpening#MGDSBaseHeight", 900));
      windowClass.OnEdit(null, window);
      place(window, windowClass, wall, wallClass);
      report("window", window);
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
    }
  }
}
