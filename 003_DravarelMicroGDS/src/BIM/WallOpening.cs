/*
 * Base for openings hosted by walls. OnEdit switches the base-height mode to CONSTRAINED when an
 * edit changes the single base-height value, then hands the plain object to the subclass through
 * OnEditImp. createCuttersAndMasks builds the box that WallStandardCase subtracts from walls, plus
 * a "MASK" outline. OnPlaced links the opening to the closest segment of a hit wall line through
 * one "*IOIInsertedIn" link, or drops that link when no wall line is found.
 */
using System;

using Dravarel.Adk;
using Dravarel.Adk.UI;
using mIfc = Dravarel.MicroGDS.Ifc;

namespace Dravarel.MicroGDS.BIM
{
  public abstract class WallOpening : IIntelligentObject
  {
    #region IIntelligentObject Members

    /// <summary>
    /// Runs on each edit of a real plain object, after any base-height mode change, to rebuild the
    /// subclass's geometry.
    /// </summary>
    protected abstract void OnEditImp(PlainObj obj); 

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

      // Only an edit with a previous state can detect a base-height change; a newly created object
      // keeps its stored mode.
      if (oldObj != null)
      {
        LengthAttributeDatum baseesNew = 
          newObj.FindAttribute("PR/O/L", "IfcOpening#MGDSBaseHeight") as LengthAttributeDatum;

        if (baseesNew != null && baseesNew.Count == 1)
        {
          LengthAttributeDatum baseesOld =
            oldObj.FindAttribute("PR/O/L", "IfcOpening#MGDSBaseHeight") as LengthAttributeDatum;

          // A missing or multi-valued old base height counts as a change, as does a different
          // value, e.g. 0 before and 900 after.
          if (baseesOld == null || baseesOld.Count != 1 || baseesOld[0] != baseesNew[0])
            AttVal.Enum<mIfc.BaseHeightMode>("IfcOpening#MGDSBaseHeightMode", mIfc.BaseHeightMode.CONSTRAINED).StoreTo(plainObj);
        }
      }

      OnEditImp(plainObj);
      return true;
    }

    #endregion

    #region Common Attributes

    protected void createCuttersAndMasks(PlainObj obj, mIfc.WallOpening o)
    {
      Transformation t = new Transformation(o.Axes, new Axes());

      Polyline cutter = Utils.Rectangle(0,
                                        0,
                                        o.OverallWidth,
                                        o.OverallHeight);

      // The cutter reaches h = 100 beyond both sides: with Right 150 and Left 50 it spans Y from
      // −250 to 150.
      double h = 100;
      double l = -o.Right - h;
      double r = o.Left + h;

      Transformation m = t;

      Polyface pf = Utils.ExtrudeY(l, r, m, cutter);
      ClumpPrimitive cp = ClumpPrimitive.Create(obj, null, pf, "DEFAULT", "DEFAULT", true);
      // WallStandardCase.buildWall subtracts only clumps carrying a "*IOICutter" attribute, so
      // this marker is what makes the box cut the wall.
      TextAttributeDatum td = TextAttributeDatum.Create(cp, "*IOIRepresentations");
      td.Text = "";
      TextAttributeDatum tdt = TextAttributeDatum.Create(cp, "*IOICutter");
      tdt.Text = "Yes";

      // The same Y span is drawn as a flat rectangle, with the width along X, and stored as a
      // "MASK" line with representation "G".
      cutter = Utils.Rectangle(0,
                               -o.Right - h,
                               o.OverallWidth,
                               o.Left + h);

      Utils.CreateLine(obj, cutter * t, "MASK", AttVal.Text("*IOIRepresentations", "G"));
    }

    #endregion

    #region Placement

    /// <summary>
    /// Unless the object being placed is already a valid link, asks for a target object, link
    /// start, origin point and element direction; otherwise it requests nothing.
    /// </summary>
    public virtual HitGeometry OnPlacing(Hit what)
    {
      if ((what.HitGeometry & (HitGeometry.Obj | HitGeometry.Obj_valid | HitGeometry.Link)) != (HitGeometry.Obj | HitGeometry.Obj_valid | HitGeometry.Link))
        return HitGeometry.Obj | HitGeometry.Link_start | HitGeometry.Origin_point | HitGeometry.Element_x;
      return 0;
    }

    public virtual void OnPlaced(Hit what, Hit where)
    {
      if ((what.HitGeometry & (HitGeometry.Obj | HitGeometry.Obj_valid | HitGeometry.Link)) == (HitGeometry.Obj | HitGeometry.Obj_valid | HitGeometry.Link))
        return;

      if ((where.HitGeometry & (HitGeometry.Obj_valid | HitGeometry.Obj)) == (HitGeometry.Obj_valid | HitGeometry.Obj))
      {
        // Searches every segment of the hit object's wall lines for the one closest to the click
        // point; rt holds the best distance so far.
        double rt = double.PositiveInfinity;
        int rIndex = -1;
        LinePrimitive rp = null;
        Arc ra = new Arc();

        // Only line primitives carrying "*IOIRightOffset" count as wall lines;
        // WallStandardCase.buildWall sets it on every line it builds.
        foreach (LinePrimitive p in where.Obj.GetPrimitives<LinePrimitive>())
        {
          AttributeDatum rsOffsetAD = p.AttributeData["*IOIRightOffset"];
          if (rsOffsetAD != null)
          {
            int index = 0;

            foreach (Arc a in p.Polyline.Arcs)
            {
              double u = a.Snap(where.Position);

              // Clamping keeps the snap point on the segment itself: a parameter of 1.3 is treated
              // as the segment end.
              if (u < 0)
                u = 0;
              if (u > 1)
                u = 1;

              double t;
              Point snap;
              Vector tan;
              double pm;

              a.Split(u, out t, out snap, out tan, out pm);
              
              double dm = (where.Position - snap).Length;
              if (dm < rt)
              {
                rt = dm;
                rIndex = index;
                rp = p;
                ra = a;
              }

              index++;
            }
          }
        }

        if (rp != null)
        {
          // The opening's own origin, not the click point, is projected onto the chosen segment,
          // so the link records where the opening sits along the wall.
          double u = ra.Snap(what.Obj.Axes.Origin);

          if (u < 0)
            u = 0;
          if (u > 1)
            u = 1;

          double t;
          Point snap;
          Vector tan;
          double pm;

          ra.Split(u, out t, out snap, out tan, out pm);

          Hit hit = new Hit(rp.Document,
                            HitGeometry.Obj | HitGeometry.Link |
                            HitGeometry.Element |
                            HitGeometry.Element_direction |
                            HitGeometry.Element_valid,
                            SnapType.Vector,
                            snap,
                            ra,
                            rp.Layer,
                            rp.Obj,
                            rp,
                            rIndex,
                            u,
                            Justification.Centre
                            );

          ResetAttribute(what.Obj, "*IOIInsertedIn", hit);
          return;
        }
      }

      // Reached when the target isn't a valid object or has no wall line, so a link left over from
      // a previous wall is dropped.
      AttributeDatum adt = what.Obj.AttributeData["*IOIInsertedIn"];
      if (adt != null)
        adt.Delete();
    }

    public virtual void OnOtherPlaced(Hit where, Hit what)
    {
    }

    public virtual void OnLinkedPlaced(Obj obj, Hit what, Hit where)
    {
    }

    /// <summary>
    /// Leaves mnem as a link datum holding just value: a single entry is overwritten, several are
    /// cleared first, and a datum of another type is deleted and recreated.
    /// </summary>
    private static void ResetAttribute(IAttributed abl, string mnem, Hit value)
    {
      AttributeDatum dat = abl.AttributeData[mnem];

      if (dat != null)
      {
        LinkAttributeDatum link = dat as LinkAttributeDatum;

        if (link == null)
          dat.Delete();
        else
        {
          if (link.Count == 1)
            link[0] = value;
          else
          {
            link.Clear();
            link.Add(value);
          }
          return;
        }
      }
      LinkAttributeDatum.Create(abl, mnem).Add(value);
    }

    #endregion
  }
}
