using System;
using System.ComponentModel;
using Dravarel.Adk.UI.Advanced;

namespace Dravarel.Adk.UI
{
	/// <summary>
    /// An overlay draw mode.
	/// </summary>
    [Serializable]
    [TypeConverter(typeof(DrawModeConverter))]
    [Description("The style for drawing data into an overlay")]
    [DefaultProperty("Color")]
    public class DrawMode
    {
        #region Public Member Functions
        /// <summary>
        /// The color to draw in.
        /// </summary>
        [Category("Appearance")]
        [Description("The color to draw in")]
        public ColorDefinition Color { get { return color; } set { color = value; } }

		 /// <summary>
		 /// The designer uses this to persist Color only when it differs from Unset, which stands
		 /// in for a DefaultValue attribute.
		 /// </summary>
		 private bool ShouldSerializeColor()
		{ 
			return color != ColorDefinition.Unset;
		}
		
		/// <summary>
		/// Reset restores the same Unset value that the field initialiser uses.
		/// </summary>
		private void ResetColor()
		{ 
			color = ColorDefinition.Unset;
		}

        /// <summary>
        /// How to treat the contents of primitives which have boundaries.
        /// </summary>
        [Category("Appearance")]
        [DefaultValue(DrawContents.DotPattern)]
        [Description("Treatment for the contents of primitives with boundaries")]
        public DrawContents Contents { get { return contents; } set { contents = value; } }

        /// <summary>
        /// Whether to draw with the fill stroke for line primitives.
        /// </summary>
        [Category("Appearance")]
        [DefaultValue(false)]
        [Description("Whether to draw linestyle fill strokes")]
        public bool Fill { get { return fillLinePrimitives; } set { fillLinePrimitives = value; } }
		#endregion
		#region Private and Protected Members

        /// <summary>
        /// These initialisers must match the DefaultValue attributes on Contents and Fill, and the
        /// Unset value tested by ShouldSerializeColor.
        /// </summary>
        private ColorDefinition color = ColorDefinition.Unset;
        private DrawContents contents = DrawContents.DotPattern;
        private bool fillLinePrimitives = false;
        #endregion
    }
}
