/*
 * Tests that build polyfaces by extrusion, sweeping, revolving, cutting holes with a later
 * profile, reversing, transforming and hand assembly. Each test counts vertices, edges and faces,
 * checks IsSolid, and then runs CheckLoops. CheckLoops walks every face and each of its holes and
 * checks the links between an edge, the next edge in its cycle and its twin.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Dravarel.Adk;
using Dravarel.Adk.Sweepers;
using Xunit;

namespace Dravarel.Adk.Tests
{
	public class Polyfaces
	{
		/// <summary>
		/// Five points closing back on the first; the outline runs anticlockwise seen from +z when
		/// x0 &lt; x1 and y0 &lt; y1.
		/// </summary>
		static Polyline Square(double x0, double y0, double x1, double y1)
		{
			return new Polyline(new Point(x0, y0, 0), new Point(x1, y0, 0), new Point(x1, y1, 0), new Point(x0, y1, 0), new Point(x0, y0, 0));
		}

		// Every face boundary is a closed cycle of edges with the face on their left, and every
		// edge's twin runs back along it.
		static void CheckLoops(Polyface pf)
		{
			// The outer boundary comes first, then the holes. Hole edges must also have the face
			// on their left, which is how ConvertToHole leaves them.
			foreach (Face f in pf.Faces)
				foreach (Loop lp in new Loop[] { f }.Concat(f.Holes))
					foreach (Edge e in lp.Edges)
					{
						Assert.Same(f, e.Left);
						// TurnLeft continues the cycle from this edge's end and BackLeft steps
						// back, so each undoes the other. Reversed is the twin, whose left face is
						// this edge's right face.
						Assert.Same(e.End, e.TurnLeft.Start);
						Assert.Same(e, e.TurnLeft.BackLeft);
						Assert.Same(e.Start, e.Reversed.End);
						Assert.Same(e.Right, e.Reversed.Left);
					}
		}

		[Fact]
		public void ExtrudeBuildsAClosedBox()
		{
			// A closed box, where 8 - 12 + 6 = 2. The two caps take tags -2 and -1 and the four
			// sides take 1 to 4.
			Polyface pf = Polyface.Extrude(new Point(0, 0, 0), new Point(0, 0, 5), new Vector(0, 1, 0), null, Square(0, 0, 2, 2));
			Assert.Equal(8, pf.Vertices.Count);
			Assert.Equal(12, pf.Edges.Count);
			Assert.Equal(6, pf.Faces.Count);
			Assert.True(pf.IsSolid);
			Assert.All(pf.Faces, f => Assert.Equal(4, f.Edges.Count()));
			Assert.Equal(new[] { -2, -1, 1, 2, 3, 4 }, pf.Faces.Select(f => f.SurfaceTag).OrderBy(t => t));
			Assert.Equal(new Extent(new Point(0, 0, 0), new Point(2, 2, 5)), pf.Extent);
			CheckLoops(pf);
		}

		[Fact]
		public void SweepAlongABentPathAndRevolve()
		{
			Polyline path = new Polyline(new Point(0, 0, 0), new Point(0, 0, 10), new Point(10, 0, 10));
			// Three rings of 4 vertices give 12. There are 4 edges per ring plus 4 along each of
			// the two legs, 20 in all. Eight side faces and 2 caps give 10, and 12 - 20 + 10 = 2.
			Polyface pf = Polyface.Sweep(path, new Vector(0, 1, 0), null, Square(-1, -1, 1, 1));
			Assert.Equal(12, pf.Vertices.Count);
			Assert.Equal(20, pf.Edges.Count);
			Assert.Equal(10, pf.Faces.Count);
			Assert.True(pf.IsSolid);
			CheckLoops(pf);
			// the four vertices at the bend lie on the mitre plane x + z = 10
			Assert.Equal(4, pf.Vertices.Count(v => Math.Abs(v.Point.X + v.Point.Z - 10) < 1e-9 && Math.Abs(Math.Abs(v.Point.X) - 1) < 1e-9));

			// a revolved profile closes on itself: no caps, and still solid
			Polyface ring = Polyface.Revolve(new Axes(), FacetBy.Number(8), Square(100, -10, 120, 10));
			Assert.True(ring.IsSolid);
			Assert.DoesNotContain(ring.Faces, f => f.SurfaceTag < 0);
			Assert.Equal(ring.Vertices.Count, ring.Faces.Count);
			CheckLoops(ring);
		}

		[Fact]
		public void ALaterProfileCutsHolesInTheCaps()
		{
			// The reversed inner square becomes a hole. That makes 4 outer sides, 4 inner sides
			// and 2 caps, each cap with the hole cut through it.
			Polyface pf = Polyface.Extrude(new Point(0, 0, 0), new Point(0, 0, 5), new Vector(0, 1, 0), null, Square(0, 0, 4, 4), Square(1, 1, 3, 3).Reverse());
			Assert.Equal(10, pf.Faces.Count);
			Assert.True(pf.IsSolid);
			Face[] caps = pf.Faces.Where(f => f.SurfaceTag < 0).ToArray();
			Assert.Equal(2, caps.Length);
			Assert.All(caps, c => Assert.Single(c.Holes));
			CheckLoops(pf);
		}

		[Fact]
		public void ReverseAndCloneKeepTheTopology()
		{
			Polyface pf = Polyface.Extrude(new Point(0, 0, 0), new Point(0, 0, 5), new Vector(0, 1, 0), null, Square(0, 0, 2, 2));
			// Reversing flips edges in place, so the same vertex object is now edge 0's end.
			Vertex v0 = pf.Edges[0].Start;
			pf.Reverse();
			Assert.Same(v0, pf.Edges[0].End);
			Assert.True(pf.IsSolid);
			CheckLoops(pf);
			// Multiplying by a transformation gives a moved copy 10 along x; the extent check
			// afterwards shows pf itself is unchanged.
			Polyface moved = pf * new Transformation(new Axes(new Point(10, 0, 0)), new Axes());
			Assert.Equal(new Extent(new Point(10, 0, 0), new Point(12, 2, 5)), moved.Extent);
			Assert.Equal(pf.Edges.Count, moved.Edges.Count);
			Assert.True(moved.IsSolid);
			CheckLoops(moved);
			Assert.Equal(new Extent(new Point(0, 0, 0), new Point(2, 2, 5)), pf.Extent);
		}

		[Fact]
		public void HandBuiltFacesMustBeCycles()
		{
			Polyface pf = new Polyface();
			Vertex a = pf.Vertices.Add(new Point(0, 0, 0)), b = pf.Vertices.Add(new Point(1, 0, 0)), c = pf.Vertices.Add(new Point(0, 1, 0));
			Edge ab = pf.Edges.Add(a, b, false), bc = pf.Edges.Add(b, c, false), ca = pf.Edges.Add(c, a, false);
			// ab ends at b but ca starts at c, so these edges are no cycle. An edge from a vertex
			// back to itself is refused too, and neither failure leaves a face behind.
			Assert.Throws<ArgumentException>(() => pf.Faces.Add(ab, ca));
			Assert.Throws<ArgumentException>(() => pf.Edges.Add(a, a, false));
			Assert.Empty(pf.Faces);
			Face f = pf.Faces.Add(ab, bc, ca);
			Assert.Equal(new[] { ab, bc, ca }, f.Edges);
			Assert.False(pf.IsSolid);
			// the far side makes it a closed (if flat) solid
			Face back = pf.Faces.Add(ca.Reversed, bc.Reversed, ab.Reversed);
			Assert.True(pf.IsSolid);
			Assert.Same(back, ab.Right);
			// an edge can take only one face on each side
			Assert.Throws<ArgumentException>(() => pf.Faces.Add(ab, bc, ca));
			CheckLoops(pf);
		}
	}
}
