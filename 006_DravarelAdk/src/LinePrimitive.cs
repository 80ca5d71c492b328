/*
 * Declares an abstract line primitive that belongs to a plain object. It exposes linestyle name,
 * polyline geometry and start and end marker flags, with designer attributes for property grids.
 * The static factories and CopyTo check only that the parent is non-null, then cast it to
 * IPlainObjHelper and forward the call, passing placeBefore through unchanged.
 */
using System;
using System.ComponentModel;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk
{
	[Description("Represents a MicroGDS line primitive.")]
	[DefaultProperty("Polyline")]
	public abstract class LinePrimitive : Primitive
	{
		#region Abstract Members

		/// <summary>
		/// DefaultValue only tells designers which value counts as the default; it does not
		/// initialise the property.
		/// </summary>
		[Description("The primitive linestyle name.")]
		[Category("Appearance")]
		[DefaultValue("DEFAULT")]
		public abstract string LinestyleName
		{
			get; set;
		}

		[Description("The line primitive geometry.")]
		[Category("Appearance")]
		public abstract Polyline Polyline
		{
			get; set;
		}

		[Description("Whether to draw the linestyle's end marker.")]
		[Category("Appearance")]
		[DefaultValue(true)]
		public abstract bool EndMark
		{
			get; set;
		}

		[Description("Whether to draw the linestyle's start marker.")]
		[Category("Appearance")]
		[DefaultValue(true)]
		public abstract bool StartMark
		{
			get; set;
		}

		#endregion

		#region Static Members

		/// <summary>
		/// Only parent is checked. placeBefore, polyline and linestyleName are forwarded as given,
		/// and a parent that does not implement IPlainObjHelper throws InvalidCastException.
		/// </summary>
		public static LinePrimitive Create(
			PlainObj parent,
			Primitive placeBefore,
			Polyline polyline,
			string linestyleName)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");
			return ((IPlainObjHelper)parent).CreateLinePrimitive(placeBefore, polyline, linestyleName);
		}

		/// <summary>
		/// The XML text goes straight to the helper, with no parsing or null check here.
		/// </summary>
		public static LinePrimitive CreateXml(PlainObj parent, Primitive placeBefore, string xml)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");
			return ((IPlainObjHelper)parent).CreateXmlLinePrimitive(placeBefore, xml);
		}

		public LinePrimitive CopyTo(PlainObj parent, Primitive placeBefore)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");
			// The generic CreatePrimitive receives this primitive as its source, and its result is
			// cast to LinePrimitive.
			return (LinePrimitive)((IPlainObjHelper)parent).CreatePrimitive(this, placeBefore);
		}

		#endregion
	}
}
