using System;
using System.ComponentModel;

namespace Dravarel.Adk
{
	/// <summary>
	/// A span of text.
	/// </summary>
	[Description("A span of text.")]
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class RichSpan : IEquatable<RichSpan>
	{
		private string text;
		private TextStyle format;

		#region IEquatable Implementation

		/// <summary>
		/// Calculates the hash code of this instance.
		/// </summary>
		/// <returns>The hash code.</returns>
		#pragma warning disable 809
		public override int GetHashCode() {
			// Throws NullReferenceException when the text is null.
			return text.GetHashCode() ^ format.GetHashCode();
		}
		#pragma warning restore 809
		
		/// <summary>
		/// Returns a value indicating if a specified object is equal to this instance.
		/// </summary>
		/// <param name="other">The object to compare.</param>
		/// <returns>A value indicating if the specified object is equal to this instance.</returns>
		public virtual bool Equals(RichSpan other)
		{
			if ((object)other == null) {
				return false;
			}

			// Exact type match, so a derived span never equals a base span with the same content.
			if (GetType() != other.GetType()) {
				return false;
			}
			
			return text == other.text &&
			       format == other.format;
		}

		/// <summary>
		/// Returns a value indicating if a specified object is equal to this instance.
		/// </summary>
		/// <param name="obj">The object to compare.</param>
		/// <returns>A value indicating if the specified object is equal to this instance.</returns>
		public override bool Equals(object obj)
		{
			return Equals(obj as RichSpan);
		}

		/// <summary>
		/// Returns a value indicating if two objects are identical.
		/// </summary>
		/// <param name="left">The first object to compare.</param>
		/// <param name="right">The second object to compare.</param>
		/// <returns>A value indicating if both objects are identical.</returns>
		public static bool operator == (RichSpan left, RichSpan right)
		{
			// Casting to object avoids calling this operator again recursively.
			if ((object)left == null) {
				return (object)right == null;
			} else {
				return left.Equals(right);
			}
		}

		/// <summary>
		/// Returns a value indicating if two objects are different.
		/// </summary>
		/// <param name="left">The first object to compare.</param>
		/// <param name="right">The second object to compare.</param>
		/// <returns>A value indicating if both objects are different.</returns>
		public static bool operator != (RichSpan left, RichSpan right)
		{
			return !(left == right);
		}
		#endregion

		/// <summary>
		/// Constructs an instance of <see cref="RichSpan"/>.
		/// </summary>
		/// <param name="f">Text format.</param>
		/// <param name="s">Text content.</param>
		public RichSpan(TextStyle f, string s) {
			format = f;
			text = s;
		}

		/// <summary>
		/// The plain-text of this <see cref="RichSpan"/>.
		/// </summary>
		[Description("The plain-text content of this span.")]
		[DefaultValue("")]
		[Category("Appearance")]
		public string Text { get { return text; } }

		/// <summary>
		/// The formatting applied to this <see cref="RichSpan"/>.
		/// </summary>
		[Description("The formatting applied to this span of text.")]
		[Category("Appearance")]
		public TextStyle Format { get { return format; } }

		/// <summary>
		/// Gets a <see cref="String"/> that describes this <see cref="RichSpan"/>.
		/// </summary>
		/// <returns>String description of this <see cref="RichSpan"/>.</returns>
		public override string ToString()
		{
			// The text is escaped before it is placed in the span.
			return Format.HtmlSpan(RichString.xmlString(Text));
		}
	}
}
