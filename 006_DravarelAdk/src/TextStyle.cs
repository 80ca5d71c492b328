using System;
using System.ComponentModel;
using System.Globalization;
using System.Text;

namespace Dravarel.Adk
{
	/// <summary>
	/// The format applied to a span of text.
	/// </summary>
	[Description("The format applied to a span of text.")]
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public struct TextStyle : IEquatable<TextStyle>
	{
		private bool isFormula;
		private string fontFace;
		/// <summary>
		/// Stored as the natural log of the size, so 0 means a size of 1 and also marks the size as
		/// not set in Modify, Resolve and Common.
		/// </summary>
		private double emSize;
		private ColorDefinition background;
		private ColorDefinition foreground;
		private TextStyleSwitch bold;
		private TextStyleSwitch italic;
		private TextStyleSwitch underline;
		private TextStyleSwitch strikeout;
		private TextStyleSwitch boxed;
		private ParagraphAlignment alignment;

		#region IEquatable implementation

		/// <summary>
		/// Calculates the hash code of this instance.
		/// </summary>
		/// <returns>The hash code.</returns>
		#pragma warning disable 809
		public override int GetHashCode() {
			// XOR of the field hashes; fields that compare equal in operator== give equal hashes.
			return isFormula.GetHashCode() ^
			       (fontFace == null ? 0 : fontFace.GetHashCode()) ^
			       emSize.GetHashCode() ^
			       background.GetHashCode() ^
			       foreground.GetHashCode() ^
			       bold.GetHashCode() ^
			       italic.GetHashCode() ^
			       underline.GetHashCode() ^
			       strikeout.GetHashCode() ^
			       boxed.GetHashCode() ^
			       alignment.GetHashCode();
		}
		#pragma warning restore 809

		/// <summary>
		/// Returns a value indicating if two objects are identical.
		/// </summary>
		/// <param name="left">The first object to compare.</param>
		/// <param name="right">The second object to compare.</param>
		/// <returns>A value indicating if both objects are identical.</returns>
		public static bool operator==(TextStyle left, TextStyle right)
		{
			return left.isFormula == right.isFormula &&
			       left.fontFace == right.fontFace &&
			       left.emSize == right.emSize &&
			       left.background == right.background &&
			       left.foreground == right.foreground &&
			       left.bold == right.bold &&
			       left.italic == right.italic &&
			       left.underline == right.underline &&
			       left.strikeout == right.strikeout &&
			       left.boxed == right.boxed &&
			       left.alignment == right.alignment;
		}

		/// <summary>
		/// Returns a value indicating if two objects are different.
		/// </summary>
		/// <param name="left">The first object to compare.</param>
		/// <param name="right">The second object to compare.</param>
		/// <returns>A value indicating if both objects are different.</returns>
		public static bool operator!=(TextStyle left, TextStyle right) {
			return !(left == right);
		}

		/// <summary>
		/// Returns a value indicating if a specified object is equal to this instance.
		/// </summary>
		/// <param name="other">The object to compare.</param>
		/// <returns>A value indicating if the specified object is equal to this instance.</returns>
		public bool Equals(TextStyle other)
		{
			return this == other;
		}

		/// <summary>
		/// Returns a value indicating if a specified object is equal to this instance.
		/// </summary>
		/// <param name="obj">The object to compare.</param>
		/// <returns>A value indicating if the specified object is equal to this instance.</returns>
		public override bool Equals(object obj)
		{
			return obj is TextStyle && this == (TextStyle)obj;
		}
		#endregion

		/// <summary>
		/// Gets or sets a value indicating if the text is part of a formula.
		/// </summary>
		[Description("True if the text is part of a formula.")]
		[Category("Behavior")]
		[DefaultValue(false)]
		public bool Formula
		{
			get { return isFormula; }
			set { isFormula = value; }
		}

		/// <summary>
		/// Gets or sets the font face or family name.
		/// </summary>
		[Description("The font face or family name.")]
		[Category("Appearance")]
		[DefaultValue("")]
		public string Face
		{
			get { return fontFace; }
			set { fontFace = value; }
		}

		/// <summary>
		/// Gets or sets the font size.
		/// </summary>
		[Description("The font size.")]
		[Category("Appearance")]
		[DefaultValue(1.0)]
		public double Size
		{
			// Size 2.0 is stored as ln 2 ≈ 0.693 and read back as exp of that.
			get { return Math.Exp(emSize); }
			set {
				// Zero or negative sizes have no logarithm, so they are rejected.
				if (value <= 0)
					throw new ArgumentOutOfRangeException();
				emSize = Math.Log(value);
			}
		}

		/// <summary>
		/// Gets or sets the background or highlight colour.
		/// </summary>
		[Description("The background or highlight colour.")]
		[Category("Appearance")]
		public ColorDefinition Background
		{
			get { return background; }
			set { background = value; }
		}

		/// <summary>
		/// Gets or sets the colour with which characters are to be drawn.
		/// </summary>
		[Description("The foreground or lettering colour.")]
		[Category("Appearance")]
		public ColorDefinition Foreground
		{
			get { return foreground; }
			set { foreground = value; }
		}

		/// <summary>
		/// Gets or sets the font weight, as bold or normal.
		/// </summary>
		[Description("The font weight, as bold or normal.")]
		[Category("Appearance")]
		[DefaultValue(TextStyleSwitch.Inherit)]
		public TextStyleSwitch Bold
		{
			get { return bold; }
			set { bold = value; }
		}

		/// <summary>
		/// Gets or sets the font style, as italic or upright.
		/// </summary>
		[Description("The font style, as italic or upright.")]
		[Category("Appearance")]
		[DefaultValue(TextStyleSwitch.Inherit)]
		public TextStyleSwitch Italic
		{
			get { return italic; }
			set { italic = value; }
		}

		/// <summary>
		/// Gets or sets the state of the underline text decoration.
		/// </summary>
		[Description("The underline text decoration state.")]
		[Category("Appearance")]
		[DefaultValue(TextStyleSwitch.Inherit)]
		public TextStyleSwitch Underline
		{
			get { return underline; }
			set { underline = value; }
		}

		/// <summary>
		/// Gets or sets the state of the line-through text decoration.
		/// </summary>
		[Description("The line-through text decoration state.")]
		[Category("Appearance")]
		[DefaultValue(TextStyleSwitch.Inherit)]
		public TextStyleSwitch Strikeout
		{
			get { return strikeout; }
			set { strikeout = value; }
		}

		/// <summary>
		/// Gets or sets a value indicating whether a box should surround the text.
		/// </summary>
		[Description("Defines whether text should be surrounded by a box.")]
		[Category("Appearance")]
		[DefaultValue(TextStyleSwitch.Inherit)]
		public TextStyleSwitch Boxed
		{
			get { return boxed; }
			set { boxed = value; }
		}

		/// <summary>
		/// Gets or sets a value to align the current paragraph within its block.
		/// </summary>
		[Description(".")]
		[Category("Appearance")]
		[DefaultValue(ParagraphAlignment.Inherit)]
		public ParagraphAlignment Alignment
		{
			get { return alignment; }
			set { alignment = value; }
		}

		/// <summary>
		/// Returns a string representation of this style.
		/// </summary>
		/// <returns>String representation of this style.</returns>
		public override string ToString()
		{
			StringBuilder result = new StringBuilder();

			result.Append(CssParagraphStyle);

			if (isFormula)
				result.Append(" Formula");

			return result.ToString();
		}
		
		/// <summary>
		/// Applies the given modifications to this style, replacing any fields set in the parameter.
		/// </summary>
		/// <param name="modifications">Modifications to this style.</param>
		public void Modify(TextStyle modifications) {
			// Formula is always copied, unlike the other fields, which are only copied when set.
			isFormula = modifications.isFormula;

			if (modifications.fontFace != null && modifications.fontFace.Length != 0)
				this.fontFace = modifications.fontFace;
			// A size of exactly 1 is stored as 0 and so cannot override another size here.
			if (modifications.emSize != 0)
				this.emSize = modifications.emSize;
			if (!modifications.background.IsUnset)
				this.background = modifications.background;
			if (!modifications.foreground.IsUnset)
				this.foreground = modifications.foreground;
			if (modifications.bold != TextStyleSwitch.Inherit)
				this.bold = modifications.bold;
			if (modifications.italic != TextStyleSwitch.Inherit)
				this.italic = modifications.italic;
			if (modifications.underline != TextStyleSwitch.Inherit)
				this.underline = modifications.underline;
			if (modifications.strikeout != TextStyleSwitch.Inherit)
				this.strikeout = modifications.strikeout;
			if (modifications.boxed != TextStyleSwitch.Inherit)
				this.boxed = modifications.boxed;
			if (modifications.alignment != ParagraphAlignment.Inherit)
				this.alignment = modifications.alignment;
		}
		
		/// <summary>
		/// Removes any properties shared by two styles.
		/// </summary>
		/// <param name="context">the second text style.</param>
		public void Reduce(TextStyle context) {
			if (context.fontFace == this.fontFace)
				this.fontFace = "";
			// Sizes are logs, so subtracting gives the ratio; for example 2.0 against a context of
			// 2.0 becomes 0, which means unset.
			this.emSize -= context.emSize;
			if (context.background == this.background)
				this.background = ColorDefinition.Unset;
			if (context.foreground == this.foreground)
				this.foreground = ColorDefinition.Unset;
			if (context.bold == this.bold)
				this.bold = TextStyleSwitch.Inherit;
			if (context.italic == this.italic)
				this.italic = TextStyleSwitch.Inherit;
			if (context.underline == this.underline)
				this.underline = TextStyleSwitch.Inherit;
			if (context.strikeout == this.strikeout)
				this.strikeout = TextStyleSwitch.Inherit;
			if (context.boxed == this.boxed)
				this.boxed = TextStyleSwitch.Inherit;
			if (context.alignment == this.alignment)
				this.alignment = ParagraphAlignment.Inherit;
		}
		
		/// <summary>
		/// Fills in missing properties of a style from another one, removing redundant information.
		/// </summary>
		/// <remarks>
		/// 
		/// The purpose of this method is so that a style may be entered with minimum code, with the default
		/// settings of the parent text style applied at display or print time. This means blank entries are sometimes
		/// not exactly equal to their default values.
		/// </remarks>
		/// <param name="context">the text style to apply.</param>
		public void Resolve(TextStyle context) {
			if (fontFace == null || fontFace.Length == 0)
				this.fontFace = context.fontFace;
			// Only a zero (unset) log size inherits; any other size is kept.
			if (emSize == 0)
				this.emSize = context.emSize;
			if (background.IsUnset)
				this.background = context.background;
			if (foreground.IsUnset)
				this.foreground = context.foreground;
			if (bold == TextStyleSwitch.Inherit)
				this.bold = context.bold;
			if (italic == TextStyleSwitch.Inherit)
				this.italic = context.italic;
			if (underline == TextStyleSwitch.Inherit)
				this.underline = context.underline;
			if (strikeout == TextStyleSwitch.Inherit)
				this.strikeout = context.strikeout;
			if (boxed == TextStyleSwitch.Inherit)
				this.boxed = context.boxed;
			if (alignment == ParagraphAlignment.Inherit)
				this.alignment = context.alignment;
		}

		internal static TextStyle Common(TextStyle a, TextStyle b) {
			// The common style never marks text as a formula.
			a.Formula = false;
			if (a.fontFace != b.fontFace)
				a.fontFace = String.Empty;
			// Differing sizes become 0, which means unset.
			if (a.emSize != b.emSize)
				a.emSize = 0;
			if (a.background != b.background)
				a.background = ColorDefinition.Unset;
			if (a.foreground != b.foreground)
				a.foreground = ColorDefinition.Unset;
			if (a.bold != b.bold)
				a.bold = TextStyleSwitch.Inherit;
			if (a.italic != b.italic)
				a.italic = TextStyleSwitch.Inherit;
			if (a.underline != b.underline)
				a.underline = TextStyleSwitch.Inherit;
			if (a.strikeout != b.strikeout)
				a.strikeout = TextStyleSwitch.Inherit;
			if (a.boxed != b.boxed)
				a.boxed = TextStyleSwitch.Inherit;
			if (a.alignment != b.alignment)
				a.alignment = ParagraphAlignment.Inherit;
			return a;
		}
		
		/// <summary>
		/// Returns a value indicating if characters with these styles can be merged.
		/// </summary>
		/// <remarks>
		/// 
		/// Use this to check if two adjacent character styles can be represented as a single span, or if they
		/// must be separated by another.
		/// </remarks>
		/// <param name="a">first style.</param>
		/// <param name="b">second style.</param>
		/// <returns>Whether the styles can be represented as a single span.</returns>
		public static bool Mergable(TextStyle a, TextStyle b) {
			// Formula text is never merged, because each formula is written out as its own
			// element.
			return !a.isFormula && !b.isFormula &&
			       a.fontFace == b.fontFace &&
			       a.emSize == b.emSize &&
			       a.background == b.background &&
			       a.foreground == b.foreground &&
			       a.bold == b.bold &&
			       a.italic == b.italic &&
			       a.underline == b.underline &&
			       a.strikeout == b.strikeout &&
			       a.boxed == b.boxed &&
			       a.alignment == b.alignment;
		}

		private static void cssColour(StringBuilder sb, ColorDefinition cd, string propertyName) {
			if (cd.IsArgb) {
				int argb = cd.Argb;
				// Splits a 0xAARRGGBB value into its byte channels.
				int a = (argb>>24) & 0xff;
				int r = (argb>>16) & 0xff;
				int g = (argb>>8) & 0xff;
				int b = (argb>>0) & 0xff;

				// CSS compliance is emphasised when using the rgba(...) form, but unfortunately most
				// browsers prefer hex still.
				sb.Append(propertyName);
				sb.AppendFormat(": #{0:x2}{1:x2}{2:x2}", r, g, b);
				// For colours that are not fully opaque, an rgba() declaration follows the hex one
				// and overrides it where it is supported.
				if (a != 255) {
					sb.AppendFormat("; {0}: rgba({1},", propertyName, r);
					sb.AppendFormat(CultureInfo.InvariantCulture, "{0},{1},{2:f3})", g, b, a / 255.0);
				}
			} else if (cd.IsIndex) {
				// Indexed colours are written as a vendor-prefixed property named after the CSS
				// property.
				sb.AppendFormat("-microgds-{0}: {1}", propertyName, cd.Index);
			}
		}

		private void cssCharacterStyle(StringBuilder result) {
			if (fontFace != null && fontFace.Length != 0) {
				if (result.Length != 0)
					result.Append("; ");
				result.Append("font-family: '");
				// The face is escaped before it is placed between quotes in the style attribute.
				result.Append(RichString.xmlString(fontFace));
				result.Append('\'');
			}
			if (emSize != 0) {
				if (result.Length != 0)
					result.Append("; ");
				// Written in em units, so the size is relative to the surrounding text.
				result.AppendFormat(CultureInfo.InvariantCulture, "font-size: {0:g}em", Size);
			}
			if (!background.IsUnset) {
				if (result.Length != 0)
					result.Append("; ");
				cssColour(result, background, "background-color");
			}
			if (!foreground.IsUnset) {
				if (result.Length != 0)
					result.Append("; ");
				cssColour(result, foreground, "color");
			}
			switch (bold) {
			case TextStyleSwitch.No:
				if (result.Length != 0)
					result.Append("; ");
				result.Append("font-weight: normal");
				break;
			case TextStyleSwitch.Yes:
				if (result.Length != 0)
					result.Append("; ");
				result.Append("font-weight: bold");
				break;
			}
			switch (italic) {
			case TextStyleSwitch.No:
				if (result.Length != 0)
					result.Append("; ");
				result.Append("font-style: normal");
				break;
			case TextStyleSwitch.Yes:
				if (result.Length != 0)
					result.Append("; ");
				result.Append("font-style: italic");
				break;
			}
			// Underline and strikeout share one text-decoration property, so they are written
			// together; both set to No gives "none".
			if (underline != TextStyleSwitch.Inherit || strikeout != TextStyleSwitch.Inherit) {
				if (result.Length != 0)
					result.Append("; ");
				result.Append("text-decoration:");
				if (underline == TextStyleSwitch.Yes || strikeout == TextStyleSwitch.Yes) {
					if (underline == TextStyleSwitch.Yes)
						result.Append(" underline");
					if (strikeout == TextStyleSwitch.Yes)
						result.Append(" line-through");
				} else {
					result.Append(" none");
				}
			}
			switch (boxed) {
			case TextStyleSwitch.No:
				if (result.Length != 0)
					result.Append("; ");
				result.Append("border: none");
				break;
			case TextStyleSwitch.Yes:
				if (result.Length != 0)
					result.Append("; ");
				result.Append("border: thin solid");
				break;
			}
		}
		
		internal string CssSpanStyle {
			get {
				StringBuilder result = new StringBuilder();
				cssCharacterStyle(result);
				return result.ToString();
			}
		}

		internal string CssParagraphStyle {
			get {
				StringBuilder result = new StringBuilder();

				// Paragraph alignment comes first, and the character styles follow with "; "
				// separators because result is no longer empty.
				if (alignment != ParagraphAlignment.Inherit) {
					result.Append("text-align: ");
					switch (alignment) {
					case ParagraphAlignment.Left:    result.Append("left"); break;
					case ParagraphAlignment.Center:  result.Append("center"); break;
					case ParagraphAlignment.Right:   result.Append("right"); break;
					case ParagraphAlignment.Justify: result.Append("justify"); break;
					}
				}

				cssCharacterStyle(result);
				return result.ToString();
			}
		}

		internal string HtmlSpan(string text) {
			string style = this.CssSpanStyle;
			
			if (isFormula) {
				// Formula spans are self-closing, with the text carried in the mgds:fn attribute
				// instead of the element body.
				if (style.Length != 0)
					return "<span style=\"" + style + "\" mgds:fn=\"" + text + "\"/>";
				else
					return "<span mgds:fn=\"" + text + "\"/>";
			} else {
				if (style.Length != 0)
					return "<span style=\"" + style + "\">" + text + "</span>";
				else
					return text;
			}
		}

		internal string HtmlParagraph(string text) {
			string style = this.CssParagraphStyle;

			if (isFormula) {
				if (style.Length != 0)
					return "<p style=\"" + style + "\" mgds:fn=\"" + text + "\"/>";
				else
					return "<p mgds:fn=\"" + text + "\"/>";
			} else {
				if (style.Length != 0)
					return "<p style=\"" + style + "\">" + text + "</p>";
				else
					return "<p>" + text + "</p>";
			}
		}
	}
}
