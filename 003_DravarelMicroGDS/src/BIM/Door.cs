/*
 * Rebuilds a door object's geometry on each edit: OnEditImp reads the door definition from the
 * object, stores its axes and base height back, deletes the existing primitives and regenerates
 * lining, threshold, transom, casing, panels and 2D outlines. Geometry is drawn in the door's
 * local frame and mapped into place by one Transformation t built from the door's axes.
 * PanelInfoList computes each panel's footprint, hinge and swing arcs for a given OACode, and both
 * CreatePanels and the plan-line loop consume it. Null material names fall back to "DEFAULT"
 * through safemat.
 */
using System;
using System.Collections.Generic;

using Dravarel.Adk;
using Dravarel.MicroGDS.Ifc;
using System.Linq;

namespace Dravarel.MicroGDS.BIM
{
    public class Door : WallOpening
    {
        /// <summary>
        /// Selects which opening angle PanelInfoList uses: Elev forces 0 (closed), Pers uses
        /// OpenAnglePersp, Plan uses OpenAngle.
        /// </summary>
        private enum OACode { Plan, Pers, Elev }
        /// <summary>
        /// Per-panel results in local coordinates; Swing and Swing2 stay null when the panel is
        /// drawn at angle 0, and Swing2 is also null unless the panel is double-acting.
        /// </summary>
        private struct PanelInfo
        {
            public Polyline Panel;
            public Point Hinge;
            public Polyline Swing;
            public Polyline Swing2;
            public string Material;

            public PanelInfo(string m)
            {
                Panel = null;
                Hinge = new Point();
                Swing = null;
                Swing2 = null;
                Material = safemat(m);
            }
        }

        /// <summary>
        /// Only null is replaced; an empty name passes through unchanged.
        /// </summary>
        private static string safemat(string m) => m == null ? "DEFAULT" : m;

        protected override void OnEditImp(PlainObj obj)
        {
            var door = new Dravarel.MicroGDS.Ifc.Door(obj);
            obj.Axes = door.Axes;
            AttVal.Length("IfcOpening#MGDSBaseHeight", door.MGDSBaseHeight).StoreTo(obj);

            // Deleting first makes each edit a full regeneration; without it repeated edits would
            // stack duplicate geometry.
            foreach (Primitive p in obj.GetPrimitives<Primitive>())
                p.Delete();

            // Every local polyline and solid below is multiplied by t before it is created.
            var t = new Transformation(door.Axes, new Axes());

            var threshold = this.Threshold(door, t);
            // Subtracting the threshold keeps the lining and threshold clumps from sharing volume
            // at the foot of the jambs, where both start at y=0.
            var lining = this.Lining(door, t).Subtract(threshold);
            Utils.CreateClump(obj, null, lining, safemat(door.DoorLining.LiningMaterial), "DEFAULT", Utils.Reps("DEP"));
            Utils.CreateClump(obj, null, threshold, safemat(door.DoorLining.ThresholdMaterial), "DEFAULT", Utils.Reps("DEP"));
            Utils.CreateClump(obj, null, this.Transom(door, t), safemat(door.DoorLining.TransomMaterial), "DEFAULT", Utils.Reps("DEP"));
            Utils.CreateClumps(obj, null, this.Casing(door, t), safemat(door.DoorLining.CasingMaterial), "DEFAULT", Utils.Reps("DEP"));

            // Panels are built once per OACode, each under its own reps string, because the
            // opening angle differs per code.
            CreatePanels(obj, t, door, OACode.Elev, "E");
            CreatePanels(obj, t, door, OACode.Plan, "D");
            CreatePanels(obj, t, door, OACode.Pers, "P");
            createCuttersAndMasks(obj, door);
            create2DLining(obj, door, t);
            foreach (PanelInfo pi2 in this.PanelInfoList(door, OACode.Plan))
            {
                Utils.CreateLine(obj, pi2.Panel * t, "DEFAULT", Utils.Reps("G"));
                if (pi2.Swing != null) Utils.CreateLine(obj, pi2.Swing * t, "DEFAULT", Utils.Reps("DG"));
                if (pi2.Swing2 != null) Utils.CreateLine(obj, pi2.Swing2 * t, "DOTTED", Utils.Reps("DG"));
            }
        }

        /// <summary>
        /// Draws the two jamb sections: x from 0 to thickness and from width-thickness to width,
        /// over the lining depth; e.g. width 900, thickness 30, offset 0, depth 100 gives
        /// (0,0)-(30,100) and (870,0)-(900,100).
        /// </summary>
        private void create2DLining(PlainObj obj, Dravarel.MicroGDS.Ifc.Door d, Transformation t)
        {
            var xMin = 0d;
            var thickness = (double)(d.DoorLining.LiningThickness ?? 0f);
            var xMax = d.OverallWidth;
            var xBInner = xMax - thickness;
            var yMin = d.DoorLining.LiningOffset;
            var yMax = yMin + d.DoorLining.LiningDepth;
            Utils.CreateLine(obj, Utils.Rectangle(xMin, yMin, thickness, yMax) * t, "SOLID", Utils.Reps("G"));
            Utils.CreateLine(obj, Utils.Rectangle(xBInner, yMin, xMax, yMax) * t, "SOLID", Utils.Reps("G"));

        }

        /// <summary>
        /// Closed nine-point U-shaped frame profile with no bottom rail: inner edge inset by t on
        /// the sides and top, outer edge grown by s; e.g. w=900, h=2100, s=0, t=30 gives outer
        /// 0..900 x 0..2100 and inner 30..870 x 0..2070.
        /// </summary>
        private Polyline Outline(double w, double h, double s, double t)
        {
            var IOxMin = -s;
            var IxMin = t;
            var IxMax = w - t;
            var IOxMax = w + s;
            var IyMin = 0.0;
            var IyMax = h - t;
            var IOyMax = h + s;
            return new Polyline(new Point(IOxMin, IyMin, 0.0), new Point(IxMin, IyMin, 0.0), new Point(IxMin, IyMax, 0.0), new Point(IxMax, IyMax, 0.0), new Point(IxMax, IyMin, 0.0), new Point(IOxMax, IyMin, 0.0), new Point(IOxMax, IOyMax, 0.0), new Point(IOxMin, IOyMax, 0.0), new Point(IOxMin, IyMin, 0.0));
        }

        /// <summary>
        /// A null or zero thickness, or zero depth, yields an empty Polyface so no lining solid is
        /// made.
        /// </summary>
        private Polyface Lining(Dravarel.MicroGDS.Ifc.Door d, Transformation t)
        {
            var thickness = (float)(d.DoorLining.LiningThickness ?? 0f);
            return (thickness == 0 || d.DoorLining.LiningDepth == 0)
                ? new Polyface()
                : Utils.ExtrudeY(d.DoorLining.LiningOffset, d.DoorLining.LiningOffset + d.DoorLining.LiningDepth, t, Outline(d.OverallWidth, d.OverallHeight, 0.0, (double)thickness));
        }

        /// <summary>
        /// Full-width rectangle from 0 up to the threshold thickness, extruded from ThresholdOffset
        /// through ThresholdDepth.
        /// </summary>
        private Polyface Threshold(Dravarel.MicroGDS.Ifc.Door d, Transformation t)
        {
            var thickness = (float)(d.DoorLining.ThresholdThickness ?? 0f);
            return (thickness == 0 || d.DoorLining.ThresholdDepth == 0)
                ? new Polyface()
                : Utils.ExtrudeY(d.DoorLining.ThresholdOffset, d.DoorLining.ThresholdOffset + d.DoorLining.ThresholdDepth, t, Utils.Rectangle(0, 0, d.OverallWidth, thickness));
        }

        /// <summary>
        /// Bar between the jambs from TransomOffset up by TransomThickness; e.g. width 900, lining
        /// 30, offset 2000, thickness 50 gives x 30..870, y 2000..2050.
        /// </summary>
        private Polyface Transom(Dravarel.MicroGDS.Ifc.Door d, Transformation t)
        {
            var side = (double)(d.DoorLining.LiningThickness ?? 0f);
            var mid = (double)(d.DoorLining.TransomThickness ?? 0f);
            return (mid == 0 || d.DoorLining.LiningDepth == 0 || d.DoorLining.TransomOffset == null)
                ? new Polyface()
                : Utils.ExtrudeY(d.DoorLining.LiningOffset, d.DoorLining.LiningOffset + d.DoorLining.LiningDepth, t,
                    Utils.Rectangle(side, (double)d.DoorLining.TransomOffset, d.OverallWidth - side, mid + (double)d.DoorLining.TransomOffset));
        }

        /// <summary>
        /// Passing s = CasingThickness - LiningThickness makes each frame band exactly
        /// CasingThickness wide: with 70 and 30, x runs from -40 to 30. Two frames are yielded, one
        /// extruded from -depth to 0 and one from LiningDepth onward; nothing is yielded if either
        /// size is zero.
        /// </summary>
        private IEnumerable<Polyface> Casing(Dravarel.MicroGDS.Ifc.Door d, Transformation t)
        {
            var thickness = (float)(d.DoorLining.LiningThickness ?? 0f);
            var depth = (float)(d.DoorLining.CasingDepth ?? 0f);
            var width = (float)(d.DoorLining.CasingThickness ?? 0f);

            if (width != 0 && depth != 0)
            {
                Polyline outline = Outline(d.OverallWidth, d.OverallHeight, width - thickness, thickness);
                yield return Utils.ExtrudeY(-depth, 0, t, outline);
                yield return Utils.ExtrudeY(d.DoorLining.LiningDepth, d.DoorLining.LiningDepth + depth, t, outline);
            }
        }

        /// <summary>
        /// Each panel takes PanelWidth as a fraction of the clear width between jambs, left to
        /// right: width 900, lining 30, two panels at 0.5 give 30..450 and 450..870.
        /// </summary>
        private IEnumerable<PanelInfo> PanelInfoList(Dravarel.MicroGDS.Ifc.Door d, OACode oaCode)
        {
            var thickness = (double)(d.DoorLining.LiningThickness ?? 0f);
            var xLeft = thickness;

            foreach (var p in d.DoorPanels)
            {
                var xRight = xLeft + (d.OverallWidth - 2 * thickness) * p.PanelWidth;
                if (p.PanelDepth != 0 && p.PanelWidth != 0)
                {
                    // LEFT and BACK_LEFT hinge on the left; LEFT and BACK_RIGHT count as inward,
                    // and any other value negates the angle.
                    var swingLeft = p.PanelSwing == PanelSwing.LEFT || p.PanelSwing == PanelSwing.BACK_LEFT;
                    var inward = p.PanelSwing == PanelSwing.LEFT || p.PanelSwing == PanelSwing.BACK_RIGHT;
                    var angle = 0.0;
                    switch (oaCode)
                    {
                        case OACode.Elev: angle = 0.0; break;
                        case OACode.Pers: angle = (double)p.OpenAnglePersp; break;
                        case OACode.Plan: angle = (double)p.OpenAngle; break;
                    }
                    angle *= Math.PI / 180.0;
                    if (!inward) angle = -angle;
                    var info = new PanelInfo(p.Material);
                    var xLeftClosed = xLeft;
                    var xRightClosed = xRight;
                    // When open, the closed footprint narrows to dx so its diagonal equals the
                    // slot width and the rotated panel still fits: slot 840, depth 40 gives dx ≈
                    // 839.05.
                    if (angle != 0)
                    {
                        // opening panel
                        double dx = Math.Sqrt((xRight - xLeft) * (xRight - xLeft) - p.PanelDepth * p.PanelDepth);

                        if (swingLeft) { xRightClosed = xLeftClosed + dx; }
                        else { xLeftClosed = xRightClosed - dx; }
                    }

                    // The panel sits flush with the back face of the lining and extends PanelDepth
                    // toward the front.
                    var yBack = d.DoorLining.LiningOffset + d.DoorLining.LiningDepth;
                    var yFront = yBack - p.PanelDepth;
                    var panelRect = Utils.Rectangle(xLeftClosed, yFront, xRightClosed, yBack);
                    var swingRect = Utils.Rectangle(xLeft, yFront, xRight, yBack);

                    // Corner choice relies on PanelSwing's integer values matching the corner
                    // order of the rectangle; the XORs with 1, 2 and 3 pick the swing start, the
                    // panel's far edge and the opposite hinge.
                    info.Hinge = panelRect.Points[(int)p.PanelSwing];
                    var toHinge = new Transformation(new Axes(info.Hinge, 1, new Vector(Math.Cos(angle), Math.Sin(angle), 0)), new Axes(info.Hinge));
                    var swingStart = swingRect.Points[1 ^ (int)p.PanelSwing];

                    info.Panel = panelRect * toHinge;
                    var swingEnd = info.Panel.Points[2 ^ (int)p.PanelSwing];
                    // The arc runs from the slot corner of the closed position to the rotated
                    // panel corner.
                    info.Swing = (angle == 0.0) ? null : new Polyline(Utils.Arc2D(info.Hinge, swingStart, swingEnd, inward));
                    // Double-acting panels get a second arc about the opposite corner with the
                    // negated angle, ending back at that corner via the appended point.
                    if (p.PanelOperation == DoorPanelOperation.DOUBLE_ACTING && angle != 0.0)
                    {
                        var otherHinge = panelRect.Points[3 ^ (int)p.PanelSwing];
                        var otherToHinge = new Transformation(new Axes(otherHinge, 1, new Vector(Math.Cos(-angle), Math.Sin(-angle), 0)), new Axes(otherHinge));
                        swingStart = swingRect.Points[2 ^ (int)p.PanelSwing];
                        swingEnd = swingStart * otherToHinge;
                        info.Swing2 = new Polyline(Utils.Arc2D(otherHinge, swingStart, swingEnd, !inward));
                        info.Swing2 = info.Swing2.Append(otherHinge);
                    }
                    else
                        info.Swing2 = null;
                    yield return info;
                }
                // Advancing outside the if keeps later panels positioned after a skipped one.
                xLeft = xRight;
            }
        }

        private void CreatePanels(PlainObj obj, Transformation t, Dravarel.MicroGDS.Ifc.Door d, OACode oaCode, string reps)
        {
            var thickness = (float)(d.DoorLining.LiningThickness ?? 0f);
            // Panels stop under the transom when offset and thickness are both set, otherwise at
            // the lining head.
            var height = (d.DoorLining.TransomOffset == null || d.DoorLining.TransomThickness == null) ? d.OverallHeight - thickness : (double)d.DoorLining.TransomOffset;
            var base1 = (double)(d.DoorLining.ThresholdThickness ?? 0f);

            foreach (var pi in this.PanelInfoList(d, oaCode))
            {
                // Extrusion keeps fixed gaps of 9 above the threshold and 2 below the top.
                var panel = Utils.ExtrudeZ(base1 + 9, height - 2, t, pi.Panel);
                Utils.CreateClump(obj, null, panel, pi.Material, "DEFAULT", Utils.Reps(reps));
            }
        }
    }
}
