/*
 * Holds shared tolerances and arc and polyline helpers used by facetting and sweeping. Tangents
 * and interior points come from Arc.Split. FacetLine and FacetPath walk line.Arcs the same way:
 * each arc emits its start, then one entry per parameter from FacetBy.Params, and one entry closes
 * the list. For the same line and FacetBy they therefore give lists of equal length, so profile
 * points can line up with path mitres and scales. A line counts as closed when its first and last
 * points compare equal.
 */
using System;
using System.Collections.Generic;

namespace Dravarel.Adk {
    internal static class SMath {
        /// <summary>
        /// The bulge tolerance reuses the angle tolerance; the squared distance tolerance lets
        /// callers compare squared lengths without a square root.
        /// </summary>
        static public readonly double TOL_Angle = 1e-6;
        static public readonly double TOL_Bulge = TOL_Angle;
        static public readonly double TOL_Distance = 1e-4;
        static public readonly double TOL_DistanceSq = TOL_Distance * TOL_Distance;

        /// <summary>
        /// Clamps x into [lo, hi], testing lo first, so lo wins if the range is inverted.
        /// </summary>
        static public double Bound(double lo, double x, double hi) { return x<lo? lo : hi<x? hi  : x; }
        static public int Bound(     int lo, int x,     int hi) { return x<lo?     lo : hi<x?     hi  : x; }

        /// <summary>
        /// Calculate the mitre vector between two tangents
        /// </summary>
        static public Vector Mitre(Vector u, Vector v) {
            // The sum of two tangents bisects them, e.g. (1,0,0) and (0,1,0) give (0.707,0.707,0);
            // when they nearly cancel, the difference is used instead.
            Vector r = u + v;
            return r.Length < TOL_Angle ? (u - v).Unit : r.Unit;
        }

        static public Point Split(Arc a, double p, out Vector tangent) { double _; Point result; a.Split(p, out _, out result, out tangent, out _); return result;  }

        /// <summary>
        /// Return the chord formed by an arc
        /// </summary>
        static public double Chord(Arc a) { return (a.End - a.Start).Length; }

        /// <summary>
        /// Return the start tangent of an arc
        /// </summary>
        static public Vector StartTangent(Arc a) { double _; Point __; Vector result; a.Split(0,    out _, out __, out result, out _); return result; }

        /// <summary>
        /// Create an orientation object that's appropriate for the start of a path
        /// </summary>
        static public Axes StartAxes(Point p0, Vector up, Vector z) {
            // Each vector is normalized before the finiteness checks, so a zero path tangent, zero
            // up vector or up parallel to the tangent is reported as an error; the axes are (up ×
            // z, up, z).
            z = z.Unit;
            Vector d = up.Unit;
            Vector e = d.Cross(z).Unit;
            if (!z.IsFinite) throw new ArgumentOutOfRangeException("The path has a zero length start segment");
            if (!d.IsFinite) throw new ArgumentOutOfRangeException("The supplied up vector is not valid");
            if (!e.IsFinite) throw new ArgumentOutOfRangeException("The supplied up vector is parallel to the path start tangent");
            return new Axes(p0, 1, e, d, z);
        }

        /// <summary>
        /// Return the end tangent of a curve
        /// </summary>
        static public Vector EndTangent(Arc a) { double _; Point __; Vector result; a.Split(1,    out _, out __, out result, out _); return result; }

        /// <summary>
        /// Calculate the number of extra segments in an arc - works with <see cref="FacetBy.Params">FacetBy.Params(Arc)</see>
        /// </summary>
        static public int ExtraSegs(Arc seg, int nfacet) {
            // The angle is taken as 4·atan(bulge); e.g. a semicircle with bulge 1 gives π, and
            // with nfacet 12 that is 12·π/π = 12, floor((12−1)/2) = 5 extra, so Params gives 6
            // segments.
            if (Math.Abs(seg.Bulge)<=TOL_Bulge || 0>=nfacet) return 0;
            double angle = Math.Atan(seg.Bulge)*4;
            double extraSegs = nfacet * Math.Abs(angle) / Math.PI;
            return (int)Bound(0, Math.Floor((extraSegs -1)/2), nfacet);
        }

        static public void FacetLine(Polyline line, FacetBy facetBy, double tangencyAngleTol, out List<Point> pts, out List<Boolean> smooths, out List<int> tags) {
            if (line.Arcs.Count<1) throw new ArgumentOutOfRangeException("line", line, "Line to be faceted must have 2+ points");
            if (tangencyAngleTol<0) throw new ArgumentOutOfRangeException("tangencyAngleTol", tangencyAngleTol, "Tolerance must be >=0");
            pts = new List<Point>(); smooths = new List<Boolean>(); tags = new List<int>();
            bool closed = line.Points[0]==line.Points[line.Points.Count-1];
            int t = 0; double cos = Math.Cos(tangencyAngleTol);
            // For a closed line the last arc's end tangent is compared with the first start; for
            // an open line the zero vector gives a dot of 0, which counts as smooth only when the
            // tolerance is at least π/2.
            Vector peng = closed? EndTangent(line.Arcs[line.Arcs.Count-1]) : new Vector(0,0,0);
            foreach (Arc curve in line.Arcs) {
                Vector teng = StartTangent(curve);
                bool closedSmooth = peng.Dot(teng) >= cos;
                // A smooth joint keeps the current tag and a sharp one starts a new tag; t!=0
                // makes the first point always start tag 1.
                pts.Add(curve.Start); smooths.Add(closedSmooth); tags.Add(closedSmooth && t!=0? t :++t);
                if (curve.Bulge!=0) {
                    if (facetBy==null) throw new ArgumentNullException("facetBy");
                    foreach (double p in facetBy.Params(curve)) {
                        Vector _; Point tp = Split(curve, p, out _);
                        pts.Add(tp); smooths.Add(true); tags.Add(t);
                    }
                }
                peng = EndTangent(curve);
            }
            // If line is closed, repeat the first point
            if (closed) { pts.Add(pts[0]); smooths.Add(smooths[0]); tags.Add(tags[0]); }
            else {
                // Ensure start and end tangents are non-smooth
                smooths[0] = false;
                // Open lines end with their last point, marked non-smooth and carrying the last
                // tag.
                pts.Add(line.Points[line.Points.Count-1]); smooths.Add(false); tags.Add(t);
            }
        }

        static public void FacetPath(Polyline line, FacetBy facetBy, double s0, double s1, out List<Vector> mitres, out List<double> scales) {
            if (line.Arcs.Count<1) throw new ArgumentOutOfRangeException("line", line, "Line to be faceted must have 2+ points");
            mitres = new List<Vector>(); scales = new List<double>();
            bool closed = line.Points[0]==line.Points[line.Points.Count-1];
            double length = 0; foreach (Arc curve in line.Arcs) length += curve.Length;
            double length0 = 0;
            Vector tanLast = closed? EndTangent(line.Arcs[line.Arcs.Count-1]) : StartTangent(line.Arcs[0]);
            foreach (Arc curve in line.Arcs) {
                Vector tanNext = StartTangent(curve);
                // Scale is interpolated by arc length, e.g. s0=1, s1=2 halfway along gives 1.5;
                // the mitre at each arc start bisects the incoming and outgoing tangents.
                mitres.Add(Mitre(tanNext, tanLast)); scales.Add(s0+(s1-s0)*length0/length);
                double segS = curve.Length;
                if (curve.Bulge!=0) {
                    if (facetBy==null) throw new ArgumentNullException("facetBy");
                    foreach (double p in facetBy.Params(curve)) {
                        // Interior facet points lie on a smooth arc, so their tangent is used
                        // directly as the mitre.
                        Vector tanHere; Split(curve, p, out tanHere);
                        mitres.Add(tanHere); scales.Add(s0+(s1-s0)*(length0+p*segS)/length);
                    }
                }
                tanLast = EndTangent(curve); length0 += segS;
            }
            // A closed path repeats its first mitre so the end section matches the start.
            if (closed) mitres.Add(mitres[0]); else mitres.Add(tanLast);
            scales.Add(s1);
        }
    }
}
