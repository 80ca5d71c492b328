// Stand-in for the CAD kernel's solid modeller: the booleans of polyhedral solids that 008's
// AdkGlobals hands over (add, subtract, intersect, and a slice by a plane's half-space). A plain
// BSP-tree boolean written here from the well-known method: each solid's convex polygons build a
// tree of splitting planes, each solid's polygons are clipped by the other's tree, and a solid is
// turned inside out to take its complement. Faces with holes, or not convex, are first cut into
// convex strips; corners of the result that coincide are merged into one, and each face's edges are
// split at the corners lying on them.
using System;
using System.Collections.Generic;

namespace AdkKernel
{
    /// <summary>A face of a solid: its loops (the outer one anticlockwise seen from outside, then
    /// its holes), each a list of x, y, z; and its material.</summary>
    public sealed class SolidFace
    {
        public List<List<double[]>> Loops = new List<List<double[]>>();
        public string Material;
    }

    public static class Solids
    {
        const double Eps = 1e-5;

        struct V
        {
            public double X, Y, Z;
            public V(double x, double y, double z) { X = x; Y = y; Z = z; }
            public static V operator +(V a, V b) => new V(a.X + b.X, a.Y + b.Y, a.Z + b.Z);
            public static V operator -(V a, V b) => new V(a.X - b.X, a.Y - b.Y, a.Z - b.Z);
            public static V operator *(V a, double s) => new V(a.X * s, a.Y * s, a.Z * s);
            public double Dot(V b) => X * b.X + Y * b.Y + Z * b.Z;
            public V Cross(V b) => new V(Y * b.Z - Z * b.Y, Z * b.X - X * b.Z, X * b.Y - Y * b.X);
            public V Unit => this * (1 / Math.Sqrt(Dot(this)));
        }

        /// <summary>A convex polygon on the plane n.x = w, anticlockwise about n.</summary>
        sealed class Poly
        {
            public List<V> Ps; public V N; public double W; public string Mat;
            public Poly(List<V> ps, V n, string mat) { Ps = ps; N = n; W = n.Dot(ps[0]); Mat = mat; }
            public void Flip() { Ps.Reverse(); N = N * -1; W = -W; }
        }

        /// <summary>Puts p, or its pieces, in the list for the side of plane (n, w) it lies on.</summary>
        static void split(V n, double w, Poly p, List<Poly> coFront, List<Poly> coBack, List<Poly> front, List<Poly> back)
        {
            int all = 0, count = p.Ps.Count;
            var sides = new int[count];
            for (int i = 0; i < count; i++)
            {
                double t = n.Dot(p.Ps[i]) - w;
                all |= sides[i] = t > Eps ? 1 : t < -Eps ? 2 : 0;
            }
            if (all == 0) (n.Dot(p.N) > 0 ? coFront : coBack).Add(p);
            else if (all == 1) front.Add(p);
            else if (all == 2) back.Add(p);
            else
            {
                var f = new List<V>();
                var b = new List<V>();
                for (int i = 0; i < count; i++)
                {
                    V a = p.Ps[i], c = p.Ps[(i + 1) % count];
                    if (sides[i] != 2) f.Add(a);
                    if (sides[i] != 1) b.Add(a);
                    if ((sides[i] | sides[(i + 1) % count]) == 3)
                    {
                        V x = a + (c - a) * ((w - n.Dot(a)) / n.Dot(c - a));
                        f.Add(x);
                        b.Add(x);
                    }
                }
                if (f.Count >= 3) front.Add(new Poly(f, p.N, p.Mat));
                if (b.Count >= 3) back.Add(new Poly(b, p.N, p.Mat));
            }
        }

        /// <summary>A BSP tree: behind its planes is inside the solid.</summary>
        sealed class Node
        {
            V n; double w; bool planed;
            Node front, back;
            List<Poly> polys = new List<Poly>();

            public Node(List<Poly> ps) { Build(ps); }

            public void Invert()
            {
                foreach (Poly p in polys) p.Flip();
                n = n * -1; w = -w;
                front?.Invert(); back?.Invert();
                Node t = front; front = back; back = t;
            }

            /// <summary>The parts of ps outside this tree's solid.</summary>
            public List<Poly> Clip(List<Poly> ps)
            {
                if (!planed) return new List<Poly>(ps);
                var f = new List<Poly>();
                var b = new List<Poly>();
                foreach (Poly p in ps) split(n, w, p, f, b, f, b);
                f = front != null ? front.Clip(f) : f;
                if (back != null) f.AddRange(back.Clip(b));
                return f;
            }

            public void ClipTo(Node other)
            {
                polys = other.Clip(polys);
                front?.ClipTo(other);
                back?.ClipTo(other);
            }

            public List<Poly> All()
            {
                var r = new List<Poly>(polys);
                if (front != null) r.AddRange(front.All());
                if (back != null) r.AddRange(back.All());
                return r;
            }

            public void Build(List<Poly> ps)
            {
                if (ps.Count == 0) return;
                if (!planed) { n = ps[0].N; w = ps[0].W; planed = true; }
                var f = new List<Poly>();
                var b = new List<Poly>();
                foreach (Poly p in ps) split(n, w, p, polys, polys, f, b);
                if (f.Count > 0) { if (front == null) front = new Node(f); else front.Build(f); }
                if (b.Count > 0) { if (back == null) back = new Node(b); else back.Build(b); }
            }
        }

        static V normal(List<V> ps)
        {
            var n = new V(0, 0, 0);
            for (int i = 1; i + 1 < ps.Count; i++) n = n + (ps[i] - ps[0]).Cross(ps[i + 1] - ps[0]);
            return n;
        }

        /// <summary>Cuts a face (its loops: outer, then holes) into convex pieces: strips between the
        /// corners' positions along one direction of its plane, each cut between pairs of the edges
        /// crossing it (inside lies between the first and second, the third and fourth, ...).</summary>
        static IEnumerable<List<V>> strips(List<List<V>> loops, V n)
        {
            V u = (Math.Abs(n.X) < 0.9 ? new V(1, 0, 0) : new V(0, 1, 0)).Cross(n).Unit, v = n.Cross(u);
            var xs = new List<double>();
            foreach (List<V> l in loops) foreach (V p in l) xs.Add(p.Dot(u));
            xs.Sort();
            for (int k = 0; k + 1 < xs.Count; k++)
            {
                double x0 = xs[k], x1 = xs[k + 1], xm = (x0 + x1) / 2;
                if (x1 - x0 < Eps) continue;
                var crossing = new List<V[]>();
                foreach (List<V> l in loops)
                    for (int i = 0; i < l.Count; i++)
                    {
                        V a = l[i], b = l[(i + 1) % l.Count];
                        double xa = a.Dot(u), xb = b.Dot(u);
                        if ((xa - xm) * (xb - xm) < 0)
                            crossing.Add(new[] { a + (b - a) * ((x0 - xa) / (xb - xa)), a + (b - a) * ((x1 - xa) / (xb - xa)), a + (b - a) * ((xm - xa) / (xb - xa)) });
                    }
                crossing.Sort((p, q) => p[2].Dot(v).CompareTo(q[2].Dot(v)));
                for (int i = 0; i + 1 < crossing.Count; i += 2)
                {
                    var piece = new List<V> { crossing[i][0], crossing[i][1], crossing[i + 1][1], crossing[i + 1][0] };
                    V d0 = piece[3] - piece[0], d1 = piece[2] - piece[1];
                    if (d0.Dot(d0) < Eps * Eps) piece.RemoveAt(3);
                    if (d1.Dot(d1) < Eps * Eps) piece.RemoveAt(2);
                    if (piece.Count >= 3) yield return piece;
                }
            }
        }

        static List<Poly> polys(List<SolidFace> faces)
        {
            var r = new List<Poly>();
            foreach (SolidFace f in faces)
            {
                var loops = f.Loops.ConvertAll(l => l.ConvertAll(p => new V(p[0], p[1], p[2])));
                V n = normal(loops[0]);
                if (n.Dot(n) < Eps * Eps) continue;
                n = n.Unit;
                bool convex = loops.Count == 1;
                for (int i = 0, c = loops[0].Count; convex && i < c; i++)
                    convex = (loops[0][i] - loops[0][(i + c - 1) % c]).Cross(loops[0][(i + 1) % c] - loops[0][i]).Dot(n) > -Eps;
                if (convex) r.Add(new Poly(loops[0], n, f.Material));
                else foreach (List<V> piece in strips(loops, n)) r.Add(new Poly(piece, n, f.Material));
            }
            return r;
        }

        /// <summary>The tree's polygons as faces, corners that coincide made one (the same array), each
        /// edge split at the corners on it.</summary>
        static List<SolidFace> faces(Node a)
        {
            var points = new Dictionary<Tuple<double, double, double>, double[]>();
            var faces = new List<SolidFace>();
            foreach (Poly p in a.All())
            {
                var loop = new List<double[]>();
                foreach (V v in p.Ps)
                {
                    var key = Tuple.Create(Math.Round(v.X * 1e4), Math.Round(v.Y * 1e4), Math.Round(v.Z * 1e4));
                    double[] at;
                    if (!points.TryGetValue(key, out at)) points[key] = at = new[] { v.X, v.Y, v.Z };
                    if (loop.Count == 0 || loop[loop.Count - 1] != at) loop.Add(at);
                }
                while (loop.Count > 1 && loop[0] == loop[loop.Count - 1]) loop.RemoveAt(loop.Count - 1);
                if (loop.Count >= 3) faces.Add(new SolidFace { Loops = { loop }, Material = p.Mat });
            }
            // Each edge is split at the corners lying on it, so that it meets its neighbours' edges end to end.
            V of(double[] q) => new V(q[0], q[1], q[2]);
            foreach (SolidFace f in faces)
            {
                List<double[]> ps = f.Loops[0], loop = f.Loops[0] = new List<double[]>();
                for (int i = 0; i < ps.Count; i++)
                {
                    V o = of(ps[i]), d = of(ps[(i + 1) % ps.Count]) - o;
                    var on = new SortedList<double, double[]>();
                    foreach (double[] q in points.Values)
                    {
                        V e = of(q) - o;
                        double t = e.Dot(d) / d.Dot(d);
                        if (t > 0 && t < 1 && q != ps[i] && q != ps[(i + 1) % ps.Count] && (e - d * t).Dot(e - d * t) < Eps * Eps) on[t] = q;
                    }
                    loop.Add(ps[i]);
                    loop.AddRange(on.Values);
                }
            }
            return faces;
        }

        static Node union(Node a, Node b)
        {
            a.ClipTo(b);
            b.ClipTo(a);
            b.Invert();
            b.ClipTo(a);
            b.Invert();
            a.Build(b.All());
            return a;
        }

        static Node intersect(Node a, Node b)
        {
            a.Invert();
            b.Invert();
            union(a, b).Invert();
            return a;
        }

        public static List<SolidFace> Add(List<SolidFace> a, List<SolidFace> b) { return faces(union(new Node(polys(a)), new Node(polys(b)))); }

        public static List<SolidFace> Subtract(List<SolidFace> a, List<SolidFace> b)
        {
            var na = new Node(polys(a));
            na.Invert();
            union(na, new Node(polys(b))).Invert();
            return faces(na);
        }

        public static List<SolidFace> Intersect(List<SolidFace> a, List<SolidFace> b) { return faces(intersect(new Node(polys(a)), new Node(polys(b)))); }

        /// <summary>The parts of a solid above and below the plane through p with normal n (above
        /// first); the faces the plane cuts are given material mat.</summary>
        public static List<SolidFace>[] Slice(List<SolidFace> a, double[] n, double[] p, string mat)
        {
            // The half-space is one tree node whose polygon is a square on the plane wider than the solid.
            V nn = new V(n[0], n[1], n[2]).Unit, lo = new V(double.MaxValue, double.MaxValue, double.MaxValue), hi = lo * -1;
            foreach (SolidFace f in a)
                foreach (List<double[]> l in f.Loops)
                    foreach (double[] q in l)
                    {
                        lo = new V(Math.Min(lo.X, q[0]), Math.Min(lo.Y, q[1]), Math.Min(lo.Z, q[2]));
                        hi = new V(Math.Max(hi.X, q[0]), Math.Max(hi.Y, q[1]), Math.Max(hi.Z, q[2]));
                    }
            V c = (lo + hi) * 0.5, o = new V(p[0], p[1], p[2]);
            double r = Math.Sqrt((hi - lo).Dot(hi - lo)) + Math.Abs(nn.Dot(c - o)) + 1;
            c = c - nn * nn.Dot(c - o);
            V u = (Math.Abs(nn.X) < 0.9 ? new V(1, 0, 0) : new V(0, 1, 0)).Cross(nn).Unit * r, v = nn.Cross(u);
            var halves = new List<SolidFace>[2];
            for (int s = 0; s < 2; s++)
            {
                var square = new Poly(new List<V> { c + u + v, c - u + v, c - u - v, c + u - v }, nn, mat);
                if (s == 0) square.Flip();
                halves[s] = faces(intersect(new Node(polys(a)), new Node(new List<Poly> { square })));
            }
            return halves;
        }
    }
}
