using System;
using System.Collections.Generic;
using System.ComponentModel;

#pragma warning disable 1591 // prevent Missing XML Comment warnings

namespace Dravarel.Adk
{
	#region enums
	public enum ColorMode : byte
	{
		Color,      // the default
		/// <summary>
		/// Greyscale and Monochrome both work from luminance; Monochrome then applies a simple
		/// threshold.
		/// </summary>
		Greyscale,  // uses luminance, so not very faithful, but not all black
		Monochrome, // uses luminance, simple thresholding, all black
		// Further names used by 014.
		Grey = Greyscale,
		Mono = Monochrome
	}
	[Serializable]
	public enum AxesHandedness : int
	{
		/// <summary>
		/// The values are signed so that handedness can act directly as a sign factor.
		/// </summary>
		RightHanded = 1,
		LeftHanded  = -1,
	}

	public enum OrdinateAxis : int
	{
		X = 0,
		Y = 1,
		Z = 2
	}

	public enum SelectionMode : byte
	{
		Obj       = 0,
		Primitive = 1,
	}

	public enum DimensionUnit : int
	{
		mm       = 0,
		cm       = 1,
		Inches   = 2,
		m        = 3,
		km       = 4,
		Feet     = 5,
		FeetInch = 6,
		Imperial = 7,
		Miles    = 8,
		Ken      = 9,
		Shaku    = 10,
		Sun      = 11,
		Bu       = 12,
		NauticalMiles    = 13,
	}

	/// <include file='Doc.xml' path='Doc/PhaseStatus/Delegate[@name="PhaseStatus"]/*'/>
	[
	Description( "The accessibility of graphics in a phase." ),
	Serializable
	]
	public enum PhaseStatus : int
	{
		///<summary>Not visible nor hittable</summary>
		Invisible = 0,
		///<summary>Not hittable</summary>
		Visible   = 1,
		///<summary>Not editable</summary>
		Hittable  = 2,
		///<summary>Fully editable</summary>
		Editable  = 3,
		// Further name used by 003 for highlighted extra data.
		MARKED = Visible
	}
	public enum RasterTransparency : int
	{
		/// <summary>
		/// Alpha is -1, so it sits outside the Zero and One pair of values.
		/// </summary>
		Alpha = -1,
		Zero  = 0,
		One   = 1,
	}

	[Serializable]
	public enum FileState : byte
	{
		None  = 0,
		ReadOnly = 1,
		Owned = 2,
		// Used by 003: the layer has been deleted.
		DELETED = 3
	}

	public enum MnemonicApplicability : int
	{
		Layer     = 0,
		Ocd       = 1,
		Obj       = 2,
		Primitive = 3,
		Window    = 4,
	}

	[
		Description( "Defines the nine possible text justification points." ),
		Serializable
	]
	public enum Justification : byte
	{
		/// <summary>
		/// Values run row by row from bottom to top and left to right, so row = value / 3 and
		/// column = value % 3; TopCenter, 7, is row 2, column 1.
		/// </summary>
		BottomLeft    = 0,
		BottomCenter  = 1,
		BottomRight   = 2,
		CenterLeft    = 3,
		CenterCenter  = 4,
		CenterRight   = 5,
		TopLeft       = 6,
		TopCenter     = 7,
		TopRight      = 8,
		// Further name used by 003.
		Centre = CenterCenter
	}
	[
		Description( "Describes a text format property which can be drawn as a boolean state." ),
		Serializable
	]
	public enum TextStyleSwitch : byte // for Bold, Italic, Underline, StrikeThrough and OverLine format states.
	{
		/// <summary>
		/// Inherit is 0, so a zero-initialised style inherits every switch.
		/// </summary>
		Inherit = 0,
		No      = 1,
		Yes     = 2,
	}

	[
		Description( "Describes the alignment of a paragraph of text." ),
		Serializable
	]
	public enum ParagraphAlignment : byte
	{
		Inherit = 0,
		Left    = 1,
		Center  = 2,
		Right   = 3,
		Justify = 4,
	}

	[
		Description( "The possible text writing directions." ),
	]
	public enum TextDirection : byte
	{
		Horizontal           = 0,
		VerticalRightToLeft  = 1,
		VerticalLeftToRight  = 2
	}

	public enum RequiredAccessibility : int
	{
		Visible  = 0,
		Hittable = 1,
		Editable = 2,
		// Further name used by 008.
		AllowEditAccess = Editable
	}

	[
		Serializable
	]
	public enum RequiredFileState : byte
	{
		/// <summary>
		/// These values are ordered from weakest to strongest claim on the file.
		/// </summary>
		ReadOnly = 0,
		OwnIfPossible = 1,
		Owned = 2,
	}
	#endregion enums

	#region structs
	public struct Section
	{
		public Polyface Faces;
		public List<Polyline> Lines;
	}
	public struct ClumpClash
	{
		public ClumpPrimitive A;
		public ClumpPrimitive B;
		/// <summary>
		/// Lines means the surfaces intersect along Lines; AinB and BinA mean one clump lies wholly
		/// inside the other.
		/// </summary>
		public enum Where : int
		{
			Lines = 0,
			AinB,
			BinA,
		}
		public Where clash;
		public List<Polyline> Lines;
	}
	public struct SlicedPair
	{
		public Polyface Above;
		public Polyface Below;
	}
	#endregion structs
}
