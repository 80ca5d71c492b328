/*
 * Models a linestyle definition as plain data: an ordered list of strokes, each a pattern, fill or
 * vertex stroke sharing colour, offset, snap flag and coordinate space. Nothing here validates or
 * draws anything; the nested types only hold values. Property initialisers set the defaults, such
 * as Drawing coordinate space, no phasing, Repeat tiling and empty pattern lists.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace Dravarel.Adk
{
	[Serializable]
	[Description("Represents the detailed definition of a MicroGDS linestyle.")]
	[DefaultProperty("Strokes")]
	public class LinestyleDefinition
	{
		#region Auxiliary Stuff

		public enum CoordinateSpace
		{
			ObjectSpace,
			Drawing,
			Output,
			V6Compatible
		}

		public enum FillRule
		{
			LoopDepth,
			LoopSense,
			Independent
		}

		/// <summary>
		/// A struct, so reading a SymbolType property returns a copy. Assignments such as
		/// stroke.VertexStart.Symbol = 'x' are rejected by the compiler; build a new value and
		/// assign the whole struct.
		/// </summary>
		public struct SymbolType
		{
			public char Symbol { get; set; }
			public double SymbolScale { get; set; }
			public string Font { get; set; }
		}

		#endregion

		#region Strokes

		/// <summary>
		/// Base type for every stroke. CoordinateSpace starts as Drawing, not the first enum member
		/// ObjectSpace, while MaySnapTo and Offset start as false and zero.
		/// </summary>
		public abstract class Stroke
		{
			public bool MaySnapTo { get; set; }
			public ColorDefinition Color { get; set; }
			public double Offset { get; set; }

			public CoordinateSpace CoordinateSpace { get; set; } = CoordinateSpace.Drawing;
		}
		#endregion

		#region PatternStrokes

		/// <summary>
		/// Lays a stroke out as start patterns, a middle sequence and end patterns. The start and
		/// end lists accept only FixedPattern items, while the middle list also accepts
		/// VariableLine and VariableGap.
		/// </summary>
		public sealed class PatternStroke : Stroke
		{
			public enum Phasing
			{
				None,
				Angle,
				Line,
				Grid,
				Vertex,
			}

			/// <summary>
			/// Empty marker bases. FixedPattern marks the items allowed in the start and end lists;
			/// VariableLine and VariableGap derive from Pattern directly and so fit only the middle
			/// list.
			/// </summary>
			public abstract class Pattern
			{
			}

			public abstract class FixedPattern : Pattern
			{
			}

			public sealed class FixedLine : FixedPattern
			{
				public double Length { get; set; }
			}

			public sealed class FixedGap : FixedPattern
			{
				public double Length { get; set; }
			}

			public sealed class Symbol : FixedPattern
			{
				public SymbolType SymbolDefinition { get; set; }
				public double Orientation { get; set; }
				public bool ToLine { get; set; }
			}

			public sealed class VariableLine : Pattern
			{
				public double Length { get; set; }
			}

			public sealed class VariableGap : Pattern
			{
				public double Length { get; set; }
			}

			public Phasing PatternPhasing { get; set; } = Phasing.None;
			public double Thickness { get; set; }
			/// <summary>
			/// The pattern lists start empty but have public setters, so a caller can replace them,
			/// including with null.
			/// </summary>
			public List<FixedPattern> StartPatterns { get; set; } = new List<FixedPattern>();
			public List<Pattern> MiddlePatterns { get; set; } = new List<Pattern>();
			public List<FixedPattern> EndPatterns { get; set; } = new List<FixedPattern>();
		}
		#endregion

		#region FillStrokes
		/// <summary>
		/// Concrete base for fills. A plain FillStroke carries only opacity and fill rule, and its
		/// subclasses add the style-specific values.
		/// </summary>
		public class FillStroke : Stroke
		{
			public bool Opaque { get; set; }
			public FillRule Rule { get; set; }
		}

		/// <summary>
		/// Grid parameters (gap, slope, shear, origin) shared by hatch, symbol and raster fills.
		/// Solid, brush and gradient fills derive from FillStroke directly and have none of these.
		/// </summary>
		public abstract class GridFillStroke : FillStroke
		{
			public double Gap { get; set; }
			public double Slope { get; set; }
			public double Shear { get; set; }
			public Point Origin { get; set; }
		}

		public sealed class HatchFillStroke : GridFillStroke
		{
			public enum FillType
			{
				HatchHorizontal,
				HatchVertical,
				HatchFDiagonal,
				HatchBDiagonal,
				HatchCross,
				HatchDiagCross,
			}

			public FillType Fill { get; set; }
			public string HatchLinestyle { get; set; }
		}

		public sealed class SolidFillStroke : FillStroke
		{
			/// <summary>
			/// Declaration order fixes the underlying values: Solid0 is 0, Solid5 is 2 and Solid100
			/// is 16. Code that casts integers must use these positions, not the digits in the
			/// names.
			/// </summary>
			public enum FillType
			{
				Solid0,
				Solid1,
				Solid5,
				Solid10,
				Solid15,
				Solid20,
				Solid25,
				Solid30,
				Solid35,
				Solid40,
				Solid45,
				Solid50,
				Solid60,
				Solid70,
				Solid80,
				Solid90,
				Solid100,
			}

			public FillType Fill { get; set; }
			public bool UseTrueTransparency { get; set; }
		}

		public sealed class BrushFillStroke : FillStroke
		{
			/// <summary>
			/// Declaration order fixes the underlying values starting at 0 for BrushBDiagonal, so
			/// inserting or reordering members changes how stored integers map.
			/// </summary>
			public enum FillType
			{
				BrushBDiagonal,
				BrushCross,
				BrushDiagCross,
				BrushFDiagonal,
				BrushHorizontal,
				BrushVertical,
				CustomBrush,
				BrushExHorizontal,
				BrushExVertical,
				BrushExFDiagonal,
				BrushExBDiagonal,
				BrushExCross,
				BrushExDiagCross,
				BrushLightVertical,
				BrushLightHorizontal,
				BrushNarrowVertical,
				BrushNarrowHorizontal,
				BrushDarkVertical,
				BrushDarkHorizontal,
				BrushDashDown,
				BrushDashUp,
				BrushDashHorizontal,
				BrushDashVertical,
				BrushConfettiSmall,
				BrushConfettiLarge,
				BrushZigzag,
				BrushWave,
				BrushBrickDiagonal,
				BrushBrickHorizontal,
				BrushWeave,
				BrushPlaid,
				BrushDvito,
				BrushDottedGrid,
				BrushDottedDiamond,
				BrushShingle,
				BrushTrellis,
				BrushSphere,
				BrushSmallGrid,
				BrushSmallChecker,
				BrushLargeChecker,
				BrushOutlineDiamond,
				BrushSolidDiamond,
			}

			public FillType Fill { get; set; }
		}

		public sealed class SymbolFillStroke : GridFillStroke
		{
			public SymbolType SymbolDefinition { get; set; }
		}

		public sealed class RasterFillStroke : GridFillStroke
		{
			public double Space { get; set; }
			public string RasterFile { get; set; }
		}

		public sealed class GradientFillStroke : FillStroke
		{
			public enum Blending
			{
				Linear,
				Bell,
				Cosine,
			}

			public enum FillType
			{
				LinearNoFit,
				RadialNoFit,
				LinearFit,
				RadialFit,
			}

			public enum Tiling
			{
				None,
				Repeat,
				MirrorRepeat
			}

			public FillType Fill { get; set; }
			public Point Point1 { get; set; }
			public Point Point2 { get; set; }
			public Blending BlendRule { get; set; }
			public double Slope { get; set; }
			public ColorDefinition Color2 { get; set; }
			/// <summary>
			/// Tiling starts as Repeat; the other enum properties of this class start at their
			/// first member, such as LinearNoFit and Linear.
			/// </summary>
			public Tiling TileRule { get; set; } = Tiling.Repeat;
		}
		#endregion

		#region  VertexStrokes

		/// <summary>
		/// Holds one SymbolType per vertex or segment position. Each starts as a default struct: a
		/// '\0' symbol, zero scale and a null font.
		/// </summary>
		public sealed class VertexStroke : Stroke
		{
			public SymbolType VertexStart { get; set; }
			public SymbolType VertexInternal { get; set; }
			public SymbolType VertexEnd { get; set; }
			public SymbolType VertexMidPoint { get; set; }
			public SymbolType SegSegStart { get; set; }
			public SymbolType SegSegEnd { get; set; }
			public SymbolType SegLineStart { get; set; }
			public SymbolType SegLineEnd { get; set; }
		}
		#endregion

		#region Non-Virtual Members

		/// <summary>
		/// The list starts empty and can be replaced through its public setter; items can be any
		/// Stroke subclass.
		/// </summary>
		public List<Stroke> Strokes { get; set; } = new List<Stroke>();

		#endregion
	}
}
