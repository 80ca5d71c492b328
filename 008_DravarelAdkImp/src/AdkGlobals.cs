using System;
using System.Collections.Generic;
using Dravarel.Adk;
using Dravarel.Adk.Internal;

namespace Dravarel.AdkImp
{
	/// <summary>
	/// The session's global functions over the kernel stand-in. Areas and volumes are measured from
	/// the faces; the kernel has no solid booleans, so solids are joined, cut, sliced or clash-checked
	/// only where their extents keep them apart (or a plane leaves them whole), and an overlap that
	/// needs real cutting is refused with NotSupportedException.
	/// </summary>
	internal sealed class AdkGlobals : IGlobals
	{
		const string NoBooleans = "The kernel stand-in has no solid booleans for overlapping solids";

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

		static bool apart(Polyface a, Polyface b) { return a.Vertices.Count == 0 || b.Vertices.Count == 0 || !a.Extent.Overlaps(b.Extent); }

		public Polyface Add(Polyface a, Polyface b)
		{
			if (!apart(a, b)) throw new NotSupportedException(NoBooleans);
			return Polyface.Combine(a, b);
		}

		public Polyface Subtract(Polyface a, Polyface b)
		{
			if (!apart(a, b)) throw new NotSupportedException(NoBooleans);
			return a.Clone();
		}

		public Polyface Intersect(Polyface a, Polyface b)
		{
			if (!apart(a, b)) throw new NotSupportedException(NoBooleans);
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
			if (s == 0) throw new NotSupportedException(NoBooleans);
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
