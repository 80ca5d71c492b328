using System;
using System.ComponentModel;

namespace Dravarel.Adk
{
	/// <summary>
	/// A raster image linked to the design.
	/// </summary>
	[Description("Represents a MicroGDS raster primitive.")]
	[DefaultProperty("FilePath")]
	public abstract class RasterPrimitive : Primitive
	{
		/// <summary>
		/// The name of the image file linked to this <see cref="RasterPrimitive"/>.
		/// </summary>
		[Description("The name of the image file.")]
		[Category("Appearance")]
		public abstract Path FilePath { get; set; }

		/// <summary>
		/// The name of the <see cref="Linestyle"/> in which the boundary should be drawn.
		/// </summary>
		[Description("The name of the linestyle in which the boundary should be drawn.")]
		[Category("Appearance")]
		[DefaultValue("")]
		public abstract string LinestyleName { get; set; }

		/// <summary>
		/// The outline of the primitive.
		/// </summary>
		[Description("The boundary of the raster primitive.")]
		[Category("Appearance")]
		public abstract Polyline Polyline { get; set; }

		/// <summary>
		/// The location of bottom left of the <see cref="RasterPrimitive"/> in io units.
		/// </summary>
		[Description("The location of the bottom left of the raster image")]
		[Category("Layout")]
		public abstract Point BottomLeft { get; }

		/// <summary>
		/// The location of bottom right of the <see cref="RasterPrimitive"/> in io units.
		/// </summary>
		[Description("The location of the bottom right of the raster image")]
		[Category("Layout")]
		public abstract Point BottomRight { get; }

		/// <summary>
		/// The location of top right of the <see cref="RasterPrimitive"/> in io units.
		/// </summary>
		[Description("The location of the top right of the raster image")]
		[Category("Layout")]
		public abstract Point TopRight { get; }

		/// <summary>
		/// The location of top left of the <see cref="RasterPrimitive"/> in io units.
		/// </summary>
		[Description("The location of the top left of the raster image")]
		[Category("Layout")]
		public abstract Point TopLeft { get; }

		/// <summary>
		/// The transparency of the <see cref="RasterPrimitive"/>.
		/// </summary>
		[Description("The transparency of the image.")]
		[Category("Appearance")]
		[DefaultValue(RasterTransparency.Alpha)]
		public abstract RasterTransparency Transparency { get; set; }
		

		/// <summary>
		/// Defines the location and orientation of the bottom left, bottom right and top left corners
		/// of the <see cref="RasterPrimitive"/> in io units. This function is useful for repositioning and
		/// rotating the image.
		/// </summary>
		/// <param name="bottomLeft">Bottom left</param>
		/// <param name="bottomRight">Bottom right</param>
		/// <param name="topLeft">Top left</param>
		/// <example>
		/// 
		/// To position the image to cover a particular boundary box, you can do the following:
		/// 
		/// <code>
		/// mgds.BoundBox boundBox = mgds.Cell.GetBoundingBox(path);
		/// 
		/// RasterPrimitive image = (RasterPrimitive)Group.Find(RasterPrimitive.Path);
		/// image.SetDestination(
		/// 	new Point(boundBox.LowerLeft.X, boundBox.LowerLeft.Y), 
		/// 	new Point(boundBox.UpperRight.X, boundBox.LowerLeft.Y), 
		/// 	new Point(boundBox.LowerLeft.X, boundBox.UpperRight.Y));
		/// </code>
		/// 
		/// </example>
		public abstract void SetDestination(Point bottomLeft, Point bottomRight, Point topLeft);

		/// <summary>
		/// Create a new raster primitive, linking it to the given image file.
		/// </summary>
		/// <param name="parent">The group or P-cell in which to create the <see cref="RasterPrimitive"/>.</param>
		/// <param name="placeBefore">Place the new <see cref="RasterPrimitive"/> directly before this one,
		///  or pass <c>null</c> to send it to the end of the items list.</param>
		/// <param name="path">The name of the image file.</param>
		/// <param name="bottomLeft">The equivalent of io input point 1.</param>
		/// <param name="bottomRight">The equivalent of io input point 2.</param>
		/// <param name="topLeft">The equivalent of io input point 3.</param>
		/// <param name="transparency">Level of opacity.</param>
		/// <returns>The newly created primitive.</returns>
		public static RasterPrimitive Create(PlainObj parent, Primitive placeBefore, Path path, Point bottomLeft, Point bottomRight, Point topLeft, RasterTransparency transparency) {
			// The path is checked before the parent, so when both are null the error names the
			// path.
			if ( path == null )
				throw new ArgumentNullException("path");

			if ( parent == null )
				throw new ArgumentNullException("parent");

			// Creation is left to the parent's internal helper; a parent that does not implement
			// that interface causes an InvalidCastException.
			return ((Dravarel.Adk.Internal.IPlainObjHelper)parent).CreateRasterPrimitive(placeBefore, path, bottomLeft, bottomRight, topLeft, transparency);
		}

		/// <summary>
		/// Parse the given XML string to create a new <see cref="RasterPrimitive"/> object.
		/// </summary>
		/// <param name="parent">The group or p-cell in which to create the new <see cref="RasterPrimitive"/>.</param>
		/// <param name="placeBefore">Place the new <see cref="RasterPrimitive"/> directly before this one,
		///  or pass <c>null</c> to send it to the end of the items list</param>
		/// <param name="xml">String containing the XML definition of the raster primitive.</param>
		/// <returns>The newly created object.</returns>
		public static RasterPrimitive CreateXml(PlainObj parent, Primitive placeBefore, string xml)
		{
			// The xml string is passed on unchecked; only the parent is checked here.
			if ( parent == null )
				throw new ArgumentNullException("parent");

			return ((Dravarel.Adk.Internal.IPlainObjHelper)parent).CreateXmlRasterPrimitive(placeBefore, xml);
		}

		/// <summary>
		/// Copy the <see cref="RasterPrimitive"/>.
		/// </summary>
		/// <param name="parent">The group or p-cell in which to create the new <see cref="RasterPrimitive"/>.</param>
		/// <param name="placeBefore">Place the new <see cref="RasterPrimitive"/> directly before this one,
		///  or pass <c>null</c> to send it to the end of the items list.</param>
		/// <returns>The newly created object.</returns>
		public RasterPrimitive CopyTo(PlainObj parent, Primitive placeBefore)
		{
			if ( parent == null )
				throw new ArgumentNullException("parent");

			// Copying is done by the target parent's helper, so a copy can be made into any group
			// or P-cell.
			return ((Dravarel.Adk.Internal.IPlainObjHelper)parent).CreatePrimitive(this, placeBefore);
		}
	}
}
