// Stand-in for the CAD program's kernel under 008 Dravarel.AdkImp: snapping, plainly. It finds the
// vertices and edges of a window's primitives nearest to a point, and the points of given guides,
// measured in the model's x-y plane (the kernel's view-dependent and solid snaps are not rebuilt).
using System;
using System.Collections.Generic;
using AdkKernel;

/// <summary>A place on a primitive near the pointer: a vertex, or a point along an edge.</summary>
public struct SnapHit
{
    public double x, y, z;
    /// <summary>Distance from the pointer in the x-y plane.</summary>
    public double distance;
    /// <summary>Along an edge: the fraction of the way from its start.</summary>
    public double along;
    public ulong layer, obj, prim;
    /// <summary>The vertex, segment or edge number.</summary>
    public int index;
    public bool vertex;
    /// <summary>The segments through it, each x y z of its start and end: an edge's own, those meeting at a vertex.</summary>
    public List<double[]> segments;
    /// <summary>On guides: their numbers in the list given.</summary>
    public int[] guides;
}

/// <summary>The kernel's hover snapper: the number of the hover it answers.</summary>
public struct HoverSnapThread { public int queued; }

public static unsafe partial class AdkNative
{
    /// <summary>
    /// The vertices (when asked) within radius of (x, y), nearest first, then the nearest points of
    /// the edges (when asked) within radius, nearest first; only phases of status minStatus or more
    /// are searched.
    /// </summary>
    public static List<SnapHit> Snap(AdkDoc* doc, ulong windowRec, int minStatus, double x, double y, double radius, bool vertices, bool edges)
    {
        var vs = new List<SnapHit>();
        var es = new List<SnapHit>();
        foreach (ulong layer in PhaseLayers(doc, windowRec, minStatus))
            foreach (ulong prim in Primitives(doc, layer))
            {
                var hit = new SnapHit { layer = layer, obj = ParentOf(doc, prim), prim = prim };
                double[] p = GetNumbers(doc, prim, "points");
                List<double[]> lines = Lines(doc, prim);
                for (int i = 0; vertices && i + 2 < p.Length; i += 3)
                {
                    hit.x = p[i]; hit.y = p[i + 1]; hit.z = p[i + 2];
                    hit.distance = Math.Sqrt((p[i] - x) * (p[i] - x) + (p[i + 1] - y) * (p[i + 1] - y));
                    hit.index = i / 3;
                    hit.vertex = true;
                    hit.segments = new List<double[]>();
                    foreach (double[] s in lines)
                        for (int k = 0; k + 5 < s.Length; k += 3)
                            if (s[k] == p[i] && s[k + 1] == p[i + 1] && s[k + 2] == p[i + 2] || s[k + 3] == p[i] && s[k + 4] == p[i + 1] && s[k + 5] == p[i + 2])
                                hit.segments.Add(segment(s, k));
                    if (hit.distance <= radius) vs.Add(hit);
                }
                for (int l = 0; edges && l < lines.Count; l++)
                    for (int i = 0; i + 5 < lines[l].Length; i += 3)
                    {
                        double[] s = lines[l];
                        double dx = s[i + 3] - s[i], dy = s[i + 4] - s[i + 1], dz = s[i + 5] - s[i + 2];
                        double len2 = dx * dx + dy * dy;
                        double t = len2 == 0 ? 0 : Math.Max(0, Math.Min(1, ((x - s[i]) * dx + (y - s[i + 1]) * dy) / len2));
                        hit.x = s[i] + t * dx; hit.y = s[i + 1] + t * dy; hit.z = s[i + 2] + t * dz;
                        hit.distance = Math.Sqrt((hit.x - x) * (hit.x - x) + (hit.y - y) * (hit.y - y));
                        hit.along = t;
                        hit.index = l + i / 3;
                        hit.vertex = false;
                        hit.segments = new List<double[]> { segment(s, i) };
                        if (hit.distance <= radius) es.Add(hit);
                    }
            }
        vs.Sort((a, b) => a.distance.CompareTo(b.distance));
        es.Sort((a, b) => a.distance.CompareTo(b.distance));
        vs.AddRange(es);
        return vs;
    }

    static double[] segment(double[] s, int i) { return new[] { s[i], s[i + 1], s[i + 2], s[i + 3], s[i + 4], s[i + 5] }; }

    /// <summary>
    /// The points of guides within radius of (x, y): where two cross, then the nearest point of
    /// one, nearest first. A guide is x y z of two points, then 1 when it ends at them, 0 when it
    /// runs on through them.
    /// </summary>
    public static List<SnapHit> SnapGuides(List<double[]> guides, double x, double y, double radius)
    {
        var xs = new List<SnapHit>();
        var gs = new List<SnapHit>();
        for (int a = 0; a < guides.Count; a++)
        {
            double[] g = guides[a];
            double dx = g[3] - g[0], dy = g[4] - g[1], len2 = dx * dx + dy * dy;
            if (len2 == 0) continue;
            for (int b = a + 1; b < guides.Count; b++)
            {
                double[] h = guides[b];
                double ex = h[3] - h[0], ey = h[4] - h[1], d = dx * ey - dy * ex;
                if (d == 0) continue;
                double t = ((h[0] - g[0]) * ey - (h[1] - g[1]) * ex) / d, u = ((h[0] - g[0]) * dy - (h[1] - g[1]) * dx) / d;
                if (g[6] != 0 && (t < 0 || t > 1) || h[6] != 0 && (u < 0 || u > 1)) continue;
                xs.Add(guideHit(g, t, x, y, new[] { a, b }));
            }
            double n = ((x - g[0]) * dx + (y - g[1]) * dy) / len2;
            gs.Add(guideHit(g, g[6] != 0 ? Math.Max(0, Math.Min(1, n)) : n, x, y, new[] { a }));
        }
        xs.Sort((a, b) => a.distance.CompareTo(b.distance));
        gs.Sort((a, b) => a.distance.CompareTo(b.distance));
        xs.AddRange(gs);
        return xs.FindAll(h => h.distance <= radius);
    }

    static SnapHit guideHit(double[] g, double t, double x, double y, int[] guides)
    {
        var hit = new SnapHit { x = g[0] + t * (g[3] - g[0]), y = g[1] + t * (g[4] - g[1]), z = g[2] + t * (g[5] - g[2]), guides = guides };
        hit.distance = Math.Sqrt((hit.x - x) * (hit.x - x) + (hit.y - y) * (hit.y - y));
        return hit;
    }
}
