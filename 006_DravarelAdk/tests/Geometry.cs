/*
 * Tests for the geometry types: composing and inverting transformations, planes through three
 * points, mirroring, extent union and intersection, arc measures and splits, and polyline area and
 * reversal. The Near helpers compare points and vectors by the length of their difference. The
 * shared statics P and Semi are only read, so each fact runs on its own.
 */
using System;
using Dravarel.Adk;
using Xunit;

namespace Dravarel.Adk.Tests
{
	public class Geometry
	{
		/// <summary>
		/// Passes when the difference is shorter than 1e-9, an absolute tolerance that suits
		/// coordinates near unit size; on failure the message prints both values through ToString.
		/// </summary>
		internal static void Near(Point expected, Point actual) { Assert.True((expected - actual).Length < 1e-9, "expected " + expected + ", got " + actual); }
		internal static void Near(Vector expected, Vector actual) { Assert.True((expected - actual).Length < 1e-9, "expected " + expected + ", got " + actual); }

		/// <summary>
		/// Sample point pushed through every transformation in the first test.
		/// </summary>
		static readonly Point P = new Point(1, 2, 3);

		[Fact]
		public void TransformationsComposeAndInvert()
		{
			Axes a = new Axes(new Point(10, 0, 0), 2, new Vector(0, 1, 0));
			Axes b = new Axes(new Point(0, 5, 1), 0.5, new Vector(1, 1, 0), AxesHandedness.RightHanded, new Vector(0, 0, 1));
			// The first argument is the axes reached and the second the axes left, as the moved
			// world axes landing on a confirm. A distance of 3 becomes 1.5 under toA (scale 1 over
			// 2) and 6 under aToB (2 over 0.5).
			Transformation toA = new Transformation(a, new Axes()), aToB = new Transformation(b, a);
			// placing the world axes onto a gives a
			Axes moved = new Axes() * toA;
			Near(a.Origin, moved.Origin);
			Near(a.XAxis, moved.XAxis);
			Assert.Equal(a.Scale, moved.Scale, 12);
			// A point times a chain of transformations applies them left to right, so multiplying
			// step by step matches multiplying by the composed transformation, which in turn
			// matches going from the world axes to b directly.
			Near(P * toA * aToB, P * (toA * aToB));
			Near(P * (toA * aToB), P * new Transformation(b, new Axes()));
			Near(P, P * toA * toA.Inverse);
			// Dividing by a transformation undoes it, the same as multiplying by its Inverse.
			Near(P, P * toA / toA);
			// Dividing the composite by its last step leaves only the first, toA.
			Near(P * toA, P * ((toA * aToB) / aToB));
			// distances scale by from.Scale / to.Scale: 1/2, then 2/0.5
			Assert.Equal(6.0, (3.0 * toA) * aToB, 12);
		}

		[Fact]
		public void PlaneThroughThreePointsFollowsTheRightHandRule()
		{
			// The points run anticlockwise seen from +z, so the normal is +z, and (5, 5, 2) lies 2
			// above the plane.
			Plane p = new Plane(new Point(0, 0, 0), new Point(1, 0, 0), new Point(0, 1, 0));
			Near(new Vector(0, 0, 1), p.Normal);
			Assert.Equal(2.0, p.DistanceTo(new Point(5, 5, 2)), 12);
		}

		[Fact]
		public void MirroringFlipsArcs()
		{
			// Left-handed axes make the transformation a mirror, reported as Mirroredness -1
			// against 1 for the identity.
			Transformation m = new Transformation(new Axes(new Point(), 1, new Vector(1, 0, 0), AxesHandedness.LeftHanded), new Axes());
			Assert.Equal(-1.0, m.Mirroredness);
			Assert.Equal(1.0, new Transformation().Mirroredness);
			// Mirroring flips the side an arc bulges to, so a bulge of 0.5 comes out as -0.5,
			// while the start at the origin stays put.
			Arc arc = new Arc(new Point(0, 0, 0), 0.5, new Vector(0, 0, 1), new Point(2, 0, 0)) * m;
			Assert.Equal(-0.5, arc.Bulge);
			Near(new Point(0, 0, 0), arc.Start);
		}

		[Fact]
		public void ExtentsUniteAndIntersect()
		{
			// e1 is built with its larger corner first; its union and intersection with e2 still
			// equal boxes built smallest corner first.
			Extent e1 = new Extent(new Point(2, 2, 2), new Point(0, 0, 0)), e2 = new Extent(new Point(1, 1, 1), new Point(3, 3, 3));
			Assert.Equal(new Extent(new Point(0, 0, 0), new Point(3, 3, 3)), e1 | e2);
			Assert.Equal(new Extent(new Point(1, 1, 1), new Point(2, 2, 2)), e1 & e2);
			// Nothing() leaves the other operand unchanged under union, so it can seed an
			// accumulation.
			Assert.Equal(e2, Extent.Nothing() | e2);
			// Adding a point grows the extent until the point is inside it.
			Assert.Equal(new Extent(new Point(0, 0, 0), new Point(3, 3, 3)), e1 + new Point(3, 3, 3));
		}

		[Fact]
		public void DisjointExtentsIntersectToNothing()
		{
			// The boxes are apart along x (1 to 2 is empty), so the intersection is degenerate and
			// equals a default Extent.
			Extent e = new Extent(new Point(0, 0, 0), new Point(1, 1, 1)) & new Extent(new Point(2, 0, 0), new Point(3, 1, 1));
			Assert.True(e.IsDegenerate);
			Assert.Equal(new Extent(), e);
		}

		// a semicircle on a chord of 2, bulging to -y (right of the chord)
		static readonly Arc Semi = new Arc(new Point(0, 0, 0), 1, new Vector(0, 0, 1), new Point(2, 0, 0));

		[Fact]
		public void ArcMeasuresAndSplits()
		{
			// Radius 1, so the length is pi, the half-disc area is pi/2, and the centroid sits
			// 4/(3 pi) below the chord's midpoint on the bulge side.
			Assert.Equal(Math.PI, Semi.Length, 12);
			Assert.Equal(Math.PI / 2, Semi.SegmentArea, 12);
			Near(new Point(1, -4 / (3 * Math.PI), 0), Semi.SegmentCenterofGravity);
			double b1, b2; Point p; Vector t;
			// Splitting at 0.25 cuts a quarter of the pi sweep. Going from (0, 0) around the
			// centre (1, 0) on the -y side, the cut is 45 degrees along, at (1 - h, -h), with the
			// unit tangent (h, -h).
			Semi.Split(0.25, out b1, out p, out t, out b2);
			double h = Math.Sqrt(0.5);
			Near(new Point(1 - h, -h, 0), p);
			Near(new Vector(h, -h, 0), t);
			// the parts sweep pi/4 and 3pi/4; a bulge is the tangent of a quarter of the sweep
			Assert.Equal(Math.Tan(Math.PI / 16), b1, 12);
			Assert.Equal(Math.Tan(3 * Math.PI / 16), b2, 12);
			// Snap finds the split point again
			Assert.Equal(0.25, Semi.Snap(p), 9);
		}

		[Fact]
		public void ArcBulgeSignAndStraightSegments()
		{
			double b1, b2; Point p; Vector t;
			// A bulge of -1 puts the semicircle on +y, so the midpoint is (1, 1). The first half
			// sweeps pi/2, so its bulge is -tan(pi/8).
			new Arc(new Point(0, 0, 0), -1, new Vector(0, 0, 1), new Point(2, 0, 0)).Split(0.5, out b1, out p, out t, out b2);
			Near(new Point(1, 1, 0), p);
			Assert.Equal(-Math.Tan(Math.PI / 8), b1, 12);
			// The two-point constructor gives a straight segment: length 4, no area, and a split
			// at 0.25 lands 1 along it.
			Arc line = new Arc(new Point(0, 0, 0), new Point(4, 0, 0));
			Assert.Equal(4, line.Length, 12);
			Assert.Equal(0, line.SegmentArea);
			line.Split(0.25, out b1, out p, out t, out b2);
			Near(new Point(1, 0, 0), p);
			// a nearly flat arc: its chord's length, and a parabola's area 2/3 chord x sagitta
			Arc flat = new Arc(new Point(0, 0, 0), 1e-9, new Vector(0, 0, 1), new Point(4, 0, 0));
			Assert.Equal(4, flat.Length, 9);
			// The sagitta is the bulge times half the chord: 1e-9 × 2 = 2e-9.
			Assert.Equal(2.0 / 3 * 4 * 2e-9, flat.SegmentArea, 15);
		}

		[Fact]
		public void PolylineAreaAndReverse()
		{
			// a 2 x 2 square, anticlockwise, whose first side bulges outwards in a semicircle
			Polyline pl = new Polyline(new Point(0, 0, 0), 1.0, new Vector(0, 0, 1), new Point(2, 0, 0), new Point(2, 2, 0), new Point(0, 2, 0), new Point(0, 0, 0));
			// The 2 × 2 square gives 4, and the semicircle on a chord of 2 (radius 1) adds pi/2.
			// The area vector points along +z because the outline runs anticlockwise.
			Near(new Vector(0, 0, 4 + Math.PI / 2), pl.Area);
			Polyline r = pl.Reverse();
			Near(new Vector(0, 0, -4 - Math.PI / 2), r.Area);
			// Reversal keeps all 5 points, so the second point is the original fourth. The bulged
			// first side becomes the last arc, with its bulge negated.
			Assert.Equal(5, r.Points.Count);
			Near(new Point(0, 2, 0), r.Points[1]);
			Arc last = r.Arcs[3];
			Assert.Equal(-1.0, last.Bulge);
			// the reversed arc still bulges to the same side
			Vector t;
			// Halfway along the reversed arc is still (1, -1), below the chord.
			Near(new Point(1, -1, 0), SMath.Split(last, 0.5, out t));
		}
	}
}
