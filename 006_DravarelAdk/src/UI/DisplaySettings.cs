using System;
using System.ComponentModel;

namespace Dravarel.Adk.UI
{
	/// <summary>
	/// A component containing modifiers for MicroGDS Viewer or Overlays
	/// </summary>
	[DefaultProperty("Greeking")]
	public class DisplaySettings : Component
	{
		#region Constructors

        /// <summary>
        /// Default constructor
        /// </summary>
        public DisplaySettings()
		{
			// Each constructor must call this so that the components container exists.
			InitializeComponent();
		}

        /// <summary>
        /// Constructor specifying a container to contain this component
        /// </summary>
        public DisplaySettings(IContainer container)
		{
			// The component joins the given container first, so disposing of the container also
			// disposes of this component.
			container.Add(this);
			InitializeComponent();
		}

		#endregion	
	
		#region Component Designer Generated Code
	
		private System.ComponentModel.Container components = null;

		private void InitializeComponent()
		{
            components = new System.ComponentModel.Container();
		}

		#endregion	
	
		#region Initialisation Defaults

		/// <summary>
		/// LineWidth, Greeking and TextAsFormulas start at the CLR defaults, 0 and false, which
		/// match their DefaultValue attributes.
		/// </summary>
		private int    m_lineWidth;
		private int    m_greeking;
		private bool   m_textAsFormulas;

        /// <summary>
        /// These five start as true. Keep the initialisers in step with the DefaultValue(true)
        /// attributes, or the designer will serialise the wrong values.
        /// </summary>
        private bool m_rasterGdiPlusOptimise = true;	// GDI+ optimisation on by default
        private bool m_rasterStretchOptimise = true;	// Stretch optimisation on by default
		private bool m_rasterParallelogramOptimise = true;
		private bool m_rasterStretchDIBits = true;
        private bool m_antiAliasText = true;
		#endregion	
	
		#region Public Member Functions

		/// <summary>
        /// Returns the pen width applied when drawing un-thickened lines with Viewer.
		/// </summary>
		/// <remarks>
        /// This setting is ignored by Viewer and for now is unused.
		/// </remarks>
		[Description("Pen width for un-thickened lines; ignored by Viewer")]
		[Category("Appearance")]
		[DefaultValue(0)]
		public int LineWidth
        {
            get
            {
                return m_lineWidth;
            }
            set
            {
                // Every setter raises SettingChanged, even when the new value equals the old one,
                // so listeners may get redundant notifications.
                m_lineWidth = value;
                OnSettingChanged();
            }
        }

		/// <summary>
        /// Returns the size in pixels at which text is to be greeked.
		/// </summary>
		[Description("Size, in pixels, at which the text is to be greeked")]
		[Category("Appearance")]
		[DefaultValue(0)]
		public int Greeking
		{
			get
			{
				return m_greeking;
			}
			set
            {
                // Per its description, the value is the pixel size at which text is greeked. Zero
                // is the default.
                m_greeking = value;
                OnSettingChanged();
			}
		}

		/// <summary>
        /// Returns whether to render intelligent text primitives as formulas rather than their values.
		/// </summary>
        [Description("Whether to show intelligent text primitives as formulas rather than values")]
        [Category("Appearance")]
        [DefaultValue(false)]
		public bool TextAsFormulas
		{
			get
			{
				return m_textAsFormulas;
			}
			set
            {
                m_textAsFormulas = value;
                OnSettingChanged();
			}
		}

        /// <summary> 
        /// Controls GDI+ raster optimisation
        /// </summary>
        [Description("Controls GDI+ raster optimisation")]
        [Category("Behavior")]
        [DefaultValue(true)]
        public bool RasterGdiPlusOptimise
        {
            get
            {
                return m_rasterGdiPlusOptimise;
            }
            set
            {
                m_rasterGdiPlusOptimise = value;
                OnSettingChanged();
            }
        }

		/// <summary> 
		/// Rasters are always rendered one pixel bigger than needed in the X and Y directions because
		/// not all Win32s handle the stretch rendering correctly without this.
        /// When true, this setting switches on smoothing or dithering for rasters smaller than 256x256
		/// pixels magnified over 2x, or greater than 256x256 pixels magnified over 4x. 
		/// When false, pixel replication is always used because the smoothing affects the performance.  
		/// 
		/// This techique will not work for rotated or sheared rasters.
		/// </summary>
		[ Description("Controls StretchBlt raster optimisation") ]
		[ Category("Behavior") ]
		[ DefaultValue(true) ]
        public bool RasterStretchOptimise
		{
			get
			{
                return m_rasterStretchOptimise;
            }
			set 
			{
                // When false, rasters are drawn by pixel replication. When true, smoothing applies
                // only above the magnification thresholds given in the summary.
                m_rasterStretchOptimise = value;
                OnSettingChanged();
			}
		}
		
        /// <summary>
        /// Controls PlgBlt raster optimisation. Note for PlgBlt, smoothing is always on.
        /// </summary>
        [Description("Controls PlgBlt raster optimisation")]
        [Category("Behavior")]
        [DefaultValue(true)]
        public bool RasterParallelogramOptimise
        {
            get
            {
                return m_rasterParallelogramOptimise;
            }
            set
            {
                // For PlgBlt output smoothing is always on, so this flag does not switch
                // smoothing.
                m_rasterParallelogramOptimise = value;
                OnSettingChanged();
            }
        }

        /// <summary>
        /// Controls StretchDIBits raster optimisation. This is a more compatible API for
        /// stretching images than StretchBlt because it allows backwards or zooming blits
        /// </summary>
        [Description("Controls StretchDIBits raster optimisation")]
        [Category("Behavior")]
        [DefaultValue(true)]
        public bool RasterStretchDIBits
        {
            get
            {
                return m_rasterStretchDIBits;
            }
            set
            {
                m_rasterStretchDIBits = value;
                OnSettingChanged();
            }
        }

        /// <summary>
        /// Controls the text rendering hint for anti-aliased drawing of text primitives.
        /// </summary>
        [Description("Controls the text rendering hint for anti-aliased drawing of text primitives")]
        [Category("Behavior")]
        [DefaultValue(true)]
        public bool AntiAliasText
        {
            get
            {
                return m_antiAliasText;
            }
            set
            {
                m_antiAliasText = value;
                OnSettingChanged();
            }
        }
		#endregion
        #region Events

        /// <summary>
        /// Raised when the property values are changed.
        /// </summary>
        [Description("Some property has changed")]
        [Category("Behavior")]
        public event EventHandler SettingChanged;
        
        /// <summary>
        /// Raise the SettingChanged event.
        /// </summary>
        protected virtual void OnSettingChanged()
        {
            // A null check guards against raising the event with no subscribers attached.
            if(SettingChanged != null )
            {
                SettingChanged(this, EventArgs.Empty);
            }
        }
        #endregion
    }
}
