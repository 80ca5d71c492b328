// Stand-in for the CAD program's kernel under 008 Dravarel.AdkImp: snapping, plainly. It finds the
// vertices and edges of a window's primitives nearest to a point, measured in the model's x-y
// plane (the kernel's view-dependent, guided and solid snaps are not rebuilt).
using System;
using System.Collections.Generic;
using AdkKernel;

/// <summary>A place on a primitive near the pointer: a vertex, or a point along an edge.</summary>
public struct SnapHit
{
    public double x, y, z;
    /// <summary>Distance from the pointer in the x-y plane.</summary>
    public double distance;
    /// <summary>Along an edge: the distance from its start.</summary>
    public double along;
    public ulong layer, obj, prim;
    /// <summary>The vertex, segment or edge number.</summary>
    public int index;
    public bool vertex;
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
                for (int i = 0; vertices && i + 2 < p.Length; i += 3)
                {
                    hit.x = p[i]; hit.y = p[i + 1]; hit.z = p[i + 2];
                    hit.distance = Math.Sqrt((p[i] - x) * (p[i] - x) + (p[i + 1] - y) * (p[i + 1] - y));
                    hit.index = i / 3;
                    hit.vertex = true;
                    if (hit.distance <= radius) vs.Add(hit);
                }
                List<double[]> lines = Lines(doc, prim);
                for (int l = 0; edges && l < lines.Count; l++)
                    for (int i = 0; i + 5 < lines[l].Length; i += 3)
                    {
                        double[] s = lines[l];
                        double dx = s[i + 3] - s[i], dy = s[i + 4] - s[i + 1], dz = s[i + 5] - s[i + 2];
                        double len2 = dx * dx + dy * dy;
                        double t = len2 == 0 ? 0 : Math.Max(0, Math.Min(1, ((x - s[i]) * dx + (y - s[i + 1]) * dy) / len2));
                        hit.x = s[i] + t * dx; hit.y = s[i + 1] + t * dy; hit.z = s[i + 2] + t * dz;
                        hit.distance = Math.Sqrt((hit.x - x) * (hit.x - x) + (hit.y - y) * (hit.y - y));
                        hit.along = t * Math.Sqrt(len2 + dz * dz);
                        hit.index = l + i / 3;
                        hit.vertex = false;
                        if (hit.distance <= radius) es.Add(hit);
                    }
            }
        vs.Sort((a, b) => a.distance.CompareTo(b.distance));
        es.Sort((a, b) => a.distance.CompareTo(b.distance));
        vs.AddRange(es);
        return vs;
    }
}
