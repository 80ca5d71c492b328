/*
 * Tests for View: fitting a plan and a 2D view to an extent, a model to view-plane round trip for
 * five projection types, perspective fitting by angle and by distance, and aiming with SetEye.
 * AssertFitsFrame projects all eight corners of Box and checks that the largest coordinate reaches
 * the frame's edge.
 */
using System;
using Dravarel.Adk;
using Xunit;

namespace Dravarel.Adk.Tests
{
	public class Views
	{
		/// <summary>
		/// Sizes 10, 20 and 30 along x, y and z.
		/// </summary>
		static readonly Extent Box = new Extent(new Point(0, 0, 0), new Point(10, 20, 30));

		[Fact]
		public void FitsAPlanToAnExtent()
		{
			// round pi and wheel pi/2 look straight down with x to the right and y up
			View v = new View { ViewType = View.ProjectionType.Orthographic, Round = Math.PI, Wheel = Math.PI / 2 };
			// Looking down, the fit centres on the box's middle in x and y and takes its x and y
			// sizes as width and height.
			v.SetExtentToFit(Box);
			Geometry.Near(new Point(5, 10, 0), v.Center);
			Assert.Equal(10, v.Width, 9);
			Assert.Equal(20, v.Height, 9);
			// a 2D view rotated a quarter turn swaps width and height
			View flat = new View { ViewType = View.ProjectionType.TwoD, Rotation2D = Math.PI / 2 };
			flat.SetExtentToFit(Box);
			Assert.Equal(20, flat.Width, 9);
			Assert.Equal(10, flat.Height, 9);
		}

		[Theory]
		[InlineData(View.ProjectionType.TwoD)]
		[InlineData(View.ProjectionType.Orthographic)]
		[InlineData(View.ProjectionType.Cabinet)]
		[InlineData(View.ProjectionType.Planometric)]
		[InlineData(View.ProjectionType.Perspective3)]
		public void ModelAndViewPlaneRoundTrip(View.ProjectionType type)
		{
			// An arbitrary look point, angles and distance, so ToModel has to undo ToViewPlane in
			// general.
			View v = new View { ViewType = type, Round = 0.3, Wheel = 0.4, Rotation2D = 0.2, Look = new Point(1, 2, 3), Distance = 500 };
			Point p = new Point(7, -20, 9);
			Geometry.Near(p, v.ToModel(v.ToViewPlane(p)));
		}

		[Fact]
		public void PerspectiveFitsByAngleAndDistance()
		{
			View v = new View { ViewType = View.ProjectionType.Perspective3, Round = Math.PI, Wheel = 0.5, Look = new Point(5, 10, 15), Distance = 200 };
			// Both fits report success with true; an angle fit on an orthographic view throws
			// instead.
			Assert.True(v.SetAngleToFit(Box));
			AssertFitsFrame(v);
			Assert.True(v.SetDistanceToFit(Box));
			AssertFitsFrame(v);
			Assert.Throws<InvalidOperationException>(() => new View { ViewType = View.ProjectionType.Orthographic }.SetAngleToFit(Box));
		}

		// every corner inside the 1000 x 1000 frame, and one on its edge
		static void AssertFitsFrame(View v)
		{
			// GetCorner(0) to GetCorner(7) cover the box; the largest |x| or |y| on the view plane
			// must be 500, half the frame.
			double most = 0;
			for (int i = 0; i < 8; i++)
			{
				Point c = v.ToViewPlane(Box.GetCorner(i));
				most = Math.Max(most, Math.Max(Math.Abs(c.X), Math.Abs(c.Y)));
			}
			Assert.Equal(500, most, 6);
		}

		[Fact]
		public void SetEyeAimsAtTheLookPoint()
		{
			View v = new View { Look = new Point(1, 2, 3), Rotation2D = 0.25 };
			Point eye = new Point(-40, 60, 80);
			// SetEye returns true and Eye reads back the point given. An eye at the look point
			// gives no direction, so SetEye returns false.
			Assert.True(v.SetEye(eye));
			Geometry.Near(eye, v.Eye);
			Assert.False(v.SetEye(v.Look));
		}
	}
}
