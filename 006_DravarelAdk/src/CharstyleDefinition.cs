/*
 * Describes how a character style looks: its size, character and line spacing, margins, font name,
 * fraction handling, colour and outline. The abstract base holds the shared properties.
 * CVCharstyle only seeds a font name, and TTCharstyle adds weight, pitch, family, character set
 * and style flags. Charstyle.Create hands such an object to a new charstyle through its Definition
 * setter.
 */
using System;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;

namespace Dravarel.Adk
{
	/// <summary>
	/// Represents the detailed definition of a MicroGDS charstyle.
	/// </summary>
	[SuppressMessage("Microsoft.Design", "CA1034:NestedTypesShouldNotBeVisible")]
	[Serializable]
	[Description("Represents the detailed definition of a MicroGDS charstyle.")]
	[DefaultProperty("FontName")]
	public abstract class CharstyleDefinition
	{
		/// <summary />
		[SuppressMessage("Microsoft.Performance", "CA1815:OverrideEqualsAndOperatorEqualsOnValueTypes",
			Justification="Not a value type.")]
		public struct CharstyleOutline
		{
			/// <summary />
			public OutlineType Outline { get; set; }
		
			/// <summary />
			public string Linestyle { get; set; }
		}
	
		/// <summary />
		public enum FractionType
		{
			/// <summary />
			Ignore = 0,
			
			/// <summary />
			Slashed = 1,
		}
	
		/// <summary />
		public enum OutlineType
		{
			/// <summary />
			None = 0,
		
			/// <summary />
			Outer = 1,
		
			/// <summary />
			Inner = 2,
		
			/// <summary />
			TextLines = 3,
		}
	
		/// <summary />
		public double Height {get; set;} = 5.0;
		/// <summary />
		public double Width {get; set;}
		/// <summary />
		public string FontName {get; set;}
		/// <summary />
		public double CharSpacing {get; set;}
		/// <summary />
		public double LineSpacing {get; set;}
		/// <summary />
		public double TopMargin {get; set;}
		/// <summary />
		public double BottomMargin {get; set;}
		/// <summary />
		public double LeftMargin {get; set;}
		/// <summary />
		public double RightMargin {get; set;}
		/// <summary />
		public FractionType FractionStyle {get; set;}
		/// <summary />
		public ColorDefinition Color {get; set;}
        /// <summary />
        public CharstyleOutline Outline {get; set;}

        /// <summary>
        /// Protected, so instances come only from subclasses. It sets nothing itself, so Height
        /// starts at 5.0 from its initializer, the other numbers at zero and the strings at null.
        /// Color starts as the default ColorDefinition, whose flags are both false, so its IsUnset
        /// is true.
        /// </summary>
        protected CharstyleDefinition() {}
	}

    /// <summary />
    public class CVCharstyle : CharstyleDefinition
    {
        /// <summary>
        /// The base constructor runs first, then FontName is replaced with "DEFAULT". TTCharstyle
        /// sets no font name, so its FontName stays null until assigned.
        /// </summary>
        public CVCharstyle()
        {
            FontName = "DEFAULT";
        }
    }

    /// <summary />
    public class TTCharstyle : CharstyleDefinition
    {
        /// <summary />
        public TTCharstyle() {}

        /// <summary />
        public enum FontWeight {
            /// <summary>
            /// Zero stands for no preference. The named weights then rise in steps of 100, from
            /// Thin at 100 to Heavy at 900.
            /// </summary>
            DontCare = 0,
            Thin = 100,
            ExtraLight = 200,
            Light = 300,
            Normal = 400,
            Medium = 500,
            SemiBold = 600,
            Bold = 700,
            ExtraBold = 800,
            Heavy = 900,
        }
    
        /// <summary />
        public enum FontPitch {
            Default = 0,
            Fixed = 1,
            Variable = 2,
        }
    
        /// <summary />
        public enum FontFamily {
            /// <summary>
            /// Every member except DontCare is a multiple of 16, so its low four bits are zero. A
            /// FontPitch value, which is at most 2, therefore fits beside it without overlapping.
            /// </summary>
            DontCare = 0,
            Roman = 16,
            Swiss = 32,
            Modern = 48,
            Script = 64,
            Decorative = 80,
        }

        /// <summary />
        public FontWeight    Weight     {get; set;}
        /// <summary />
        public bool        Underline        {get; set;}
        /// <summary />
        public bool        StrikeOut        {get; set;}
        /// <summary />
        public bool        Italic            {get; set;}
        /// <summary />
        public FontPitch    Pitch     {get; set;}
        /// <summary />
        public FontFamily    Family   {get; set;}
        /// <summary />
        public byte    CharSet {get; set;}
        /// <summary />
        public string   USEnglishFontName {get; set;}
    }
}
