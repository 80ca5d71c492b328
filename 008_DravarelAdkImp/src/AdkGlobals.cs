using System;
using System.Collections.Generic;
using Dravarel.Adk;
using Dravarel.Adk.Internal;
using AdkKernel;

namespace Dravarel.AdkImp
{
	/// <summary>
	/// The session's global functions over the kernel stand-in. Areas and volumes are measured from
	/// the faces; solids that overlap are joined, cut or sliced by the kernel's solid booleans, those
	/// whose extents keep them apart (or a plane leaves whole) here. The kernel has no sections or
	/// clash checks, so a section or clash check that needs real cutting is refused with
	/// NotSupportedException.
	/// </summary>
	internal sealed class AdkGlobals : IGlobals
	{
		const string NoBooleans = "The kernel stand-in has no sections or clash checks of overlapping solids";

		/// <summary>1 to 64 characters, none a control character or one of \ / : * ? " &lt; &gt; | %.</summary>
		public bool ValidName(string name)
		{
			if (string.IsNullOrEmpty(name) || name.Length > 64 || name.IndexOfAny("\\/:*?\"<>|%".ToCharArray()) >= 0)
				return false;
			foreach (char c in name)
				if (char.IsControl(c)) return false;
			return true;
		}

		public Polyface GetPolyface(IEnumerable<ClumpPrimitive> clumps)
		{
			var pfs = new List<Polyface>();
			foreach (AdkClumpPrimitive clump in clumps) pfs.Add(PrimitiveRecords.GetPolyface(clump.m_document, clump.m_rec));
			return Polyface.Combine(pfs);
		}

		static List<Point> points(Loop loop)
		{
			var ps = new List<Point>();
			foreach (Edge e in loop.Edges) ps.Add(e.Start.Point);
			return ps;
		}

		static IEnumerable<Loop> loops(Polyface pf)
		{
			foreach (Face face in pf.Faces)
			{
				yield return face;
				foreach (Hole hole in face.Holes) yield return hole;
			}
		}

		/// <summary>The faces' areas, their holes taken away (a hole runs the other way round).</summary>
		public double Area(Polyface pf)
		{
			double area = 0;
			foreach (Face face in pf.Faces)
			{
				Vector n = normal(points(face));
				double a = n.Length;
				foreach (Hole hole in face.Holes)
					a += normal(points(hole)).Dot(n) / Math.Max(n.Length, double.Epsilon);
				area += a / 2;
			}
			return area;
		}

		static Vector normal(List<Point> ps)
		{
			var n = new Vector(0, 0, 0);
			Point o = ps[0];
			for (int i = 1; i + 1 < ps.Count; i++) n = n + (ps[i] - o).Cross(ps[i + 1] - o);
			return n;
		}

		/// <summary>The volume the faces enclose (positive when they face outwards).</summary>
		public double Volume(Polyface pf)
		{
			double six = 0;
			var origin = new Point(0, 0, 0);
			foreach (Loop loop in loops(pf))
			{
				List<Point> ps = points(loop);
				for (int i = 1; i + 1 < ps.Count; i++)
					six += (ps[0] - origin).Dot((ps[i] - origin).Cross(ps[i + 1] - origin));
			}
			return six / 6;
		}

		/// <summary>The faces as the kernel's solid booleans take them: loops of x, y, z, outer first.</summary>
		static List<SolidFace> faces(Polyface pf)
		{
			var faces = new List<SolidFace>();
			foreach (Face face in pf.Faces)
			{
				var f = new SolidFace { Material = face.MaterialName };
				var loops = new List<Loop> { face };
				foreach (Hole hole in face.Holes) loops.Add(hole);
				foreach (Loop loop in loops) f.Loops.Add(points(loop).ConvertAll(p => new[] { p.X, p.Y, p.Z }));
				faces.Add(f);
			}
			return faces;
		}

		/// <summary>The kernel's faces as a polyface: one vertex for each of its points, one edge
		/// for two faces that run along it in opposite directions.</summary>
		static Polyface polyface(List<SolidFace> faces)
		{
			var pf = new Polyface();
			var vertices = new Dictionary<double[], Vertex>();
			var edges = new Dictionary<Tuple<Vertex, Vertex>, Edge>();
			Vertex vertex(double[] p)
			{
				if (!vertices.TryGetValue(p, out Vertex v)) vertices[p] = v = pf.Vertices.Add(new Point(p[0], p[1], p[2]));
				return v;
			}
			foreach (SolidFace f in faces)
			{
				var boundary = new List<Edge>();
				List<double[]> ps = f.Loops[0];
				for (int i = 0; i < ps.Count; i++)
				{
					Vertex a = vertex(ps[i]), b = vertex(ps[(i + 1) % ps.Count]);
					if (edges.TryGetValue(Tuple.Create(b, a), out Edge e) && e.Right == null) e = e.Reversed;
					else edges[Tuple.Create(a, b)] = e = pf.Edges.Add(a, b, false);
					boundary.Add(e);
				}
				pf.Faces.Add(boundary).MaterialName = f.Material;
			}
			return pf;
		}

		static bool apart(Polyface a, Polyface b) { return a.Vertices.Count == 0 || b.Vertices.Count == 0 || !a.Extent.Overlaps(b.Extent); }

		public Polyface Add(Polyface a, Polyface b)
		{
			if (!apart(a, b)) return polyface(Solids.Add(faces(a), faces(b)));
			return Polyface.Combine(a, b);
		}

		public Polyface Subtract(Polyface a, Polyface b)
		{
			if (!apart(a, b)) return polyface(Solids.Subtract(faces(a), faces(b)));
			return a.Clone();
		}

		public Polyface Intersect(Polyface a, Polyface b)
		{
			if (!apart(a, b)) return polyface(Solids.Intersect(faces(a), faces(b)));
			return new Polyface();
		}

		/// <summary>-1 when the solid lies below the plane, 1 above, 0 when the plane cuts it.</summary>
		static int side(Polyface pf, Plane pl)
		{
			bool above = false, below = false;
			foreach (Vertex v in pf.Vertices)
			{
				double d = pl.DistanceTo(v.Point);
				above |= d > 0;
				below |= d < 0;
			}
			return above && below ? 0 : below ? -1 : 1;
		}

		public SlicedPair Slice(Polyface pf, Plane pl, string sectionMat)
		{
			int s = side(pf, pl);
			if (s == 0)
			{
				List<SolidFace>[] halves = Solids.Slice(faces(pf), new[] { pl.Normal.X, pl.Normal.Y, pl.Normal.Z },
					new[] { pl.PointOnPlane.X, pl.PointOnPlane.Y, pl.PointOnPlane.Z }, sectionMat);
				return new SlicedPair { Above = polyface(halves[0]), Below = polyface(halves[1]) };
			}
			return s > 0 ? new SlicedPair { Above = pf.Clone(), Below = new Polyface() } : new SlicedPair { Above = new Polyface(), Below = pf.Clone() };
		}

		public Section Section(Polyface pf, Plane pl)
		{
			if (side(pf, pl) == 0) throw new NotSupportedException(NoBooleans);
			return new Section { Faces = new Polyface(), Lines = new List<Polyline>() };
		}

		public IEnumerable<Polyline> ClashCheck(Polyface a, Polyface b)
		{
			if (!apart(a, b)) throw new NotSupportedException(NoBooleans);
			return new List<Polyline>();
		}

		/// <summary>Pairs whose extents meet: one inside the other's extent, else a clash along no known lines.</summary>
		public IEnumerable<ClumpClash> ClashCheck(IEnumerable<ClumpPrimitive> clumps)
		{
			var list = new List<ClumpPrimitive>(clumps);
			var clashes = new List<ClumpClash>();
			for (int i = 0; i < list.Count; i++)
				for (int j = i + 1; j < list.Count; j++)
				{
					Extent a = list[i].Extent, b = list[j].Extent;
					if (!a.Overlaps(b)) continue;
					clashes.Add(new ClumpClash { A = list[i], B = list[j], Lines = new List<Polyline>(),
						clash = b >= a ? ClumpClash.Where.AinB : a >= b ? ClumpClash.Where.BinA : ClumpClash.Where.Lines });
				}
			return clashes;
		}

		public unsafe Dravarel.Adk.Selection ReadonlyWrapperToSelection(IDocumentHelper doc, IntPtr krSelection)
		{
			return new Dravarel.Adk.Selection(new AdkConstSelectionWrapper(doc, (Selection*)krSelection.ToPointer()));
		}
	}
}
