using System;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk {
   /// <summary>A MicroGDS text primitive.</summary>
   [System.ComponentModel.DefaultProperty("Text")]
   [System.ComponentModel.Description("Represents a MicroGDS text primitive.")]
   public abstract class TextPrimitive : Primitive {

      #region factories

      /// <summary>Creates a text primitive.</summary>
      /// <param name="parent">The new text primitive's ancestor.</param>
      /// <param name="placeBefore">
      ///  Place the new object before this one.
      ///  <see langword="null"/> or an object not belonging to the same parent as <paramref name="placeBefore"/> means to place the object at the end.
      /// </param>
      /// <param name="text">The text for the text primitive.</param>
      /// <param name="charstyleName">The name of the character style for the text primitive.</param>
      /// <param name="origin">The origin of the text primitive.</param>
      /// <param name="justification">The text primitive's justification.</param>
      /// <returns>The text primitive created.</returns>
      /// <exception cref="ArgumentNullException">Any of the arguments <paramref name="parent"/>, <paramref name="text"/> or <paramref name="charstyleName"/> are <see langword="null"/>.</exception>
      public static TextPrimitive Create(PlainObj parent, Primitive placeBefore, RichString text, string charstyleName, Point origin, Justification justification) {
         // The checks run in the order text, charstyle, parent, so the first null among them
         // decides which argument is reported. The placeBefore, origin and justification values go
         // unchecked.
         if (text == null)
            throw new ArgumentNullException("text");
         if (charstyleName == null)
            throw new ArgumentNullException("charstyleName");
         if (parent == null)
            throw new ArgumentNullException("parent");
         // The parent is cast to IPlainObjHelper. A PlainObj not implementing it throws
         // InvalidCastException.
         return ((IPlainObjHelper)parent).CreateTextPrimitive(placeBefore, text, charstyleName, origin, justification);
      }
      /// <summary>Creates a Text primitive from a small XML representation of such an object.</summary>
      /// <param name="parent">The new text primitive's ancestor.</param>
      /// <param name="placeBefore">
      ///  Place the new children before this one.
      ///  <see langword="null"/> or one belonging to a different parent object places it at the end.
      /// </param>
      /// <param name="xml">The XML string to build this text from.</param>
      /// <returns>The new text primitive.</returns>
      /// <exception cref="ArgumentNullException"><paramref name="parent"/> is <see langword="null"/>.</exception>
      public static TextPrimitive CreateXml(PlainObj parent, Primitive placeBefore, string xml) {
         if (parent == null)
            throw new ArgumentNullException("parent");
         // Only the parent is checked. The xml string is passed to the helper as given, so its
         // handling of null or malformed input decides the outcome.
         return ((IPlainObjHelper)parent).CreateXmlTextPrimitive(placeBefore, xml);
      }
      /// <summary>Replicate this primitive as a child of a given <paramref name="parent"/></summary>
      /// <param name="parent">The place to put the new primitive.</param>
      /// <param name="placeBefore">
      ///  Insert the new primitive before this one.
      ///  When <see langword="null"/> or one that belongs to another parent, place at the end.
      /// </param>
      /// <returns>The newly created primitive.</returns>
      /// <exception cref="ArgumentNullException"><paramref name="parent"/> is <see langword="null"/>.</exception>
      new public TextPrimitive CopyTo(PlainObj parent, Primitive placeBefore) {
         if (parent == null)
            throw new ArgumentNullException("parent");
         // This hides the base CopyTo with "new" to return TextPrimitive. Calling through a
         // Primitive reference picks the base version instead.
         return ((IPlainObjHelper)parent).CreatePrimitive(this, placeBefore);
      }
      #endregion

      #region properties
      [System.ComponentModel.Description("The location, orientation and scale.")]
      [System.ComponentModel.Category("Layout")]
      public abstract Axes Axes { get; set; }
      [System.ComponentModel.Description("The character style name.")]
      [System.ComponentModel.Category("Appearance")]
      [System.ComponentModel.DefaultValue("DEFAULT")]
      public abstract string CharstyleName { get; set; }
      [System.ComponentModel.Description("The writing direction, for horizontal or vertical text.")]
      [System.ComponentModel.Category("Layout")]
      [System.ComponentModel.DefaultValue(TextDirection.Horizontal)]
      public abstract TextDirection Direction { get; set; }
      [System.ComponentModel.Description("The text after any formulas have been expanded.")]
      [System.ComponentModel.Category("Appearance")]
      public abstract RichString ExpandedText { get; }
      /// <summary>
      /// This is read-only and given in millimetres. It is derived, not stored, so change size
      /// through Axes.
      /// </summary>
      [System.ComponentModel.Description("The em square of the font, in millimetres.")]
      [System.ComponentModel.Category("Layout")]
      public abstract double FontSize { get; }
      [System.ComponentModel.Description("Whether this primitive behaves as a single point.")]
      [System.ComponentModel.Category("Data")]
      [System.ComponentModel.DefaultValue(false)]
      public abstract bool IsPoint { get; set; }
      [System.ComponentModel.Description("The text primitive's horizontal and vertical justification.")]
      [System.ComponentModel.Category("Layout")]
      [System.ComponentModel.DefaultValue(Justification.CenterCenter)]
      public abstract Justification Justification { get; set; }
      [System.ComponentModel.Description("The text primitive's linestyle name.")]
      [System.ComponentModel.Category("Appearance")]
      [System.ComponentModel.DefaultValue((string)null)]
      public abstract string LinestyleName { get; set; }
      [System.ComponentModel.Description("The text of this primitive.")]
      [System.ComponentModel.Category("Appearance")]
      [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
      public abstract RichString Text { get; set; }
      [System.ComponentModel.Description("The context to interpret inherited text styles.")]
      [System.ComponentModel.Category("Appearance")]
      public abstract TextStyle TextStyle { get; }
      [System.ComponentModel.Description("The line-wrap distance.")]
      [System.ComponentModel.Category("Layout")]
      [System.ComponentModel.DefaultValue(0.0)]
      public abstract double WrapAt { get; set; }
      [System.ComponentModel.Description("A factor for unequal scaling of text.")]
      [System.ComponentModel.Category("Layout")]
      [System.ComponentModel.DefaultValue(1.0)]
      public abstract double YFactor { get; set; }

      [System.ComponentModel.Description("Gets the natural width of the text.")]
      [System.ComponentModel.Category("Layout")]
      public abstract double Width { get; }
      [System.ComponentModel.Description("The natural height of the text.")]
      [System.ComponentModel.Category("Layout")]
      public abstract double Height { get; }
      [System.ComponentModel.Description("The outer boundary of the text primitive")]
      [System.ComponentModel.Category("Layout")]
      public abstract Polyline Boundary { get; }

      #endregion

   }
}
