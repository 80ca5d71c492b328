/*
 * Tests for RichString: reading and writing XHTML, line breaks, formula spans, entity escapes,
 * self-closed elements, and removing or taking substrings down to the empty string.
 */
using Dravarel.Adk;
using Xunit;

namespace Dravarel.Adk.Tests
{
	public class RichText
	{
		[Fact]
		public void ParsesAndSerialisesXhtml()
		{
			// The output must match the source character for character, so the writer's attribute
			// and style spelling must match this form.
			const string source = "<p>Hello <span style=\"font-weight: bold\">world</span></p>";
			RichString rs = RichString.FromXhtml(source);
			Assert.Equal(2, rs.Spans.Count);
			Assert.Equal("Hello ", rs.Spans[0].Text);
			Assert.Equal(TextStyleSwitch.Yes, rs.Spans[1].Format.Bold);
			Assert.NotEqual(TextStyleSwitch.Yes, rs.Spans[0].Format.Bold);
			Assert.Equal("Hello world" + RichString.ParagraphSeparator, rs.Text);
			Assert.Equal(source, rs.Xhtml());
			Assert.Equal(source, RichString.FromXhtml(rs.Xhtml()).Xhtml());
		}

		[Fact]
		public void LineBreaksFormulasAndEscapes()
		{
			// br becomes LineSeparator and &amp; reads as & but is escaped again on output. The
			// mgds:fn attribute marks a formula span whose Text is the function name, not the
			// element's content "x".
			RichString rs = RichString.FromXhtml("<p>a<br/>b &amp; <span mgds:fn=\"Date\">x</span></p>");
			Assert.StartsWith("a" + RichString.LineSeparator + "b & ", rs.Text);
			RichSpan formula = null;
			foreach (RichSpan s in rs.Spans) if (s.Format.Formula) formula = s;
			Assert.NotNull(formula);
			Assert.Equal("Date", formula.Text);
			Assert.Contains("&amp;", rs.Xhtml());
		}

		[Fact]
		public void EmptyResultsAndSelfClosedElements()
		{
			// The self-closed span adds no text, so the first span is the plain "ab ".
			RichString rs = RichString.FromXhtml("<span style=\"text-decoration: line-through\"/>ab <span style=\"text-decoration: line-through\">cd</span>");
			Assert.NotEqual(TextStyleSwitch.Yes, rs.Spans[0].Format.Strikeout);
			Assert.Equal("ab ", rs.Spans[0].Text);
			Assert.Contains("text-decoration: line-through", rs.Xhtml());
			Assert.Equal("", rs.Remove(0, rs.Length).Text);
			RichString empty = new RichString(new RichSpan[0]);
			Assert.Equal("", empty.Substring(0).Text);
			Assert.Equal("", empty.Substring(0, 0).Text);
		}
	}
}
