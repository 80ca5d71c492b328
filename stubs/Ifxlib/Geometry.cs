// Stand-in for the maker's geometry library Ifxlib.Geometry: 2D points, closed paths, blocks
// (sets of closed paths) and clipping of blocks to a polygon, with only the members Tile calls.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Ifxlib.Geometry
{
    public struct Vector2D
    {
        public double X, Y;
        public Vector2D(double x, double y) { X = x; Y = y; }
    }

    /// <summary>A closed path; the closing point is not repeated.</summary>
    public class Path2D
    {
        internal const double Eps = 1e-9;
        public List<Vector2D> Points = new List<Vector2D>();

        public Path2D() { }
        public Path2D(IEnumerable<Vector2D> points) { Points.AddRange(points); }

        /// <summary>Signed area: positive when the path runs counter-clockwise.</summary>
        public double Area
        {
            get
            {
                double a = 0;
                for (int i = 0, n = Points.Count; i < n; i++)
                {
                    Vector2D p = Points[i], q = Points[(i + 1) % n];
                    a += p.X * q.Y - q.X * p.Y;
                }
                return a / 2;
            }
        }

        public void Reverse() { Points.Reverse(); }

        /// <summary>Drops repeated points (the closing one too) and points on a straight run.</summary>
        public void Normalize()
        {
            var pts = new List<Vector2D>();
            foreach (var p in Points)
                if (pts.Count == 0 || !Same(pts[pts.Count - 1], p)) pts.Add(p);
            while (pts.Count > 1 && Same(pts[0], pts[pts.Count - 1])) pts.RemoveAt(pts.Count - 1);
            for (int i = 0; pts.Count > 2 && i < pts.Count;)
            {
                Vector2D a = pts[(i + pts.Count - 1) % pts.Count], b = pts[i], c = pts[(i + 1) % pts.Count];
                if (Math.Abs(Cross(a, b, c)) <= Eps * Math.Max(1, Dist(a, c) * Dist(a, c))) pts.RemoveAt(i); else i++;
            }
            Points = pts;
        }

        internal static double Cross(Vector2D a, Vector2D b, Vector2D c) => (b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X);
        static double Dist(Vector2D a, Vector2D b) => Math.Sqrt((a.X - b.X) * (a.X - b.X) + (a.Y - b.Y) * (a.Y - b.Y));
        static bool Same(Vector2D a, Vector2D b) => Math.Abs(a.X - b.X) <= Eps && Math.Abs(a.Y - b.Y) <= Eps;
    }

    /// <summary>A region made of closed paths.</summary>
    public class Block2D
    {
        public List<Path2D> Paths = new List<Path2D>();

        public Block2D() { }
        public Block2D(Path2D path) { Paths.Add(new Path2D(path.Points)); }
        /// <summary>One closed path through the points (a repeated first point is allowed).</summary>
        public Block2D(Vector2D[] points) { Paths.Add(new Path2D(points)); }
        public Block2D(Block2D block) { Paths.AddRange(block.Paths.Select(p => new Path2D(p.Points))); }

        /// <summary>Normalizes each path, drops those without area, turns the rest counter-clockwise.</summary>
        public void Normalize()
        {
            foreach (var p in Paths) { p.Normalize(); if (p.Area < 0) p.Reverse(); }
            Paths.RemoveAll(p => p.Points.Count < 3 || Math.Abs(p.Area) <= Path2D.Eps);
        }
    }

    /// <summary>A polygon outline that blocks are clipped to.</summary>
    public class Polygon2D
    {
        private readonly Block2D outline;

        public Polygon2D(Block2D block) { outline = new Block2D(block); outline.Normalize(); }

        /// <summary>
        /// Cuts away the parts of each (convex) path of the block that lie outside the polygon:
        /// each path is replaced by its intersection with the polygon's outline. Where the outline
        /// cuts one path into separate pieces, they stay one path joined along the path's edge.
        /// </summary>
        public void SnipDeleteOutside(Block2D block)
        {
            var result = new List<Path2D>();
            foreach (var path in block.Paths)
            {
                var clip = new Path2D(path.Points);
                clip.Normalize();
                if (clip.Area < 0) clip.Reverse();
                if (clip.Points.Count < 3) continue;
                foreach (var ring in outline.Paths)
                {
                    var cut = ClipByConvex(ring.Points, clip.Points);
                    if (cut.Points.Count >= 3 && Math.Abs(cut.Area) > Path2D.Eps) result.Add(cut);
                }
            }
            block.Paths = result;
        }

        // Sutherland-Hodgman: the subject polygon cut by each edge of the convex counter-clockwise clip.
        private static Path2D ClipByConvex(List<Vector2D> subject, List<Vector2D> clip)
        {
            var output = new List<Vector2D>(subject);
            for (int i = 0; i < clip.Count && output.Count > 0; i++)
            {
                Vector2D a = clip[i], b = clip[(i + 1) % clip.Count];
                var input = output;
                output = new List<Vector2D>();
                for (int j = 0; j < input.Count; j++)
                {
                    Vector2D p = input[j], q = input[(j + 1) % input.Count];
                    double sp = Path2D.Cross(a, b, p), sq = Path2D.Cross(a, b, q);
                    bool pin = sp >= -Path2D.Eps, qin = sq >= -Path2D.Eps;
                    if (pin) output.Add(p);
                    if (pin != qin)
                    {
                        double t = sp / (sp - sq);
                        output.Add(new Vector2D(p.X + t * (q.X - p.X), p.Y + t * (q.Y - p.Y)));
                    }
                }
            }
            var path = new Path2D(output);
            path.Normalize();
            return path;
        }
    }
}
