/*
 * Rebuilds each wall line of an edited wall object as layered solids and tracks the objects placed
 * against it. OnEdit deletes every non-line primitive and passes each line to buildWall, which
 * sweeps one solid per non-void material layer along the line, applies face materials to the outer
 * layers, subtracts "*IOICutter" clumps of the objects listed in "*IOICutters", and records the
 * side offsets on the line. OnOtherPlaced and OnLinkedPlaced add and remove entries of that list.
 */
using System.Drawing;
using System.Collections.Generic;
using System.Linq;

using Dravarel.Adk;
using UI = Dravarel.Adk.UI;
using mIfc = Dravarel.MicroGDS.Ifc;

namespace Dravarel.MicroGDS.BIM
{
  public class WallStandardCase : IIntelligentObject
  {
    #region IIntelligentObject Members

    public bool OnEdit(Obj oldObj, Obj newObj)
    {
      if (newObj == null)
        return true;

      // Deletion.

      if (newObj.IsVirtual)
        return true;

      PlainObj plainObj = newObj as PlainObj;
      if (plainObj == null)
        return true;

      // Remove all non linetype representation.

      foreach (Primitive primitive in new List<Primitive>(plainObj.GetPrimitives<Primitive>()))
      {
        // The loop runs over a copy, so deleting clumps from an earlier build doesn't disturb
        // enumeration.
        LinePrimitive line = primitive as LinePrimitive;
        if (line != null)
          buildWall(line);
        else
          primitive.Delete();
      }
      return true;
    }

    #endregion

    #region Diagnostic

    private string msg(Primitive p)
    {
      char type = 'X';

      if (p is LinePrimitive)
        type = 'L';

      if (p is ClumpPrimitive)
        type = 'C';

      return string.Format("{0}{1} ", type, p.LinkNumber);
    }

    private void dump(PlainObj o)
    {
      string m = "";

      foreach (Primitive p in o.Primitives)
      {
        m += msg(p);
        m += ' ';
      }
    }

    #endregion

    #region Helpers

    /// <summary>
    /// Leaves mnem as a length datum holding only value; a datum of another type under that name is
    /// deleted and replaced.
    /// </summary>
    private static void resetAttribute(IAttributed abl, string mnem, double value)
    {
      AttributeDatum dat = abl.AttributeData[mnem];
      LengthAttributeDatum length = null;

      if (dat != null)
      {
        length = dat as LengthAttributeDatum;
        if (length == null)
          dat.Delete();
      }

      if (length == null)
        length = LengthAttributeDatum.Create(abl, mnem);

      length.Clear();
      length.Add(value);
    }

    private void buildWall(LinePrimitive lin)
    {
      mIfc.WallStandardCase wall = new mIfc.WallStandardCase(lin);

      if (wall.Linestyle != null)
        lin.LinestyleName = wall.Linestyle;

      Utils.Reps("GM").StoreTo(lin);

      // The axis offset is written to one side before the layers and the running total to the
      // other after: from −100 with layers 50, 100 and 50, right and left offsets are both 100
      // when DirectionSense is positive, names swapped otherwise.
      double ofs = wall.OffsetFromReferenceLine;
      int layerIndex = 0;

      // Move axis by ofs.

      resetAttribute(lin, wall.DirectionSense > 0 ? "*IOIRightOffset" : "*IOILeftOffset", -ofs);

      List<mIfc.MaterialLayer> list = new List<mIfc.MaterialLayer>(wall.MaterialLayerSet);

      foreach (mIfc.MaterialLayer l in list)
      {
        double ofs1 = ofs + l.LayerThickness;

        if (!l.IsAVoid)
        {
          // Let's create a vertical rectangle in the plane of the wall.

          Polyline rect = Utils.Rectangle(wall.DirectionSense > 0 ? ofs : -ofs1,
                                          0,
                                          wall.DirectionSense > 0 ? ofs1 : -ofs,
                                          wall.Depth);
          // The cross-section lies between ofs and ofs1, mirrored to −ofs1..−ofs when
          // DirectionSense isn't positive, and rises from 0 to Depth; it is swept along the axis
          // with Z up.
          Polyface pf = Polyface.Sweep(wall.AxisRepresentation,
                                       new Vector(0, 0, 1),
                                       FacetBy.Deviation(5),
                                       rect);

          // Manipulate the surface texture.

          if (layerIndex == 0 && wall.FirstLayerFaceMaterial != null)
          {
            foreach (Face f in pf.Faces)
            {
              // First-layer material goes to faces whose SurfaceTag ≡ 1 − DirectionSense (mod 4):
              // tags 4, 8 when DirectionSense is 1 and 2, 6 when it is −1; tag 0 is excluded.
              if (f.SurfaceTag > 0 && (f.SurfaceTag % 4) == 1 - wall.DirectionSense)
                f.MaterialName = wall.FirstLayerFaceMaterial;
            }
          }

          if (layerIndex == list.Count - 1 && wall.LastLayerFaceMaterial != null)
          {
            foreach (Face f in pf.Faces)
            {
              // The last layer takes tags ≡ 1 + DirectionSense: 2, 6 for sense 1 and 4, 8 for
              // sense −1, the side opposite the first layer.
              if (f.SurfaceTag > 0 && (f.SurfaceTag % 4) == 1 + wall.DirectionSense)
                f.MaterialName = wall.LastLayerFaceMaterial;
            }
          }

          // Cut the new Polyface with embedded *IOICutter clumps.

          LinkAttributeDatum cutters = lin.Obj
                                          .AttributeData["*IOICutters"] as LinkAttributeDatum;
          // Only hits to valid objects are used, and within them only clumps marked "*IOICutter",
          // as WallOpening.createCuttersAndMasks creates; each is subtracted from this layer's
          // solid.
          if (cutters != null)
          {
            foreach (UI.Hit hit in cutters)
            {
              if ((hit.HitGeometry & (UI.HitGeometry.Obj | UI.HitGeometry.Obj_valid)) == (UI.HitGeometry.Obj | UI.HitGeometry.Obj_valid))
              {
                foreach (ClumpPrimitive clump in hit.Obj.GetPrimitives<ClumpPrimitive>())
                {
                  if (clump.AttributeData["*IOICutter"] != null)
                    pf = pf.Subtract(clump.GetPolyface()) as Polyface;
                }
              }
            }
          }
          Utils.CreateClump(lin.Obj, lin, pf, l.Material.Name, l.Material.MGDSSectionLinestyle, Utils.Reps("DEP"));
        }

        // Void layers still advance the offset, leaving a gap between neighbouring solids.
        ofs = ofs1;
        layerIndex++;
      }
      resetAttribute(lin, wall.DirectionSense > 0 ? "*IOILeftOffset" : "*IOIRightOffset", ofs);
    }

    #endregion

    #region Placement

    public UI.HitGeometry OnPlacing(UI.Hit what)
    {
      return UI.HitGeometry.Link_start;
    }

    public void OnPlaced(UI.Hit what, UI.Hit where)
    {
    }

    /// <summary>
    /// Returns the existing link datum under mnem, deleting a datum of another type and creating an
    /// empty link if needed.
    /// </summary>
    private static LinkAttributeDatum obtainLink(IAttributed abl, string mnem)
    {
      AttributeDatum dat = abl.AttributeData[mnem];
      LinkAttributeDatum link = null;

      if (dat != null)
      {
        link = dat as LinkAttributeDatum;
        if (link == null)
          dat.Delete();
      }

      if (link == null)
        link = LinkAttributeDatum.Create(abl, mnem);

      return link;
    }

    /// <summary>
    /// Records the object just placed against this wall in "*IOICutters", once per object; a
    /// placement that is itself a valid link is ignored.
    /// </summary>
    public void OnOtherPlaced(UI.Hit where, UI.Hit what)
    {
      if ((what.HitGeometry & (UI.HitGeometry.Obj | UI.HitGeometry.Obj_valid | UI.HitGeometry.Link)) == (UI.HitGeometry.Obj | UI.HitGeometry.Obj_valid | UI.HitGeometry.Link))
        return;

      var cutters = obtainLink(where.Obj, "*IOICutters");
      foreach (UI.Hit hit in cutters)
      {
        if ((hit.HitGeometry & (UI.HitGeometry.Obj_valid | UI.HitGeometry.Obj)) == (UI.HitGeometry.Obj_valid | UI.HitGeometry.Obj) &&
            hit.Obj == what.Obj)
          return;
      }
      cutters.Add(what);
    }

    public void OnLinkedPlaced(Obj obj, UI.Hit what, UI.Hit where)
    {
      if ((what.HitGeometry & (UI.HitGeometry.Obj | UI.HitGeometry.Obj_valid | UI.HitGeometry.Link)) == (UI.HitGeometry.Obj | UI.HitGeometry.Obj_valid | UI.HitGeometry.Link))
        return;

      if ((where.HitGeometry & (UI.HitGeometry.Obj_valid | UI.HitGeometry.Obj)) == (UI.HitGeometry.Obj_valid | UI.HitGeometry.Obj) &&
           where.Obj == obj)
      {
        OnOtherPlaced(where, what);       // 'obj' also has the cutter reference.
        return;
      }

      // The cutter was removed from 'obj', so remove from the reference set.

      var cutters = obtainLink(obj, "*IOICutters");
      // Hits are copied before Clear so the list can be rebuilt; entries that aren't valid objects
      // are dropped along with those pointing at the removed object.
      List<UI.Hit> l = new List<UI.Hit>(cutters.OfType<UI.Hit>());
      cutters.Clear();
      foreach (UI.Hit hit in l)
      {
        if ((hit.HitGeometry & (UI.HitGeometry.Obj_valid | UI.HitGeometry.Obj)) == (UI.HitGeometry.Obj_valid | UI.HitGeometry.Obj) &&
            (hit.Obj) != what.Obj)
          cutters.Add(hit);
      }
    }

    #endregion
  }
}
