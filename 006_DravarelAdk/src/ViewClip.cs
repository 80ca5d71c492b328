using System.Collections.Generic;

namespace Dravarel.Adk
{
	/// <summary>Describes the clipping geometry of a <see cref="View"/>.</summary>
	public abstract class ViewClip
	{
		/// <summary>Able to close the solid after cutting by creating faces of the cut surface.</summary>
		public bool CloseCutSolids { get; set; }

		/// <summary>Gets or sets the name of the linestyle to use for creating faces of the cut surface.</summary>
		public string CutLinestyleName { get; set; }

		/// <summary>Gets or sets a material to use for creating faces of the cut surface for the cut faces required to close the solid after cutting.</summary>
		public string CutMaterialName { get; set; }

		/// <summary>Creates a copy of the <see cref="ViewClip"/>.</summary>
		/// <returns>The copy of the clip.</returns>
		public abstract ViewClip Clone();
	}

	/// <summary>Describes a cuboid clip volume for a <see cref="View"/>.</summary>
	public class ViewClipCuboid : ViewClip
	{
		/// <summary>Gets or sets the axes of the cuboid volume.</summary>
		public Axes Axes { get; set; }

		/// <summary>Gets or sets the extent of the cuboid volume along it's x-axis.</summary>
		/// <remarks>The clip takes place from the origin in the the positive x direction.</remarks>
		public double X { get; set; }

		/// <summary>Gets or sets the extent of the cuboid clip volume along it's y-axis.</summary>
		/// <remarks>The clip takes place from the origin in the the positive y direction.</remarks>
		public double Y { get; set; }

		/// <summary>Gets or sets the extent of the cuboid clip volume along it's z-axis.</summary>
		/// <remarks>The clip takes place from the origin in the the positive z direction.</remarks>
		public double Z { get; set; }

		/// <summary>Creates a new <see cref="ViewClipCuboid"/> which its attributes initialized to default values.</summary>
		public ViewClipCuboid()
		{
			// The corner sits at -500 on each axis and each extent is 1000, so the default cuboid
			// runs from -500 to 500 and is centred on the model origin.
			Axes = new Axes(new Point(-500.0, -500.0, -500.0));

			X = 1000.0;
			Y = 1000.0;
			Z = 1000.0;
		}

		/// <summary>Creates a copy of the <see cref="ViewClipCuboid"/>.</summary>
		/// <returns>The copy of the clip cuboid.</returns>
		public override ViewClip Clone()
		{
			// The clone copies the cut settings from the base class as well as the cuboid's own
			// Axes and extents, so the copy clips the same volume and closes cuts the same way.
			return new ViewClipCuboid() { CloseCutSolids = this.CloseCutSolids, CutLinestyleName = this.CutLinestyleName, CutMaterialName = this.CutMaterialName, Axes = this.Axes, X = this.X, Y = this.Y, Z = this.Z };
		}
	}

	/// <summary>Describes a clip volume for a <see cref="View"/> based on clip planes.</summary>
	public class ViewClipPlanes : ViewClip
	{
		private List<Plane> m_planes = new List<Plane>();
		
		/// <summary>Gets the set of planes that define the clip volume.</summary>
		public IList<Plane> Planes
		{
			get { return m_planes; }
		}
		
		/// <summary>Creates a copy of the <see cref="ViewClipPlanes"/>.</summary>
		/// <returns>The copy of the clip planes.</returns>
		public override ViewClip Clone()
		{
			// The cut settings are copied first; the plane list is then filled separately, because
			// Planes is read-only and has no setter to assign it in an initializer.
			ViewClipPlanes viewClipPlanes = new ViewClipPlanes() { CloseCutSolids = this.CloseCutSolids, CutLinestyleName = this.CutLinestyleName, CutMaterialName = this.CutMaterialName };
			// The clone gets its own list, so adding or removing planes on either object leaves
			// the other's set unchanged.
			viewClipPlanes.m_planes.AddRange(m_planes);
			return viewClipPlanes;
		}
	}
}
