/*
 * Rebuilds a slab's solids whenever the slab object is edited. OnEdit keeps the line primitives,
 * restyles them and tags them "GM", and deletes every other primitive. buildSlab then stacks the
 * material layers: each non-void layer extrudes every swept-area polyline between its two offsets,
 * merges the prisms through xor and stores the result as a clump tagged "DEP".
 */
using System.Collections.Generic;

using Dravarel.Adk;
using UI = Dravarel.Adk.UI;
using mIfc = Dravarel.MicroGDS.Ifc;

namespace Dravarel.MicroGDS.BIM
{
  class Slab : IIntelligentObject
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

      mIfc.Slab slab = new mIfc.Slab(plainObj);

      // Remove all non linetype representation.

      foreach (Primitive primitive in new List<Primitive>(plainObj.GetPrimitives<Primitive>()))
      {
        // Iteration runs over a copied list, so deleting primitives inside the loop leaves the
        // enumeration intact; clumps from an earlier build are removed here before new ones are
        // made.
        LinePrimitive line = primitive as LinePrimitive;
        if (line != null)
        {
          if (slab.Linestyle != null)
            line.LinestyleName = slab.Linestyle;
          Utils.Reps("GM").StoreTo(line);
        }
        else
          primitive.Delete();
      }
      buildSlab(plainObj, slab);
      return true;
    }

    #endregion

    private IEnumerable<Polyface> fragments(IEnumerable<Polyline> lines, Axes axes, double z0, double z1)
    {
      Transformation t = new Transformation(axes, new Axes());

      foreach (Polyline l in lines)
      {
        Polyline r = l / t;
        Polyface p = Utils.ExtrudeZ(z0, z1, t, r);
        yield return p;
      }
    }

    /// <summary>
    /// Folds the prisms by symmetric difference, so areas covered an even number of times cancel:
    /// an outer outline followed by an inner one yields the outer prism minus the inner, a hole. No
    /// input gives an empty Polyface.
    /// </summary>
    private Polyface xor(IEnumerable<Polyface> f)
    {
      Polyface r = new Polyface();

      foreach (Polyface p in f)
        r = Polyface.Combine(r.Subtract(p), p.Subtract(r));
      return r;
    }

    private void buildSlab(PlainObj obj, mIfc.Slab s)
    {
      // Layers stack from the reference offset: starting at −100 with thicknesses 50 and 150, the
      // layers span −100..−50 and −50..100. Void layers still advance the offset.
      double ofs = s.OffsetFromReferenceLine;

      foreach (mIfc.MaterialLayer l in s.MaterialLayerSet)
      {
        double ofs1 = ofs + l.LayerThickness;

        if (!l.IsAVoid)
        {
          Polyface pf = xor(fragments(s.SweptArea, s.Placement, ofs, ofs1));
          Utils.CreateClump(obj, null, pf, l.Material.Name, l.Material.MGDSSectionLinestyle, Utils.Reps("DEP"));
        }

        ofs = ofs1;
      }
    }

    public UI.HitGeometry OnPlacing(UI.Hit what)
    {
      return UI.HitGeometry.Link_start;
    }

    public void OnPlaced(UI.Hit what, UI.Hit where)
    {
    }

    public void OnOtherPlaced(UI.Hit where, UI.Hit what)
    {
    }

    public void OnLinkedPlaced(Obj obj, UI.Hit what, UI.Hit where)
    {
    }
  }
}
