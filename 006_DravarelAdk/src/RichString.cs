using System;
using System.ComponentModel;							// Provides attributing information to control consumption of RichString component by graphical designers
using System.Drawing;								// Provides color definitions
using System.Collections;							// Provides arraylist and specialized string collection classes
using System.Globalization;							// Provides culture information for use by character unicode category functions
using System.IO;									// Provides text reader specializations
using System.Text;									// Provides stringBuilder reference
using System.Xml;									// Provides XMLTextReader, XMLException

namespace Dravarel.Adk 
{
	/// <summary>Specifies the type of formatted string that is present in a text element</summary>
	[Serializable(), Description("Formatted text for use in a text primitive"), DefaultProperty("Spans"), TypeConverter(typeof(ExpandableObjectConverter))]
	public class RichString {

		internal enum FormatPart {
			Boxed = 0,					// Optional regions of different foreground and background colors call historically "boxed" text
			Background = 1,				// Color behind the text-glyphs
			Foreground = 2,				// Color of the text-glyphs
			Size = 3,					// Size of the type-head used to render the glyphs
			Family = 4,					// Stylistic collections of glyph shapes
			Bold = 5,					// Second order stylizing of the glyph shapes
			Italic = 6,					// Second order stylizing of the glyph shapes
			Underline = 7,				// Text adornment
			Strikeout = 8				// Text adornment
		}

		static bool PartEqual(TextStyle a, TextStyle b, FormatPart part) {
			switch(part) {

				case FormatPart.Boxed: return a.Boxed == b.Boxed;
				case FormatPart.Background: return a.Background == b.Background;
				case FormatPart.Foreground: return a.Foreground == b.Foreground;
				case FormatPart.Size: return a.Size == b.Size;
				case FormatPart.Family: return a.Face == b.Face;
				case FormatPart.Bold: return a.Bold == b.Bold;
				case FormatPart.Italic: return a.Italic == b.Italic;
				case FormatPart.Underline: return a.Underline == b.Underline;
				case FormatPart.Strikeout: return a.Strikeout == b.Strikeout;

				default: return false;
			}
		}

		static bool PartInherits(TextStyle f, FormatPart part) {
			switch(part) {

				case FormatPart.Boxed: return f.Boxed == TextStyleSwitch.Inherit;
				case FormatPart.Background: return f.Background == ColorDefinition.Unset;
				case FormatPart.Foreground: return f.Foreground == ColorDefinition.Unset;
				case FormatPart.Size: return f.Size == 1;
				case FormatPart.Family: return f.Face == null || f.Face.Length == 0;
				case FormatPart.Bold: return f.Bold == TextStyleSwitch.Inherit;
				case FormatPart.Italic: return f.Italic == TextStyleSwitch.Inherit;
				case FormatPart.Underline: return f.Underline == TextStyleSwitch.Inherit;
				case FormatPart.Strikeout: return f.Strikeout == TextStyleSwitch.Inherit;
				
				default: return false;
			}
		}

		static void MakePartInherit(ref TextStyle f, FormatPart part) {
			switch(part) {

				case FormatPart.Boxed: f.Boxed = TextStyleSwitch.Inherit; break;
				case FormatPart.Background: f.Background = ColorDefinition.Unset; break;
				case FormatPart.Foreground: f.Foreground = ColorDefinition.Unset; break;
				case FormatPart.Size: f.Size = 1; break;
				case FormatPart.Family: f.Face = ""; break;
				case FormatPart.Bold: f.Bold = TextStyleSwitch.Inherit; break;
				case FormatPart.Italic: f.Italic = TextStyleSwitch.Inherit; break;
				case FormatPart.Underline: f.Underline = TextStyleSwitch.Inherit; break;
				case FormatPart.Strikeout: f.Strikeout = TextStyleSwitch.Inherit; break;
			}
		}

		static RichSpan paragraph(RichSpan[] spans, int count, FormatPart depth) {
			if(count == 1)
				return spans[0];

			ParagraphAlignment alignment = spans[count - 1].Format.Alignment;
			RichSpan[] divided = new RichSpan[count];
			int t = 0;
			RichSpan[] chunk = new RichSpan[count];				// pessimistic allocation (no runs)
			int n = 0;											// number of spans in current run
			TextStyle previous = spans[0].Format;				// style context for all spans
			previous.Alignment = ParagraphAlignment.Inherit;
			previous.Formula = false;

			for(int i = 0; i < count; ++i) {
				TextStyle current = spans[i].Format;
				current.Alignment = ParagraphAlignment.Inherit;	// no paragraph definition
				TextStyle stripped = current;
				RichString.MakePartInherit(ref stripped, depth);// strip context's depth boundary parts
				if(PartEqual(current, previous, depth)) {       // same style, append to run
					chunk[n++] = new RichSpan(stripped, spans[i].Text);
					previous = TextStyle.Common(previous, current);
				} else {										// style changed...
					if(n != 0) {								// if non-empty run divide beneath depth
						for(int j = 0; j < n; ++j) {
							TextStyle f = chunk[j].Format;
							f.Reduce(previous);
							chunk[j] = new RichSpan(f, chunk[j].Text);
						}
						RichSpan span = RichString.paragraph(chunk, n, (FormatPart) ((int) depth + 1));
						divided[t++] = new RichSpan(previous, span.Format.HtmlSpan(span.Text));
					}
					chunk[0] = new RichSpan(stripped, spans[i].Text);
					n = 1;
					previous = current;
					previous.Formula = false;
				}
			}
			if(n != 0) {										// if non-empty run divide beneath depth
				for(int j = 0; j < n; ++j) {
					TextStyle f = chunk[j].Format;
					f.Reduce(previous);
					chunk[j] = new RichSpan(f, chunk[j].Text);
				}
				RichSpan span = RichString.paragraph(chunk, n, (FormatPart) ((int) depth + 1));
				divided[t++] = new RichSpan(previous, span.Format.HtmlSpan(span.Text));
			}
			if(t == 1)
				return divided[0];

			TextStyle context = new TextStyle();				// blank style

			int longestParts = 0;								// longest spans with same parts as context
			for(int i = 0; i < t; ++i) {
				if(RichString.PartInherits(divided[i].Format, depth)) {
					context = divided[i].Format;
					context.Formula = false;
					longestParts = divided[i].Text.Length;
				}
			}
			if(longestParts == 0) {								// if context undefined by above...
				for(int i = 0; i < t; ++i) {					// use longest span in context scope
					int n2 = divided[i].Text.Length;
					if(n2 > longestParts) {
						context = divided[i].Format;
						context.Formula = false;
						longestParts = n2;
					}
				}
			}
			for(int i = 0; i < t; ++i) {						// strip parts from spans which match context
				TextStyle f = divided[i].Format;
				for(FormatPart part = depth + 1; part <= FormatPart.Strikeout; ++part) {
					if(RichString.PartInherits(f, part))
						RichString.MakePartInherit(ref context, part);
				}
			}

			StringBuilder content = new StringBuilder();		// concatenate substyled spans
			for(int i = 0; i < t; ++i) {
				TextStyle f = divided[i].Format;
				f.Reduce(context);
				content.Append(f.HtmlSpan(divided[i].Text));
			}
			context.Alignment = alignment;						// merge paragraph styles up the root
			return new RichSpan(context, content.ToString());	// create divider from next level
		}

		/// <summary>Constructs a new RichString from a set of spans</summary>
		/// <param name="spans">The set of spans for the rich string</param>
		public RichString(RichSpan[] spans) {
			if(null == spans)
				throw new ArgumentNullException("spans");

			int n = spans.Length;
			switch(n) {

				case 0:						// ensure spans collection, but no spans to avoid ambiguous new line declaration...
					this.spans = new ArrayList(1);
					this.spans.Add(new RichSpan(new TextStyle(), String.Empty));
					break;

				case 1:						// no need to group identical formats...
					this.spans = new ArrayList(1);
					this.spans.Add(spans[0]);
					break;

				default:					// group text spans where possible...
					this.spans = new ArrayList(spans.Length);
					TextStyle f = (null != spans[0]) ? spans[0].Format : new TextStyle();
					StringBuilder text = new StringBuilder();
					foreach(RichSpan span in spans) {
						if(null != span && span.Text.Length != 0) {
							if(!TextStyle.Mergable(span.Format, f) && text.Length != 0) {
								this.spans.Add(new RichSpan(f, text.ToString()));
								text.Length = 0;
							}
							f = span.Format;
							text.Append(span.Text);
						}
					}
					this.spans.Add(new RichSpan(f, text.ToString()));
					break;
			}
		}
		/// <summary>Constructs a new RichString containing a single span</summary>
		/// <param name="span">Span used to initialize string</param>
		public RichString(RichSpan span) {
			spans = new ArrayList(1);
			spans.Add(span);
		}
		/// <summary>Constructs a new RichString from the specified plain string</summary>
		/// <param name="plainText">Text used to intialize string</param>
		public RichString(string plainText) {
			RichSpan s = new RichSpan(new TextStyle(), plainText);
			spans = new ArrayList(1);
			spans.Add(s);
		}

		/// <summary>Gets the number of text elements in this instance</summary>
		[Category("Data"), Description("The number of characters in this formatted string")]
		public int Length {
			get {
				int n = 0;
				
				foreach(RichSpan s in this.spans) {
					TextStyle f = s.Format;
					if(f.Formula)
						 ++n;
					else
						 n += s.Text.Length;
				}
				return n;
			}
		}

		/// <summary>Retrieves a portion of the content contained in this string</summary>
		/// <param name="startIndex">Element index of first element to copy</param>
		/// <returns>Newly allocated formatted string</returns>
		[Category("Data"), Description("Extracts the span (formatted content) starting at the specified position")]
		public RichSpan this[int startIndex] {
			get { 
				int n = 0;
				
				foreach(RichSpan s in this.spans) {
					TextStyle f = s.Format;
					if(f.Formula) {
						if(n == startIndex)
							return s;
						++n;
					} else {
						if(n <= startIndex && n + s.Text.Length > startIndex)
							return new RichSpan(s.Format, s.Text.Substring(startIndex - n));
						n += s.Text.Length;
					}
				}
				return new RichSpan(new TextStyle(), String.Empty);
			}
		}

		/// <summary>Gets the formatted text spans in this instance</summary>
		[Category("Data"), Description("The formatted string's spans")]
		public TextSpanCollection Spans {
			get { return new TextSpanCollection(this.spans); }
		}

		/// <summary>Gets the plain text of this instance, with formulas shown as object replacement characters</summary>
		public string Text {
			get {
				StringBuilder text = new StringBuilder();
				foreach(RichSpan s in this.spans) {
					if(s.Format.Formula)
						text.Append(RichString.ObjectReplacementCharacter);
					else
						text.Append(s.Text);
				}
				return text.ToString();
			}
		}

		/// <summary>Represents a sequence of text spans</summary>
		[Description("Represents a sequence of text spans"), DefaultProperty("Item"), TypeConverter(typeof(CollectionConverter))]
		public class TextSpanCollection : ICollection {

			ArrayList spans;

			internal TextSpanCollection(ArrayList spans) { this.spans = spans; }

			/// <summary>Gets the text span at the given position</summary>
			[Category("Format"), Description("The text span at the specified index")]
			public RichSpan this[int index] { get { return (RichSpan) this.spans[index]; } }

			/// <returns>Whether this collection is necessarily synchronized</returns>
			public bool IsSynchronized { get { return this.spans.IsSynchronized; } } 

			/// <summary>Gets the number of spans in this collection</summary>
			[Category("Format"), Description("The number of spans contained in this collection")]
			public int Count { get { return this.spans.Count; } }

			/// <summary>Copies the spans to an array</summary>
			public void CopyTo(Array array, int index) { this.spans.CopyTo(array, index); }

			/// <returns>An object that can be used to synchronized use of this instance</returns>
			public object SyncRoot { get { return this.spans.SyncRoot; } }

			/// <returns>An enumerator that may be used to retrieve spans in this collection</returns>
			public IEnumerator GetEnumerator() { return this.spans.GetEnumerator(); }
		}

		/// <summary>Builds a new string by copying the contents of this string and adding spans at a specified position</summary>
		/// <param name="startIndex">Position in this string used as insertion point</param>
		/// <param name="toInsert">String to add to this string</param>
		/// <returns>Newly allocated string containing concatenated results</returns>
		public RichString Insert(int startIndex, RichString toInsert) {
			if(null == toInsert) 
				throw new ArgumentNullException("toInsert");
			if(startIndex < 0)
				throw new ArgumentOutOfRangeException("startIndex");
			if(this.IsEmpty())
				return toInsert;

			RichSpan[] concatenated = new RichSpan[this.spans.Count + toInsert.spans.Count + 1];
			int fill = 0;
			int position = 0;
			foreach(RichSpan current in this.spans) {
				int newPosition = position + (current.Format.Formula ? 1 : current.Text.Length);
				if(startIndex >= position && startIndex < newPosition) {					
					if(!current.Format.Formula)
						concatenated[fill++] = new RichSpan(current.Format, current.Text.Substring(0, startIndex - position));
					foreach(RichSpan inserted in toInsert.spans)
						concatenated[fill++] = inserted;
					concatenated[fill++] = (current.Format.Formula) ? current : new RichSpan(current.Format, current.Text.Substring(startIndex - position));
				} else
					concatenated[fill++] = current;

				position = newPosition;
			}
			if(startIndex >= position) {
				if(startIndex > position)
					throw new ArgumentOutOfRangeException("startIndex");

				foreach(RichSpan inserted in toInsert.spans)
					concatenated[fill++] = inserted;
			}
			return new RichString(concatenated);
		}

		/// <summary>Builds a new formatted string by copying the contents of this string and adding a formatted formula span at a specified position</summary>
		/// <param name="startIndex">Position in this string used as insertion point</param>
		/// <param name="toInsert">String to add to this string</param>
		/// <returns>Newly allocated string containing concatenated results</returns>
		public RichString Insert(int startIndex, RichSpan toInsert) {
			if(null == toInsert) 
				throw new ArgumentNullException("toInsert");
			if(startIndex < 0)
				throw new ArgumentOutOfRangeException("startIndex");
			if(this.IsEmpty())
				return new RichString(toInsert);

			RichSpan[] concatenated = new RichSpan[this.spans.Count + 2];
			int fill = 0;
			int position = 0;
			foreach(RichSpan current in this.spans) {
				int newPosition = position + (current.Format.Formula ? 1 : current.Text.Length);
				if(startIndex >= position && startIndex < newPosition) {					
					if(!current.Format.Formula)
						concatenated[fill++] = new RichSpan(current.Format, current.Text.Substring(0, startIndex - position));
					concatenated[fill++] = toInsert;
					concatenated[fill++] = (current.Format.Formula) ? current : new RichSpan(current.Format, current.Text.Substring(startIndex - position));
				} else
					concatenated[fill++] = current;

				position = newPosition;
			}
			if(startIndex >= position) {
				if(startIndex > position)
					throw new ArgumentOutOfRangeException("startIndex");

				concatenated[fill++] = toInsert;
			}
			return new RichString(concatenated);
		}

		/// <summary>Builds a new string by copying the contents of this string minus a substring</summary>
		/// <param name="startIndex">Position in this string used as removal start</param>
		/// <param name="count">Number of characters to remove from this string</param>
		/// <returns>Newly allocated string containing truncated results</returns>
		public RichString Remove(int startIndex, int count) {
			if(startIndex < 0)
				throw new ArgumentOutOfRangeException("startIndex");
			if(count < 0)
				throw new ArgumentOutOfRangeException("count");

			RichSpan[] spans = new RichSpan[this.spans.Count + 1];
			int n = 0;
			int position = 0;
			foreach(RichSpan s in this.spans) {
				if(s.Format.Formula) {
					if(startIndex + count <= position || startIndex > position)
						spans[n++] = s;
					++position;					
				} else {
					int length = s.Text.Length;
					if(startIndex > position) {
						if(startIndex >= position + length)
							spans[n++] = s;
						else
							spans[n++] = new RichSpan(s.Format, s.Text.Substring(0, startIndex - position));
					}
					if(startIndex + count < position)
						spans[n++] = s;
					else if(startIndex + count < position + length)
						spans[n++] = new RichSpan(s.Format, s.Text.Substring(startIndex + count - position));

					position += length;
				}
			}
			if(startIndex + count > position)
				throw new ArgumentOutOfRangeException("startIndex + count");
			return new RichString(spans);
		}

		/// <summary>Retrieves a portion of the content contained in this string</summary>
		/// <param name="startIndex">Position in this string to start copy</param>
		/// <returns>Newly allocated formatted string</returns>
		public RichString Substring(int startIndex) {
			if(startIndex < 0)
				throw new ArgumentOutOfRangeException("startIndex");
			int resultCount = 0;
			int position = 0;
			foreach(RichSpan s in this.spans) {
				int length = s.Format.Formula ? 1 : s.Text.Length;
				if(startIndex < position + length)
					++resultCount;
				position += length;
			}
			RichSpan[] result = new RichSpan[resultCount];
			int fill = 0;
			position = 0;
			foreach(RichSpan s in this.spans) {
				if(s.Format.Formula) {
					if(startIndex <= position)
						result[fill++] = s;
					++position;
				} else {
					int newPosition = position + s.Text.Length;
					if(startIndex <= position && startIndex < newPosition)
						result[fill++] = s;
					else if(startIndex < newPosition)
						result[fill++] = new RichSpan(s.Format, s.Text.Substring(startIndex - position));
					position = newPosition;
				}
			}
			if(startIndex > position)
				throw new ArgumentOutOfRangeException("startIndex");
			return new RichString(result);
		}

		/// <summary>Retrieves a portion of the content contained in this string</summary>
		/// <param name="startIndex">Position in this string to start copy</param>
		/// <param name="count">The number of characters to include in the copy</param>
		/// <returns>Newly allocated formatted string</returns>
		public RichString Substring(int startIndex, int count) {
			if(startIndex < 0)
				throw new ArgumentOutOfRangeException("startIndex");
			if(count < 0)
				throw new ArgumentOutOfRangeException("count");

			int resultCount = 0;
			int position = 0;
			foreach(RichSpan s in this.spans) {
				int length = s.Format.Formula ? 1 : s.Text.Length;
				if(startIndex < position + length && startIndex + count > position)
					++resultCount;

				position += length;
			}
			if(startIndex + count > position)
				throw new ArgumentOutOfRangeException("startIndex + count");

			RichSpan[] result = new RichSpan[resultCount];
			int fill = 0;
			position = 0;
			foreach(RichSpan s in this.spans) {
				if(s.Format.Formula) {
					if(startIndex <= position && startIndex + count > position)
						result[fill++] = s;
					
					++position;
				} else {
					if(startIndex <= position && startIndex + count >= position + s.Text.Length && s.Text.Length != 0)
						result[fill++] = s;
					else if(startIndex < position + s.Text.Length && startIndex + count > position) {
						int n0 = Math.Max(startIndex, position);
						int n1 = Math.Min(startIndex + count, position + s.Text.Length);
						result[fill++] = new RichSpan(s.Format, s.Text.Substring(n0 - position, n1 - n0));
					}
					position += s.Text.Length;
				}
			}
			return new RichString(result);
		}

		/// <summary>Replaces the style attributes of theentire string with those specified</summary>
		/// <param name="replacement">Text style used to override spans in this string</param>
		/// <returns>Newly allocated formatted string</returns>
		public RichString Assign(TextStyle replacement) {
			RichSpan[] result = new RichSpan[this.spans.Count];
			for(int i = 0; i < this.spans.Count; ++i) {
				RichSpan span = (RichSpan) this.spans[i];
				replacement.Formula = span.Format.Formula;
				result[i] = new RichSpan(replacement, span.Text);
			}
			return new RichString(result);
		}

		/// <summary>Builds a new string by copying the contents of this string and adding formatting overrides in the specified style</summary>
		/// <param name="modifications">Style overrides applied to each span</param>
		/// <returns>Newly allocated formatted string containing concatenated results</returns>
		public RichString Modify(TextStyle modifications) {
			RichSpan[] modified = new RichSpan[this.spans.Count];
			for(int i = 0; i < this.spans.Count; ++i) {
				RichSpan span = (RichSpan) this.spans[i];
				TextStyle format = span.Format;
				format.Modify(modifications);
				modified[i] = new RichSpan(format, span.Text);
			}
			return new RichString(modified);
		}

		/// <summary>Produces a revised string in which spans are simplified by levels given in a context</summary>
		/// <param name="context">Level of syntax inherited from higher level styles</param>
		public RichString Reduce(TextStyle context) {
			RichSpan[] spans = new RichSpan[this.spans.Count];
			for(int i = 0; i < this.spans.Count; ++i) {
				RichSpan s = (RichSpan) this.spans[i];
				TextStyle f = s.Format;
				f.Reduce(context);
				spans[i] = new RichSpan(f, s.Text);
			}
			return new RichString(spans);
		}

		/// <summary>Produces a revised string in which spans are defined at every level given in a context</summary>
		/// <param name="context">Level of syntax inherited from higher level styles</param>
		public RichString Resolve(TextStyle context) {
			RichSpan[] spans = new RichSpan[this.spans.Count];
			for(int i = 0; i < this.spans.Count; ++i) {
				RichSpan s = (RichSpan) this.spans[i];
				TextStyle f = s.Format;
				f.Resolve(context);
				spans[i] = new RichSpan(f, s.Text);
			}
			return new RichString(spans);
		}

		/// <returns>Xhtml source equal to the content and formatting of this instance</returns>
		public override string ToString() { return this.Xhtml(); }

		/// <summary>Gets a character used as a line separator</summary>
		public static readonly char LineSeparator = (char) 0x2028;

		/// <summary>Gets a character used as a paragraph separator</summary>
		public static readonly char ParagraphSeparator = (char) 0x2029;

		/// <summary>Gets a character used in place of formulas in RichString contents</summary>
		public static readonly char ObjectReplacementCharacter = (char) 0xFFFC;

		/// <returns>True if the contents of this instance are equal to an empty string</returns>
		bool IsEmpty() { 
			switch(this.spans.Count) {
				case 0:  return true;
				case 1:  return ((RichSpan)this.spans[0]).Text.Length == 0;
				default: return false;
			}
		}

		// Translate a subset of Css declarations to a RichSpan object attributes
		class Css {
			public static bool isWhitespace(char c) {
				switch(c) {
					case '\t': case '\n':
					case '\u000C': case '\r':
					case ' ': return true;
					default: return false;
				}
			}
			static bool isNmstart(char c) {
				return c == '_' || c >= 'a' && c <= 'z' || c >= 'A' && c <= 'Z';
			}
			static bool isNmchar(char c) {
				return c == '_' || c >= 'a' && c <= 'z' || c >= 'A' && c <= 'Z' || c >= '0' && c <= '9' || c == '-';
			}
			static int eatWhitespace(string s, int b, int e) {
				while(b != e && isWhitespace(s[b]))
					++b;
				return b;
			}
			static int eatIdent(string s, int b, int e) {
				if(b != e && s[b] == '-')
					++b;
				if(b != e && isNmstart(s[b]))
					++b;
				while(b != e && isNmchar(s[b]))
					++b;
				return b;
			}
			static int eatInteger(string s, int b, int e) {
				if(b != e && (s[b] == '-' || s[b] == '+'))
					++b;
				while(b != e && s[b] >= '0' && s[b] <= '9')
					++b;
				return b;
			}
			static int eatNumber(string s, int b, int e) {
				if(b != e && (s[b] == '-' || s[b] == '+'))
					++b;
				while(b != e && s[b] >= '0' && s[b] <= '9')
					++b;
				if(b != e && s[b] == '.') {
					int i = b + 1;
					if(i != e && s[i] >= '0' && s[i] <= '9') {
						++i;
						while(i != e && s[i] >= '0' && s[i] <= '9')
							++i;
						b = i;
					}
				}
				return b;
			}
			static bool isHexadecimal(char c) {
				return c >= '0' && c <= '9' || c >= 'a' && c <= 'f' || c >= 'A' && c <= 'F';
			}
			static int eatHexadecimal(string s, int b, int e) {
				while(b != e && isHexadecimal(s[b]))
					++b;
				return b;
			}
			static int findSemicolon(char semicolon, string s, int b, int e) {
				int state = 0;
				while(b != e) {
					char c = s[b];
					switch(state) {
						case 0:		if(c == semicolon)				return b;
									else if(c == '\\')				state = 1;
									else if(c =='\"') 				state = 2;
									else if(c =='\'')				state = 4;
									break;
						case 1:		state = 0;															break;
						case 2:		if(c ==	'\\')					state = 3;
									else if(c == '\"')				state = 0;
									break;
						case 3:															state = 2;		break;
						case 4:		if(c ==	'\\')					state = 5;
									else if(c == '\'')				state = 0;
									break;
						case 5: 	state = 4;															break;
					}
					++b;
				}
				return b;
			}
			static double parse255(string s, ref int b, int e) {
				b = eatWhitespace(s, b, e);
				int i = eatInteger(s, b, e);
				if(i != b) {
					double d = double.Parse(s.Substring(b, i - b), NumberStyles.AllowLeadingSign);
					if(i != e && s[i] == '%') {
						b = eatWhitespace(s, i + 1, e);
						return d * 2.55;
					} else {
						b = eatWhitespace(s, i, e);
						return d;
					}
				}
				return 0;
			}
			static double bound(double low, double d, double high) {
				if(d < low)
					return low;
				else if(d > high)
					return high;
				else
					return d;
			}
			static void parseColor(string s, int valueBegin, int valueEnd, ref ColorDefinition result) {
				if(valueBegin == valueEnd)
					return;

				if(s[valueBegin] == '#') {
					int n1 = Css.eatHexadecimal(s, valueBegin + 1, valueEnd);
					int n2 = Css.eatWhitespace(s, n1, valueEnd);
					if(n2 == valueEnd) {
						string hex = s.Substring(valueBegin + 1, n1 - valueBegin - 1);
						int argb = int.Parse(hex, NumberStyles.AllowHexSpecifier);
						if(hex.Length == 3) {
							result = ColorDefinition.FromArgb(unchecked((int) 0xff000000) | (argb & 0xf00) << 12 | (argb & 0xf00) << 8 | 
														    (argb & 0xf0) << 8 | (argb & 0xf0) << 4 | (argb & 0xf) << 4 | (argb & 0xf));
							return;
						} else if(hex.Length == 6) {
							result = ColorDefinition.FromArgb(unchecked((int) 0xff000000) | argb);
							return;
						}
					}
				} else {
					int n1 = Css.eatIdent(s, valueBegin, valueEnd);
					string ident = s.Substring(valueBegin, n1 - valueBegin).ToLower(CultureInfo.InvariantCulture);
					if(ident == "rgb") {
						if(n1 != valueEnd && s[n1] == '(') {
							int n2 = n1 + 1;
							double r = Css.parse255(s, ref n2, valueEnd);
							if(n2 != valueEnd && s[n2] == ',') {
								++n2;
								double g = Css.parse255(s, ref n2, valueEnd);
								if(n2 != valueEnd && s[n2] == ',') {
									++n2;
									double b = Css.parse255(s, ref n2, valueEnd);
									if(n2 != valueEnd && s[n2] == ')' && Css.eatWhitespace(s, n2 + 1, valueEnd) == valueEnd) {
										result = ColorDefinition.FromArgb(unchecked((int) 0xff000000) | 
																	     ((int) (Css.bound(0, r, 0xff) + 0.5) << 16) |
	   																     ((int) (Css.bound(0, g, 0xff) + 0.5) << 8) |
		   													  			  (int) (Css.bound(0, b, 0xff) + 0.5));
										return;
									}
								}
							}
						}
					} else if(ident == "rgba") {
						if(n1 != valueEnd && s[n1] == '(') {
							int n2 = n1 + 1;
							double r = Css.parse255(s, ref n2, valueEnd);
							if(n2 != valueEnd && s[n2] == ',') {
								++n2;
								double g = Css.parse255(s, ref n2, valueEnd);
								if(n2 != valueEnd && s[n2] == ',') {
									++n2;
									double b = Css.parse255(s, ref n2, valueEnd);
									if(n2 != valueEnd && s[n2] == ',') {
										++n2;
										int n3 = Css.eatNumber(s, n2, valueEnd);
										if(n3 != n2) {
											double a = double.Parse(s.Substring(n2, n3 - n2), NumberStyles.AllowLeadingSign | NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture);
											n2 = Css.eatWhitespace(s, n3, valueEnd);
											if(n2 != valueEnd && s[n2] == ')' && Css.eatWhitespace(s, n2 + 1, valueEnd) == valueEnd) {
												int alpha = (int)(255 * Css.bound(0, a, 1) + 0.5);
												result = ColorDefinition.FromArgb((alpha << 24) | 
													((int) (Css.bound(0, r, 0xff) + 0.5) << 16) |
													((int) (Css.bound(0, g, 0xff) + 0.5) << 8) |
													 (int) (Css.bound(0, b, 0xff) + 0.5));
												return;
											}
										}
									}
								}
							}
						}
					} else {
						int n2 = Css.eatWhitespace(s, n1, valueEnd);
						if(n2 == valueEnd) {
							switch(ident) {
								case "aqua":		result = ColorDefinition.FromArgb(unchecked((int) 0xff00ffff));	return;
								case "black":		result = ColorDefinition.FromArgb(unchecked((int) 0xff000000));	return;
								case "blue":		result = ColorDefinition.FromArgb(unchecked((int) 0xff0000ff));	return;
								case "fuchsia":		result = ColorDefinition.FromArgb(unchecked((int) 0xffff00ff));	return;
								case "gray":		result = ColorDefinition.FromArgb(unchecked((int) 0xff808080));	return;
								case "green":		result = ColorDefinition.FromArgb(unchecked((int) 0xff008000));	return;
								case "lime":		result = ColorDefinition.FromArgb(unchecked((int) 0xff00ff00));	return;
								case "maroon":		result = ColorDefinition.FromArgb(unchecked((int) 0xff800000));	return;
								case "navy":		result = ColorDefinition.FromArgb(unchecked((int) 0xff000080));	return;
								case "olive":		result = ColorDefinition.FromArgb(unchecked((int) 0xff808000));	return;
								case "orange":		result = ColorDefinition.FromArgb(unchecked((int) 0xffffa500));	return;
								case "purple":		result = ColorDefinition.FromArgb(unchecked((int) 0xff800080));	return;
								case "red":			result = ColorDefinition.FromArgb(unchecked((int) 0xffff0000));	return;
								case "silver":		result = ColorDefinition.FromArgb(unchecked((int) 0xffc0c0c0));	return;
								case "teal":		result = ColorDefinition.FromArgb(unchecked((int) 0xff008080));	return;
								case "white":		result = ColorDefinition.FromArgb(unchecked((int) 0xffffffff));	return;
								case "yellow":		result = ColorDefinition.FromArgb(unchecked((int) 0xffffff00));	return;
							}
						}
					}
				}
			}
			static void parseProperty(string ident, string s, int valueBegin, int valueEnd, ref TextStyle workingStyle) {
				switch(ident) {

					case "text-decoration":
							int n0 = Css.eatIdent(s, valueBegin, valueEnd);
							string name0 = s.Substring(valueBegin, n0 - valueBegin).ToLower(CultureInfo.InvariantCulture);
							if(name0 == "none") {
								if(Css.eatWhitespace(s, n0, valueEnd) != valueEnd)
									break;
								workingStyle.Strikeout = TextStyleSwitch.No;
								workingStyle.Underline = TextStyleSwitch.No;
							} else if(name0 == "inherit")
								break;
							else {
								workingStyle.Strikeout = TextStyleSwitch.No;
								workingStyle.Underline = TextStyleSwitch.No;
								while(name0.Length != 0) {
									if(name0 == "underline")
										workingStyle.Underline = TextStyleSwitch.Yes;
									else if(name0 == "line-through")
										workingStyle.Strikeout = TextStyleSwitch.Yes;
									valueBegin = Css.eatWhitespace(s, n0, valueEnd);
									n0 = Css.eatIdent(s, valueBegin, valueEnd);
									name0 = s.Substring(valueBegin, n0 - valueBegin).ToLower(CultureInfo.InvariantCulture);
								}
							}
							break;

					case "-microgds-color":				// Css2 foreground-color extension
							int n1 = Css.eatInteger(s, valueBegin, valueEnd);
							if(Css.eatWhitespace(s, n1, valueEnd) != valueEnd)
								break;
							int i0 = int.Parse(s.Substring(valueBegin, n1 - valueBegin), NumberStyles.AllowLeadingSign);
							if(i0 < 0)
								break;
							workingStyle.Foreground = ColorDefinition.FromIndex(i0);
							break;

					case "-microgds-background-color":	// Css2 background-color extension
							int n2 = Css.eatInteger(s, valueBegin, valueEnd);
							if(Css.eatWhitespace(s, n2, valueEnd) == valueEnd){
								int i1 = int.Parse(s.Substring(valueBegin, n2 - valueBegin), NumberStyles.AllowLeadingSign);
								if(i1 >= 0)
									workingStyle.Background = ColorDefinition.FromIndex(i1);
							}
							break;

					case "border":				// Css property shorthand
							int n3 = Css.eatIdent(s, valueBegin, valueEnd);
							if(Css.eatWhitespace(s, n3, valueEnd) == valueEnd)
								workingStyle.Boxed = (s.Substring(valueBegin, n3 - valueBegin).ToLower(CultureInfo.InvariantCulture) == "none") ? TextStyleSwitch.No : TextStyleSwitch.Yes;
							else
								workingStyle.Boxed = TextStyleSwitch.Yes;
							break;

					case "background-color":
							ColorDefinition backgroundColor = workingStyle.Background;
							parseColor(s, valueBegin, valueEnd, ref backgroundColor);
							workingStyle.Background = backgroundColor;
							break;

					case "color":
							ColorDefinition color = workingStyle.Foreground;
							parseColor(s, valueBegin, valueEnd, ref color);
							workingStyle.Foreground = color;
							break;

					case "font-style":
							int n4 = Css.eatIdent(s, valueBegin, valueEnd);
							if(Css.eatWhitespace(s, n4, valueEnd) != valueEnd)
								break;
							string name1 = s.Substring(valueBegin, n4 - valueBegin).ToLower(CultureInfo.InvariantCulture);
							switch(name1) {
								case "normal": 				workingStyle.Italic = TextStyleSwitch.No;		break;
								case "italic": case "oblique": 		workingStyle.Italic = TextStyleSwitch.Yes;		break;
							}
							break;

					case "font-weight":
							int n5 = Css.eatIdent(s, valueBegin, valueEnd);
							if(Css.eatWhitespace(s, n5, valueEnd) != valueEnd)
								break;
							string name2 = s.Substring(valueBegin, n5 - valueBegin).ToLower(CultureInfo.InvariantCulture);
							switch(name2) {
								case "normal": 				workingStyle.Bold= TextStyleSwitch.No;		break;
								case "bold": 				workingStyle.Bold = TextStyleSwitch.Yes;		break;
							}
							break;

					case "font-size":
							int n6 = Css.eatNumber(s, valueBegin, valueEnd);
							if(n6 != valueBegin) {
								double size = double.Parse(s.Substring(valueBegin, n6 - valueBegin), NumberStyles.AllowLeadingSign | NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture);
								int n7 = (n6 != valueEnd && s[n6] == '%') ? n6 + 1 : Css.eatIdent(s, n6, valueEnd);
								if(Css.eatWhitespace(s, n7, valueEnd) != valueEnd)
									break;
								string name3 = s.Substring(n6, n7 - n6).ToLower(CultureInfo.InvariantCulture);
								if(name3 == "em")
									workingStyle.Size = workingStyle.Size * size;
								else if(name3 == "%")
									workingStyle.Size = workingStyle.Size * (size / 100);
							}
							break;

					case "font-family":
							int n8 = Css.findSemicolon(',', s, valueBegin, valueEnd);	// CSS2 4.38 font family names
							if(valueBegin == n8)
								break;
							string family;
							if(s[valueBegin] == '\'') {
								StringBuilder name = new StringBuilder();
								int mode0 = 0;
								for(++valueBegin; mode0 != 2 && valueBegin != n8; ++valueBegin) {
									char c = s[valueBegin];
									switch(mode0) {
										case 0:	if(c == '\\')		mode0 = 1;
												else if(c == '\'')	mode0 = 2;
												else				name.Append(c); 
												break;
										case 1:						name.Append(c); mode0 = 0;	break;
									}
								}
								family = name.ToString();
							} else {
								int common = Css.eatIdent(s, valueBegin, valueEnd);
								family = s.Substring(valueBegin, common - valueBegin);
							}
							if(family.Length == 0)
								break;
							workingStyle.Face = family;
							break;

					case "text-align":
							int n9 = Css.eatIdent(s, valueBegin, valueEnd);
							if(Css.eatWhitespace(s, n9, valueEnd) != valueEnd)
								break;
							string name4 = s.Substring(valueBegin, n9 - valueBegin).ToLower(CultureInfo.InvariantCulture);
							switch(name4) {
								case "left": 				workingStyle.Alignment = ParagraphAlignment.Left;		break;
								case "right": 				workingStyle.Alignment = ParagraphAlignment.Right;		break;
								case "center": 				workingStyle.Alignment = ParagraphAlignment.Center;		break;
								case "justify": 			workingStyle.Alignment = ParagraphAlignment.Justify;	break;
							}
							break;
				}
			}
			public static TextStyle Parse(TextStyle context, string styleSource) {
				int b = 0;
				int e = styleSource.Length;
				while(b != e) {
					b = Css.eatWhitespace(styleSource, b, e);
					int end = Css.eatIdent(styleSource, b, e);
					if(end != b) {
						string ident = styleSource.Substring(b, end - b).ToLower(CultureInfo.InvariantCulture);						
						b = Css.eatWhitespace(styleSource, end, e);
						if(b == e)
							break;
						if(styleSource[b] == ':') {
							b = Css.eatWhitespace(styleSource, b + 1, e);
							int n0 = Css.findSemicolon(';', styleSource, b, e);	
							parseProperty(ident, styleSource, b, n0, ref context);
							b = n0;
							if(b == e)
								continue;
							++b;
							continue;
						}
					}
					b = Css.findSemicolon(';', styleSource, b, e);
					if(b != e)
						++b;
				}
				return context;
			}
		}

		/// <summary>Returns a string that can be preserved in xml via a methodical translation of intrinsic characters</summary>
		/// <param name="s">Text to be translated</param>
		/// <returns>Newly allocated translated string</returns>
		internal static string xmlString(string s) {
			StringBuilder content = new StringBuilder(s.Length + s.Length / 4);
			char sp = (char) 0;

			string source = s;
			for(int i = 0; i < source.Length; ++i) {
				char c = source[i];
				if(sp != (char) 0) {
					if(char.IsSurrogate(c) && ((int) sp & 0xfc00) == 0xD800 && ((int) c & 0xfc00) == 0xdc00) {
						int n = ((sp - 0xd800) << 10 | (c - 0xdc00)) + 0x10000;
						content.AppendFormat("&#x{0:x};", n);
						sp = (char) 0;
						continue;
					} else {
						content.AppendFormat("&#x{0:x};", (int) sp);
						sp = (char) 0;
					}
				}
				switch(char.GetUnicodeCategory(c)) {
					case UnicodeCategory.LineSeparator:
						content.Append("<br/>");				break;
					case UnicodeCategory.SpaceSeparator:
						if(c == ' ')
							content.Append(c);
						else
							content.AppendFormat("&#x{0:x};", (int) c);
						break;
					case UnicodeCategory.Control:
					case UnicodeCategory.OtherNotAssigned:
					case UnicodeCategory.ParagraphSeparator:
					case UnicodeCategory.PrivateUse:
						content.AppendFormat("&#x{0:x};", (int) c);			break;
					case UnicodeCategory.MathSymbol:
						switch(c) {
							case '<':	content.Append("&lt;");	break;
							case '>':	content.Append("&gt;");	break;
							default:	content.Append(c);		break;
						}
						break;
					case UnicodeCategory.OtherPunctuation:
						switch(c) {
							case '&':	content.Append("&amp;");	break;
							case '\'':	content.Append("&apos;");	break;
							case '\"':	content.Append("&quot;");	break;
							default:	content.Append(c);			break;
						}
						break;
					case UnicodeCategory.Surrogate:
						sp = c;
						break;
					default:
						content.Append(c);
						break;
				}
			}
			if(sp != (char) 0)
				content.AppendFormat("&#x{0:x};", (int) sp);
			return content.ToString();
		}

		/// <summary>Serializes a RichString to the Xhtml standard subset</summary>
		/// <returns>String containing Xhtml source equivalent to formatted plain text</returns>
		public string Xhtml() {
			StringBuilder content = new StringBuilder();
			RichSpan[] seed = new RichSpan[this.spans.Count];
			int fill = 0;
			foreach(RichSpan s in this.spans) {
				for(int i = 0; i < s.Text.Length; ++i) {
					int n = s.Text.IndexOf(RichString.ParagraphSeparator, i);
					if(n == -1) {
						seed[fill++] = new RichSpan(s.Format, RichString.xmlString(s.Text.Substring(i)));
						break;
					} else {
						seed[fill++] = new RichSpan(s.Format, RichString.xmlString(s.Text.Substring(i, n - i)));
						RichSpan paragraph = RichString.paragraph(seed, fill, FormatPart.Boxed);
						content.Append(paragraph.Format.HtmlParagraph(paragraph.Text));
						fill = 0;
						i = n;
					}
				}
			}
			if(fill > 0) {
				RichSpan last = RichString.paragraph(seed, fill, FormatPart.Boxed);
				content.Append(last.Format.HtmlParagraph(last.Text));
			}
			return content.ToString();
		}

		/// <summary>Constructs a formatted string from a portion of Xhtml source</summary>
		/// <param name="source">Xhtml source to be loaded</param>
		/// <returns>Newly allocated formatted string containing rendered text</returns>
		public static RichString FromXhtml(string source) {
			XmlTextReader reader = new XmlTextReader(new StringReader("<body>" + source + "</body>"));	// START markup
			reader.Namespaces = false;																// disable namespace interpretation

			int styleFill = 0;										// values needed while processing tags...
			int styleSize = 8;										//	maximum depth of nested styles
			TextStyle[] styleStack = new TextStyle[styleSize];		//		stack of the styles in effect
			int paragraphFill = 0;									//	keeps track of paragraph level
			int[] paragraphIndexes =  new int[64];					//	style stack position for each open element; maximum number of nested elements
	
			TextStyle root = new TextStyle();
			styleStack[styleFill++] = root;							// push root style to stack...
			StringBuilder fill = new StringBuilder();					//		fill will be the string that is being built from the stream
			ArrayList spans = new ArrayList();							//		the array that is being created

			while(reader.Read()) {
				switch(reader.NodeType) {							// RichString pattern grammar...
					case XmlNodeType.Element: {
							#region XmlNodeType.Element
							string formula = reader["mgds:fn"];		//		RichString inner text pattern
							string style = reader["style"];			//		RichString style attribute
							switch(reader.Name) {
								case "body":	break;
								case "p": 		// 		new paragraph, apply new style to string
								case "span": 		// 		span, apply new style to string
								default:
								{
									if(fill.Length > 0)								// definition or inherit, apply accumulated text
										spans.Add(new RichSpan(styleStack[styleFill - 1], fill.ToString()));
									fill.Length = 0;								// clear text and formula state for element...
									paragraphIndexes[paragraphFill++] = styleFill;	// ascend list level

									if(style != null && styleFill < styleSize)		// if styled...
									{
										TextStyle next = RichString.Css.Parse(styleStack[styleFill - 1], style);	// new style based on attribute string and current style
										styleStack[styleFill++] = next;
									}
									if(formula != null) {							// if span is a formula...
										TextStyle formulaStyle = styleStack[styleFill - 1];
										formulaStyle.Formula = true;
										spans.Add(new RichSpan(formulaStyle, formula));		// commit applied formula text and clear formula state
									}
									if(reader.IsEmptyElement)						// self-closed, no end element follows
										styleFill = paragraphIndexes[--paragraphFill];
									break;
								}
								case "br":		// 		line break, append the line separator to the fill
									fill.Append(RichString.LineSeparator);
									break;
							}
							#endregion
							break;
						}
					case XmlNodeType.EndElement: {
							#region XmlNodeType.EndElement
							switch(reader.Name) {
								case "body":
									break;
								case "br":			// 		ignore end br tags, the separator was added by the start tag
									break;	
								default:			//		end of paragraph or span, apply fill
									if(reader.Name == "p") {
										if(fill.Length > 0 || spans.Count == 0)
											fill.Append(RichString.ParagraphSeparator);
										else
											spans.Add(new RichSpan(((RichSpan) spans[spans.Count - 1]).Format, RichString.ParagraphSeparator.ToString()));	// ensure successful paragraph element, avoid ambiguous definition
									}
									if(fill.Length > 0)
										spans.Add(new RichSpan(styleStack[styleFill - 1], fill.ToString()));
									fill.Length = 0;
									styleFill = paragraphIndexes[--paragraphFill];
									break;
							}
							#endregion
							break;
						}
					case XmlNodeType.Text:													// apply all noncontroll text, fill span
						fill.Append(reader.Value.Replace("\r\n", " "));						// translate nested new-line control chars into spaces...
						break;

					case XmlNodeType.Whitespace:
					case XmlNodeType.SignificantWhitespace:
						if(reader.Depth > 1)
							fill.Append(' ');
						break;
				}
			}
			RichSpan[] array = new RichSpan[spans.Count];
			spans.CopyTo(array);
			return new RichString(array);																			// create the new RichString array
		}	
		
		ArrayList spans;
	}
}
