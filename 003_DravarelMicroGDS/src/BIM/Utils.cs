/*
 * Holds static geometry and primitive helpers that Window imports directly: closed rectangles, 2D
 * arcs, extrusions along local Y or Z, and creation of line and clump primitives with attribute
 * values stored on them. Extrusions are transformed first and flipped if their volume is negative.
 * Reps builds the *IOIRepresentations tag that the views filter and highlight on.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Dravarel.Adk;
using System.Runtime.CompilerServices;

namespace Dravarel.MicroGDS.BIM
{
    class Utils
    {
        /// <summary>
        /// Returns a closed five-point polyline at Z=0 that repeats the first corner. For example,
        /// (0,0,2,1) gives (0,0),(2,0),(2,1),(0,1),(0,0).
        /// </summary>
        public static Polyline Rectangle(double x0, double y0, double x1, double y1)
        {
            return new Polyline(new Point(x0, y0, 0), new Point(x1, y0, 0), new Point(x1, y1, 0),
                new Point(x0, y1, 0), new Point(x0, y0, 0));
        }

        public static Arc Arc2D(Point centre, Point begin, Point end, bool anticlockwise)
        {
            #region Calculate Bulge
            // Invalid for non-2D arcs
            centre.Z = begin.Z = end.Z = 0;

            Vector beginVec = begin - centre, endVec = end - centre;
            // The bulge is tan(θ/4), where θ is the signed angle from begin to end given by Atan2
            // of cross and dot. For begin (1,0), end (0,1) and centre at the origin, θ=π/2 and
            // bulge≈0.414. If that sign disagrees with the requested direction, -1/bulge gives the
            // complementary arc: clockwise here gives ≈-2.414, the 270° arc.
            double bulge = Math.Tan(Math.Atan2(beginVec.Cross(endVec).Z, beginVec.Dot(endVec)) / 4);
            if ((bulge >= 0) != anticlockwise)
                bulge = -1 / bulge;
            #endregion

            // The closing point is the end direction scaled to the begin radius, so an end point
            // at a different radius is pulled onto the begin circle.
            return new Arc(begin /* start point */, bulge, new Vector(0, 0, 1) /* vertical up axis */,
                centre + endVec.Unit * beginVec.Length /* point on the circle in the direction of the end point */);
        }
        #region Basic Geometry Manipultion
        public static Polyface ExtrudeY(double z0, double z1, Transformation t, IEnumerable<Polyline> l)
        {
            // Sweeps the profiles along local Y between z1 and z0, with Z as the up vector, then
            // applies t. Because the sweep direction and profile winding set the sign of the
            // volume, a negative-volume result is reversed.
            Polyface pf = Polyface.Extrude(new Point(0, z1, 0), new Point(0, z0, 0), new Vector(0, 0, 1), null, l) * t;
            if (pf.Volume() < 0)
                pf.Reverse();
            return pf;
        }

        public static Polyface ExtrudeY(double z0, double z1, Transformation t, params Polyline[] l)
        {
            // The cast is needed. Without it, a Polyline[] would bind back to this params overload
            // and recurse forever.
            return ExtrudeY(z0, z1, t, (IEnumerable<Polyline>)l);
        }

        public static Polyface ExtrudeZ(double z0, double z1, Transformation t, IEnumerable<Polyline> l)
        {
            Polyface pf = Polyface.Extrude(new Point(0, 0, z0), new Point(0, 0, z1), new Vector(0, 1, 0), null, l) * t;
            if (pf.Volume() < 0)
                pf.Reverse();
            return pf;
        }

        public static Polyface ExtrudeZ(double z0, double z1, Transformation t, params Polyline[] l)
        {
            return ExtrudeZ(z0, z1, t, (IEnumerable<Polyline>)l);
        }
        #endregion
        #region Added Primitives
        /// <summary>
        /// Creates a line primitive with linestyle ls and stores every supplied attribute value on
        /// it.
        /// </summary>
        public static void CreateLine(PlainObj obj, Polyline l, String ls, params AttVal[] attVals)
        {
            #region myRegion
            LinePrimitive lp = LinePrimitive.Create(obj, null, l, ls);
            foreach (AttVal av in attVals)
                av.StoreTo(lp);
            #endregion
        }

        public static void CreateClumps(PlainObj parent, Primitive placeBefore, IEnumerable<Polyface> pfs,
            string material, string linestyle, params AttVal[] attVals)
        {
            foreach (Polyface pf in pfs)
                CreateClump(parent, placeBefore, pf, material, linestyle, attVals);
        }

        public static void CreateClump(PlainObj parent, Primitive placeBefore, Polyface pf,
            string material, string linestyle, params AttVal[] attVals)
        {
            // Nothing is stored when creation returns null.
            ClumpPrimitive cp = ClumpPrimitive.Create(parent, placeBefore, pf, material, linestyle, true);
            if (cp == null)
                return;
            // Attributes go on each primitive from the new clump up to, but not including,
            // placeBefore. When placeBefore is null they go on to the end of the list. If
            // placeBefore is met before the clump, the loop stops and nothing is stored.
            bool pastClump = false;
            foreach (Primitive p in parent.Primitives)
            {
                if (p == cp)
                    pastClump = true;
                if (p == placeBefore)
                    break;
                if (pastClump)
                    foreach (AttVal av in attVals)
                        av.StoreTo(p);
            }
        }
        #endregion

        public static AttVal Reps(string r)
        {
            return AttVal.Text("*IOIRepresentations", r);
        }
    }
}
