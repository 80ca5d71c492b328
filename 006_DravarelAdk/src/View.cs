using System;
using System.ComponentModel;
using System.Windows.Forms;
using Dravarel.Adk.Internal;
using Dravarel.Adk.UI.Advanced;
using System.Runtime.InteropServices;
using System.Windows.Forms.Design;
using System.Drawing.Design;

namespace Dravarel.Adk
{
	/// <summary>
	/// Describes the type of projection used to create a view and the mathematical function that maps
	/// points in an <see cref="IModel"/> to points in the view, as well as options for the way in which
	/// the view is displayed.
	/// </summary>
	[Serializable]
	[AdkDescription(typeof(View))]
	public struct View : IEquatable<View>
	{
		#region keys and constants

		/// <summary>
		/// These limits guard the Distance and Angle setters and clamp the fitting methods. The two
		/// angle limits are 0.1 and 179.9 degrees in radians.
		/// </summary>
		private const double MinDistance = 0.0001;
		/// <summary>
		/// Distance, Width and Height are stored as offsets from these defaults. An all-zero View,
		/// such as default(View), therefore reads back as 1000 rather than 0.
		/// </summary>
		private const double DefaultDistance = 1000.0;
		private const double MinAngle = 0.0017453292519943296;
		private const double MaxAngle = 3.139847324337799;
		private const double DefaultHeight = 1000.0;
		private const double DefaultWidth = 1000.0;

		#endregion

		#region representation

		/// <summary>Describes the type of projection.</summary>
		/// <remarks>
		/// This determines the mathematical function that maps points in an <see cref="IModel"/> to points in the <see cref="View"/>. Note that 3D view types are referred to as "<i>three</i>-dimensional" because they are capable of representing lines that recede in three different directions; in the case of <see cref="View.ProjectionType.Orthographic"/>, these directions are signified by the three coordinates x,y,z, but in all types of 3D views it is possible to move along all three directions.
		/// </remarks>
		[Serializable]
		public enum ProjectionType : byte
		{
			/// <summary>The <see cref="View"/> is a 2D view.</summary>
			TwoD = 0,

			/// <summary>The <see cref="View"/> is a print layout.</summary>
			PrintLayout = 99,

            /// <summary>The <see cref="View"/> is an orthographic view.</summary>
            Orthographic = 1,

			/// <summary>The <see cref="View"/> is an isometric view.</summary>
			Isometric,

			/// <summary>The <see cref="View"/> is a dimetric view.</summary>
			Dimetric,

			/// <summary>The <see cref="View"/> is a trimetric view.</summary>
			Trimetric,

			/// <summary>The <see cref="View"/> is a planometric view.</summary>
			Planometric,

			/// <summary>The <see cref="View"/> is a cabinet view.</summary>
			Cabinet,

			/// <summary>The <see cref="View"/> is a cavalier view.</summary>
			Cavalier,

			/// <summary>The <see cref="View"/> is a single-point perspective view.</summary>
			Perspective1 = 101,

			/// <summary>The <see cref="View"/> is a 2-point perspective view.</summary>
			Perspective2,

			/// <summary>The <see cref="View"/> is a 3-point perspective view.</summary>
			Perspective3,
			// Further names used by 003, 007 and 014; CutAway has no other name.
			PLAN = TwoD,
			NORMAL = TwoD,
			PARALLEL = Orthographic,
			PERSPECTIVE = Perspective3,
			LayoutZoomIn = PrintLayout,
			CutAway = 100
		}

		private ProjectionType m_viewType;

		/// <summary>Sets the type of projection.</summary>
		[AdkDescription(typeof(View), "ViewType")]
		[Category("Appearance")]
		[DefaultValue(View.ProjectionType.TwoD)]
		public View.ProjectionType ViewType
		{
			get { return m_viewType; }
			set { m_viewType = value; }
		}

		/// <summary>Sets whether or not this is a perspective view (<i>i.e.</i>, if parallel lines are drawn converging towards vanishing points on the horizon).</summary>
		/// <remarks>This member is read only; use <c>ViewType</c> to specify another view type.</remarks>
		[AdkDescription(typeof(View), "IsPerspective")]
		[Category("Appearance")]
		public bool IsPerspective
		{
			// Only the three perspective values (101 and above) count as perspective; TwoD and
			// PrintLayout are excluded.
			get { return m_viewType == ProjectionType.Perspective1 || m_viewType == ProjectionType.Perspective2 || m_viewType == ProjectionType.Perspective3; }
		}

		/// <summary>Indicates that this is a an axonometric (<i>i.e.</i>, not perspective) 3D view (<i>i.e.</i>, parallel lines are drawn parallel).</summary>
		/// <remarks>It is read only; use <c>ViewType</c> to specify another view type.</remarks>
		[AdkDescription(typeof(View), "IsParallel")]
		[Category("Appearance")]
		public bool IsParallel
		{
			get { return m_viewType == ProjectionType.Orthographic || m_viewType == ProjectionType.Isometric || m_viewType == ProjectionType.Dimetric || m_viewType == ProjectionType.Planometric || m_viewType == ProjectionType.Cabinet || m_viewType == ProjectionType.Cavalier || m_viewType == ProjectionType.Trimetric; }
		}

		/// <summary>Indicates if this is a 3D view.</summary>
		/// <remarks>It is read only; use <c>ViewType</c> to specify another view type.</remarks>
		[AdkDescription(typeof(View), "Is3D")]
		[Category("Appearance")]
		public bool Is3D
		{
			// This is the union of the IsParallel and IsPerspective sets; a value outside the enum
			// is neither 2D nor 3D.
			get { return m_viewType == ProjectionType.Orthographic || m_viewType == ProjectionType.Isometric || m_viewType == ProjectionType.Dimetric || m_viewType == ProjectionType.Planometric || m_viewType == ProjectionType.Cabinet || m_viewType == ProjectionType.Cavalier || m_viewType == ProjectionType.Trimetric || m_viewType == ProjectionType.Perspective1 || m_viewType == ProjectionType.Perspective2 || m_viewType == ProjectionType.Perspective3; }
		}

		/// <summary>Indicates if this is a 2D view.</summary>
		/// <remarks>It is read only; use <c>ViewType</c> to specify another view type.</remarks>
		[AdkDescription(typeof(View), "Is2D")]
		[Category("Appearance")]
		public bool Is2D
		{
			get { return m_viewType == ProjectionType.TwoD || m_viewType == ProjectionType.PrintLayout; }
		}

		private bool m_mirrored;

		/// <summary>Sets or returns whether the view is mirrored.</summary>
		[AdkDescription(typeof(View), "Mirrored")]
		[Category("Appearance")]
		[DefaultValue(false)]
		public bool Mirrored
		{
			get { return m_mirrored; }
			set { m_mirrored = value; }
		}

		private Point m_look;

		/// <summary>Sets the look point.</summary>
		/// <remarks>The look point is the point toward which the eye is looking.</remarks>
		[AdkDescription(typeof(View), "Look")]
		[Category("Appearance")]
		[DefaultValue(typeof(Point), "0,0,0")]
		public Point Look
		{
			get { return m_look; }
			set { m_look = value; }
		}

		private double m_round;

		/// <summary>Sets the round, the angle in radians about the up direction.</summary>
		[AdkDescription(typeof(View), "Round")]
		[Category("Appearance")]
		[DefaultValue(0.0)]
		public double Round
		{
			get { return m_round; }
			set { m_round = value; }
		}

		private double m_wheel;

		/// <summary>Sets the wheel, the angle in radians between the view direction and its projection on the x-y plane of the model.</summary>
		[AdkDescription(typeof(View), "Wheel")]
		[Category("Appearance")]
		[DefaultValue(0.0)]
		public double Wheel
		{
			get { return m_wheel; }
			set { m_wheel = value; }
		}

		private double m_distance;

		/// <summary>Sets the distance between the look point and the eye, which is at the centre of projection, in model units.</summary>
		/// <exception cref="System.ArgumentOutOfRangeException"><paramref name="value"/> is too small.</exception>
		[AdkDescription(typeof(View), "Distance")]
		[Category("Appearance")]
		[DefaultValue(DefaultDistance)]
		public double Distance
		{
			// The stored field is the offset from DefaultDistance. A zeroed field gives 1000, and
			// setting 1500 stores 500.
			get { return m_distance + DefaultDistance; }
			set
			{
				// A value below 0.0001 throws before anything is stored, so a failed set leaves
				// the previous distance in place.
				if (value < MinDistance)
				{
					throw new ArgumentOutOfRangeException();
				}
				m_distance = value - DefaultDistance;
			}
		}

		/// <summary>Gets the eye position.</summary>
		[AdkDescription(typeof(View), "Eye")]
		[Category("Appearance")]
		public Point Eye
		{
			get
			{
				// This is the horizontal part of the eye offset. With wheel 0, round 0, Rotation2D
				// 0 and Distance 1000 the eye is Look + (0, 1000, 0); with wheel π/2 it is Look +
				// (0, 0, 1000).
				double hypWheelDistance = Math.Cos(this.m_wheel) * Distance;
				// Rotation2D is added to Round here, and SetEye subtracts it again, so the two
				// must stay in step.
				Vector v1 = new Vector(-hypWheelDistance * Math.Sin(this.m_round + this.m_rotation2d), hypWheelDistance * Math.Cos(this.m_round + this.m_rotation2d), Math.Sin(this.m_wheel) * Distance);
				return m_look + v1;
			}
		}

		private double m_angle;

		/// <summary>Sets the angle in radians of the view pyramid (<i>i.e.</i>, how wide the view angle is from where the eye is to the parameter of the view, in radians).</summary>
		/// <exception cref="System.ArgumentOutOfRangeException"><paramref name="value"/> is too large or too small.</exception>
		[AdkDescription(typeof(View), "Angle")]
		[Category("Appearance")]
		[DefaultValue((Math.PI) / 3.0)]
		public double Angle
		{
            get
            {
                // A zero field means never set, as in default(View), and reads as π/3. Every
                // reader, including equality and hashing, must go through Angle so that unset and
                // π/3 compare the same.
                if (0.0 == m_angle)
                {
                    m_angle = Math.PI / 3.0;
                }
                return m_angle;
            }
            set
			{
				// The range is inclusive at both ends; values outside 0.1°..179.9° throw and leave
				// the angle unchanged.
				if (value < MinAngle || value > MaxAngle)
				{
					throw new ArgumentOutOfRangeException();
				}
				m_angle = value;
			}
		}

		private double m_rotation2d;

		/// <summary>Sets the rotation angle in radians about the 2D axis perpendicular to the view plane and passing through the look point.</summary>
		/// <seealso cref="Rotation"/>
		[AdkDescription(typeof(View), "Rotation2D")]
		[Category("Appearance")]
		[DefaultValue(0.0)]
		public double Rotation2D
		{
			get { return m_rotation2d; }
			set { m_rotation2d = value; }
		}

		private double m_rotation3d;

		/// <summary>Sets the rotation angle in radians about the 3D axis perpendicular to the view plane and passing through the look point.</summary>
		/// <seealso cref="Rotation"/>
		[AdkDescription(typeof(View), "Rotation3D")]
		[Category("Appearance")]
		[DefaultValue(0.0)]
		public double Rotation3D
		{
			get { return m_rotation3d; }
			set { m_rotation3d = value; }
		}

		/// <summary>Gets the angle in radians about the view plane.</summary>
		/// <remarks>This is equal to <c>Rotation2D</c> if the <c>View</c> is 2D; otherwise it is equal to <c>Rotation3D</c>.</remarks>
		/// <seealso cref="View.Rotation2D"/>
		/// <seealso cref="View.Rotation3D"/>
		[AdkDescription(typeof(View), "Rotation")]
		[Category("Appearance")]
		public double Rotation
		{
			// Rotation2D is used for both 2D view types, TwoD and PrintLayout; every other type
			// uses Rotation3D.
			get { return this.Is2D ? this.m_rotation2d : this.m_rotation3d; }
		}

		private double m_centerX;

		private double m_centerY;

		/// <summary>Sets the center of the area covered by the view.</summary>
		/// <remarks>This is relative to the view plane and, therefore, independent of the model orientation and view direction.</remarks>
		[AdkDescription(typeof(View), "Center")]
		[Category("Appearance")]
		[DefaultValue(typeof(Point), "0,0,0")]
		public Point Center
		{
			// Z is always 0 because the centre lives on the view plane; the setter discards the Z
			// of its argument.
			get { return new Point(m_centerX, m_centerY, 0.0); }
			set
			{
				m_centerX = value.X;
				m_centerY = value.Y;
			}
		}

		private double m_width;

		/// <summary>Sets the width of the area covered by the view.</summary>
		/// <remarks>This is relative to the view plane and, therefore, independent of the model orientation and view direction.</remarks>
		[AdkDescription(typeof(View), "Width")]
		[Category("Appearance")]
		[DefaultValue(DefaultWidth)]
		public double Width
		{
			// This is stored as an offset from the default, so a zeroed view is 1000 wide. The
			// setter accepts any value, including zero or negative widths.
			get { return m_width + DefaultWidth; }
			set { m_width = value - DefaultWidth; }
		}

		private double m_height;

		/// <summary>Sets the height of the area covered by the view.</summary>
		/// <remarks>This is relative to the view plane and, therefore, independent of the model orientation and view direction.</remarks>
		[AdkDescription(typeof(View), "Height")]
		[Category("Appearance")]
		[DefaultValue(DefaultHeight)]
		public double Height
		{
			get { return m_height + DefaultHeight; }
			set { m_height = value - DefaultHeight; }
		}

		private Vector UnitW
		{
			get
			{
				// These are the view-plane x and y directions turned by Rotation. At rotation 0
				// they are (1,0,0) and (0,1,0).
				double cos = Rotation;
				return new Vector(Math.Cos(cos), Math.Sin(cos), 0.0);
			}
		}

		private Vector UnitH
		{
			get
			{
				double cos = Rotation;
				return new Vector(-Math.Sin(cos), Math.Cos(cos), 0.0);
			}
		}

		/// <summary>Gets the viewable area's top left corner.</summary>
		/// <remarks>This is relative to the view plane and, therefore, independent of the model orientation and view direction.</remarks>
		[AdkDescription(typeof(View), "TopLeft")]
		[Category("Appearance")]
		public Point TopLeft
		{
			get
			{
				// With Center (0,0), rotation 0, Width 1000 and Height 500, the corner is (-500,
				// 250). The other three corners differ only in the signs of the two half-extents.
				return Center - UnitW * Width / 2.0 + UnitH * Height / 2.0;
			}
		}

		/// <summary>Gets the viewable area's top right corner.</summary>
		/// <remarks>This is relative to the view plane and, therefore, independent of the model orientation and view direction.</remarks>
		[AdkDescription(typeof(View), "TopRight")]
		[Category("Appearance")]
		public Point TopRight
		{
			get
			{
				return Center + UnitW * Width / 2.0 + UnitH * Height / 2.0;
			}
		}

		/// <summary>Gets the viewable area's bottom left corner.</summary>
		/// <remarks>This is relative to the view plane and, therefore, independent of the model orientation and view direction.</remarks>
		[AdkDescription(typeof(View), "BottomLeft")]
		[Category("Appearance")]
		public Point BottomLeft
		{
			get
			{
				return Center - UnitW * Width / 2.0 - UnitH * Height / 2.0;
			}
		}

		/// <summary>Gets the viewable area's bottom right corner.</summary>
		/// <remarks>This is relative to the view plane and, therefore, independent of the model orientation and view direction.</remarks>
		[AdkDescription(typeof(View), "BottomRight")]
		[Category("Appearance")]
		public Point BottomRight
		{
			get
			{
				return Center + UnitW * Width / 2.0 - UnitH * Height / 2.0;
			}
		}

		private ColorMode m_colorMode;

		/// <summary>Sets the color mode to use when displaying solids.</summary>
		[AdkDescription(typeof(View), "ColorMode")]
		[Category("Appearance")]
		[DefaultValue(ColorMode.Color)]
		public ColorMode ColorMode
		{
			get { return m_colorMode; }
			set { m_colorMode = value; }
		}

		/// <summary>
		/// Each bit either hides a default-on option or shows a default-off option. All bits clear
		/// therefore matches every DefaultValue below.
		/// </summary>
		[Flags]
		private enum Details : byte
		{
			Linestyle = 1 << 0,
			Character = 1 << 1,
			Selection = 1 << 2,
			Photo = 1 << 3,
			Intersection = 1 << 4,
			ExpandView = 1 << 5,
			SimplifyLights = 1 << 6,
		}

		private Details m_details;
		
		/// <summary>Sets whether or not to draw linestyles in the view.</summary>
		[AdkDescription(typeof(View), "ShowLinestyles")]
		[Category("Appearance")]
		[DefaultValue(true)]
		public bool ShowLinestyles
		{
			// This bit is inverted: set means hidden, so a zeroed view shows linestyles. The same
			// pattern applies to ShowText, ShowHighlight and ShowPhoto.
			get { return (m_details & Details.Linestyle) == 0; }
			set
			{
				if (value)
				{
					m_details &= ~Details.Linestyle;
				}
				else
				{
					m_details |= Details.Linestyle;
				}
			}
		}
		
		/// <summary>Sets whether or not to include text in the view.</summary>
		[AdkDescription(typeof(View), "ShowText")]
		[Category("Appearance")]
		[DefaultValue(true)]
		public bool ShowText
		{
			get { return (m_details & Details.Character) == 0; }
			set
			{
				if (value)
				{
					m_details &= ~Details.Character;
				}
				else
				{
					m_details |= Details.Character;
				}
			}
		}

		/// <summary>Sets whether or not to include geometry highlights in the view.</summary>
		[AdkDescription(typeof(View), "ShowHighlight")]
		[Category("Appearance")]
		[DefaultValue(true)]
		public bool ShowHighlight
		{
			get { return (m_details & Details.Selection) == 0; }
			set
			{
				if (value)
				{
					m_details &= ~Details.Selection;
				}
				else
				{
					m_details |= Details.Selection;
				}
			}
		}

		/// <summary>Sets whether or not to include photo markup in the view.</summary>
		[AdkDescription(typeof(View), "ShowPhoto")]
		[Category("Appearance")]
		[DefaultValue(true)]
		public bool ShowPhoto
		{
			get { return (m_details & Details.Photo) == 0; }
			set
			{
				if (value)
				{
					m_details &= ~Details.Photo;
				}
				else
				{
					m_details |= Details.Photo;
				}
			}
		}

		/// <summary>Sets whether or not to include curves of intersection in the view.</summary>
		[AdkDescription(typeof(View), "IntersectionLines")]
		[Category("Appearance")]
		[DefaultValue(false)]
		public bool IntersectionLines
		{
			// This bit is not inverted: set means shown, matching the false default. The same
			// pattern applies to ExpandView and SimplifyLights.
			get { return (m_details & Details.Intersection) != 0; }
			set
			{
				if (value)
				{
					m_details |= Details.Intersection;
				}
				else
				{
					m_details &= (Details)~Details.Intersection;
				}
			}
		}

		/// <summary>Sets whether or not to limit the part of the model being displayed to the extent of the entity inclusion list.</summary>
		[AdkDescription(typeof(View), "ExpandView")]
		[Category("Appearance")]
		[DefaultValue(false)]
		public bool ExpandView
		{
			get { return (m_details & Details.ExpandView) != 0; }
			set
			{
				if (value)
				{
					m_details |= Details.ExpandView;
				}
				else
				{
					m_details &= (Details)~Details.ExpandView;
				}
			}
		}

		/// <summary>Sets whether or not lights other than the first ambient light should be ignored.</summary>
		[AdkDescription(typeof(View), "SimplifyLights")]
		[Category("Appearance")]
		[DefaultValue(false)]
		public bool SimplifyLights
		{
			get { return (m_details & Details.SimplifyLights) != 0; }
			set
			{
				if (value)
				{
					m_details |= Details.SimplifyLights;
				}
				else
				{
					m_details &= (Details)~Details.SimplifyLights;
				}
			}
		}

		private Hide m_hide;

		/// <summary>Describes the technique used to display solids in a <see cref="View"/>.</summary>
		[Serializable]
		public enum Hide : byte
		{
			/// <summary><i>Wireline</i>: Curves are displayed along all of the boundaries of the faces of solids.</summary>
			WireLine = 0,

            /// <summary><i>Hidden-line</i>: Visible lines are displayed; hidden lines are removed.</summary>
            HiddenLine = 11,

			/// <summary><i>Dotted</i>: Visible lines are displayed normally; hidden lines are dotted.</summary>
			Dotted = 12,

			/// <summary><i>Shaded</i>: Surfaces of solids are shaded.</summary>
			Shaded = 13,

			/// <summary><i>Shaded with edges</i>: Surfaces of solids are shaded and their edges are displayed.</summary>
			ShadedWithEdges = 14,
			// Further names used by 003: VISIBLE | LINES is the hidden-line view.
			VISIBLE = HiddenLine,
			LINES = WireLine
		}
		
		/// <summary>Sets the technique to use to display solids in the view.</summary>
		[AdkDescription(typeof(View), "Lines")]
		[Category("Appearance")]
		[DefaultValue(Hide.WireLine)]
		public Hide Lines
		{
			get { return m_hide; }
			set { m_hide = value; }
		}

		/// <summary>Describes methods of indicating whether geometry is not at the <i>active level</i>.</summary>
		[Serializable]
		public enum Fade : byte
		{
			/// <summary>Display non-active-level geometry faded.</summary>
			Full = 0,

			/// <summary>Display non-active-level geometry partially faded.</summary>
			Partial,

			/// <summary>Do not display non-active-level geometry.</summary>
			Omit
		}

		private Fade m_smoothFade;

		/// <summary>Sets how to indicate geometry that is not at the <i>active level</i>.</summary>
		[AdkDescription(typeof(View), "SmoothFade")]
		[Category("Appearance")]
		[DefaultValue(View.Fade.Full)]
		public Fade SmoothFade
		{
			get { return m_smoothFade; }
			set { m_smoothFade = value; }
		}
		
		private string m_inclusionList;

		/// <summary>Sets a list of entities that are to be displayed in the view.</summary>
		/// <remarks>If this has not been set, an empty string is returned.</remarks>
		[Description("The view's inclusion list.")]
		[Category("Appearance")]
		public string InclusionListText
		{
			// Null is never returned; an unset list reads as an empty string.
			get { return m_inclusionList != null ? m_inclusionList : string.Empty; }
			set { m_inclusionList = value; }
		}

		private string m_drawingStyle;

		/// <summary>Sets the view's drawing style list.</summary>
		[Description("The view's drawing style list.")]
		[Category("Appearance")]
		public string DrawingStyle
		{
			get { return m_drawingStyle; }
			set { m_drawingStyle = value; }
		}

		private ViewClip m_clip;

		/// <summary>Sets the clipping behavior for the view.</summary>
		public void SetClip(ViewClip clip)
		{
            // The view keeps its own copy, so later changes to the caller's clip object do not
            // reach it. Null removes clipping.
            m_clip = clip == null ? null : clip.Clone();
		}

		/// <summary>Returns the clipping behavior for the view.</summary>
		public ViewClip GetClip()
		{
			// A copy is handed out, so the caller cannot change the stored clip through it.
			return m_clip != null ? m_clip.Clone() : null;
		}

		#endregion

		#region equality

		/// <summary>Determines whether the specified <see cref="View"/> has the same value.</summary>
		/// <param name="other">The <see cref="View"/> to compare.</param>
		/// <returns><see langword="true"/> if the <see cref="View"/> has the same value; otherwise, <see langword="false"/>.</returns>
		public bool Equals(View other)
		{
			return this == other;
		}

		/// <summary>Determines whether the specified <see cref="System.Object"/> has the same value.</summary>
        /// <param name="obj">The <see cref="System.Object"/> to compare.</param>
		/// <returns><see langword="true"/> if the <see cref="System.Object"/> has the same value; otherwise, <see langword="false"/>.</returns>
        public override bool Equals(object obj)
        {
			// A boxed View of any value passes the type test; any other object, or null, returns
			// false.
			return obj is View && this == (View)obj;
		}

		/// <summary>Returns the hash code for the <see cref="View"/>.</summary>
		/// <returns>The hash code for the <see cref="View"/>.</returns>
		public override int GetHashCode()
		{
			// This hashes exactly the fields that == compares, and uses Angle rather than m_angle,
			// so equal views hash alike. XOR makes field order irrelevant.
			return m_look.GetHashCode() ^ m_round.GetHashCode() ^ m_wheel.GetHashCode() ^ m_distance.GetHashCode() ^
				this.Angle.GetHashCode() ^ m_rotation2d.GetHashCode() ^ m_rotation3d.GetHashCode() ^
				m_centerX.GetHashCode() ^ m_centerY.GetHashCode() ^ m_width.GetHashCode() ^ m_height.GetHashCode() ^
				m_viewType.GetHashCode() ^ m_details.GetHashCode() ^ m_hide.GetHashCode();
		}

        /// <summary>Returns the string description of the <see cref="View"/>.</summary>
        /// <returns>The string description of the <see cref="View"/>.</returns>
        public override string ToString()
        {
			// The culture's list separator is used so the separator can be told apart from the
			// decimal mark in cultures that use a comma.
			string sep = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator;
			return "{" + "View" + " " + this.m_viewType.ToString() + sep +
				this.m_centerX.ToString() + sep + this.m_centerY.ToString() + sep +
				this.Width.ToString() + sep + this.Height.ToString() + sep +
				this.m_rotation2d.ToString() + sep + this.m_rotation3d.ToString() + sep +
				this.m_look.ToString() + sep + this.m_round.ToString() + sep + this.m_wheel.ToString() + sep +
				this.Distance.ToString() + sep + this.Angle.ToString() + sep +
				this.m_details.ToString() + sep + this.m_hide.ToString() +
			"}";
		}

		/// <summary>Checks for equality between two <see cref="View"/>.</summary>
		/// <remarks>
		/// Two views are considered equal if their directions, rotations, and positions are the same. 
		/// Does not account for any other viewing parameters like rendering style, drawing styles, etc.
		/// </remarks>
		/// <param name="a">The <see cref="View"/> on the left of the operator.</param>
		/// <param name="b">The <see cref="View"/> on the right of the operator.</param>
		/// <returns><see langword="true"/>, if the <paramref name="a"/> and <paramref name="b"/> are equal; otherwise, <see langword="false"/>.</returns>
		public static bool operator ==(View a, View b)
        {
			// Clip, colour mode, fade, inclusion list, drawing style and Mirrored are not
			// compared. Views differing only in those are equal.
			return a.m_look == b.m_look
				&& a.m_round == b.m_round
				&& a.m_wheel == b.m_wheel
				&& a.m_distance == b.m_distance
				&& a.Angle == b.Angle
				&& a.m_rotation2d == b.m_rotation2d
				&& a.m_rotation3d == b.m_rotation3d
				&& a.m_centerX == b.m_centerX
				&& a.m_centerY == b.m_centerY
				&& a.m_width == b.m_width
				&& a.m_height == b.m_height
				&& a.m_viewType == b.m_viewType
				&& a.m_details == b.m_details
				&& a.m_hide == b.m_hide;
		}

		/// <summary>Checks for inequality between two <see cref="View"/>.</summary>
		/// <remarks>
		/// Two views are considered unequal if their directions, rotations, or positions are different. 
		/// Doesn't account for any other viewing parameters like rendering style, drawing styles, etc.
		/// </remarks>
		/// <param name="left">The <see cref="View"/> on the left of the operator.</param>
		/// <param name="right">The <see cref="View"/> on the right of the operator.</param>
		/// <returns><see langword="true"/>, if the <paramref name="left"/> and <paramref name="right"/> are unequal; otherwise, <see langword="false"/>.</returns>
		public static bool operator !=(View left, View right)
		{
			return !(left == right);
		}

		#endregion

		/// <summary>
		/// The native routines receive the view state as plain values. The argument order must
		/// match the native signature exactly, and the view type is passed as its int value.
		/// </summary>
		[DllImport("mgdsmt14.dll", EntryPoint = "AdkModelToViewPlane")]
		private static extern void
			AdkModelToViewPlane(out double viewPlaneX, out double viewPlaneY, out double viewPlaneZ, double modelX, double modelY, double modelZ,
			int viewType, double rotation2D, double lookX, double lookY, double lookZ, double round, double wheel, double distance, double angle);

		[DllImport("mgdsmt14.dll", EntryPoint = "AdkViewPlaneToModel")]
		private static extern void
			AdkViewPlaneToModel(out double modelX, out double modelY, out double modelZ, double viewPlaneX, double viewPlaneY, double viewPlaneZ,
			int viewType, double rotation2D, double lookX, double lookY, double lookZ, double round, double wheel, double distance, double angle);

		#region modifiers

		/// <summary>Moves the <see cref="Eye"/> position and sets the <see cref="View.Round"/> and <see cref="View.Wheel"/> angles so that the <see cref="Eye"/> position is aimed at the <see cref="View.Look"/> point.</summary>
		/// <remarks>
		/// If the <paramref name="eye"/> position is too close to the <see cref="Look"/> point, the distance is set to its minimum and the method returns <see langword="false"/>; otherwise, it returns <see langword="true"/>.
		/// </remarks>
		/// <param name="eye">The eye position.</param>
		/// <returns><see langword="false"/>, if the <paramref name="eye"/> position is too close to the view <see cref="Look"/> point; otherwise, <see langword="true"/>.</returns>
		public bool SetEye(Point eye)
		{
			Vector delta = eye - m_look;
			double dx = delta.X, dy = delta.Y, dz = delta.Z;

			// This inverts the eye formula: with dx = 0 and dy > 0, round is 0. Rotation2D is
			// subtracted because Eye adds it back.
			double round = Math.Atan2(-dx, dy);
			// Atan2 gives NaN only for NaN input. In that case the previous angle is kept rather
			// than stored as NaN.
			if (!double.IsNaN(round))
			{
				m_round = round - m_rotation2d;
			}

			// The angle above the x-y plane. An eye straight above the look point gives π/2.
			double wheel = Math.Atan2(dz, Math.Sqrt(dx * dx + dy * dy));
			if (!double.IsNaN(wheel))
			{
				m_wheel = wheel;
			}

			double distance = delta.Length;
			// The distance is clamped before assignment so the Distance setter never throws here.
			// A coincident eye yields false with distance 0.0001.
			bool retVal = distance > MinDistance;
			if (!retVal)
			{
				distance = MinDistance;
			}

			// Round and wheel are already updated even when false is returned.
			this.Distance = distance;
			
			return retVal;
		}

		/// <summary>Sets the 2D rotation to the specified <paramref name="r"/> value (in radians) if the view is 2D; otherwise, sets the 3D rotation.</summary>
		/// <param name="r">Angle to rotate.</param>
		public void SetRotation(double r)
		{
			if (this.Is2D)
			{
				this.m_rotation2d = r;
			}
			else
			{
				this.m_rotation3d = r;
			}
		}

		/// <summary>Sets the location of the <see cref="Dravarel.Adk.View.TopLeft"/> viewable corner, and the width and height of the view.</summary>
		/// <param name="topleft">The view <see cref="Dravarel.Adk.View.TopLeft"/> corner.</param>
		/// <remarks>Rotation will be preserved.</remarks>
		/// <remarks>This is relative to the view plane and, therefore, independent of the model orientation and view direction.</remarks>
		public void SetTopLeft(Point topleft)
		{
			// The opposite corner must be read before Center changes, because BottomRight is
			// derived from Center. It stays fixed while the given corner moves.
			Vector v = this.BottomRight - topleft;
			this.Center = topleft + v / 2.0;
			this.Width = v.Dot(this.UnitW);
			// UnitH points up, and the vector from top-left to bottom-right points down, so the
			// height is negated to come out positive.
			this.Height = -v.Dot(this.UnitH);
		}

		/// <summary>Sets the location of the <see cref="Dravarel.Adk.View.TopRight"/> viewable corner, and the width and height of the view.</summary>
		/// <param name="topright">The view <see cref="Dravarel.Adk.View.TopRight"/> corner.</param>
		/// <remarks>Rotation will be preserved.</remarks>
		/// <remarks>This is relative to the view plane and, therefore, independent of the model orientation and view direction.</remarks>
		public void SetTopRight(Point topright)
		{
			Vector v = this.BottomLeft - topright;
			this.Center = topright + v / 2.0;
			this.Width = -v.Dot(this.UnitW);
			this.Height = -v.Dot(this.UnitH);
		}

		/// <summary>Sets the location of the <see cref="Dravarel.Adk.View.BottomLeft"/> viewable corner, and the width and height of the view.</summary>
		/// <param name="bottomleft">The view <see cref="Dravarel.Adk.View.BottomLeft"/> corner.</param>
		/// <remarks>Rotation will be preserved.</remarks>
		/// <remarks>This is relative to the view plane and, therefore, independent of the model orientation and view direction.</remarks>
		public void SetBottomLeft(Point bottomleft)
		{
			Vector v = this.TopRight - bottomleft;
			this.Center = bottomleft + v / 2.0;
			this.Width = v.Dot(this.UnitW);
			this.Height = v.Dot(this.UnitH);
		}

		/// <summary>Sets the location of the <see cref="Dravarel.Adk.View.BottomRight"/> viewable corner, and the width and height of the view.</summary>
		/// <param name="bottomright">The view <see cref="Dravarel.Adk.View.BottomRight"/> corner.</param>
		/// <remarks>Rotation will be preserved.</remarks>
		/// <remarks>This is relative to the view plane and, therefore, independent of the model orientation and view direction.</remarks>
		public void SetBottomRight(Point bottomright)
		{
			Vector v = this.TopLeft - bottomright;
			this.Center = bottomright + v / 2.0;
			this.Width = -v.Dot(this.UnitW);
			this.Height = v.Dot(this.UnitH);
		}

		#endregion
		#region queries

		/// <summary>Returns the coordinates of a point in the view plane to which a specified <paramref name="modelPoint"/> will map when this <see cref="View"/> is rendered.</summary>
		/// <param name="modelPoint">The 3D point in model space.</param>
		/// <returns>The 3D point with respect to the view plane.</returns>
		public Point ToViewPlane(Point modelPoint)
		{
			double x, y, z;
			AdkModelToViewPlane(out x, out y, out z, modelPoint.X, modelPoint.Y, modelPoint.Z, (int)this.m_viewType, this.m_rotation2d, this.m_look.X, this.m_look.Y, this.m_look.Z, this.m_round, this.m_wheel, this.Distance, this.Angle);
			return new Point(x, y, z);
		}

		/// <summary>Returns the point in model space that maps to a specified <paramref name="viewPlanePoint"/> in the view plane when this view is rendered.</summary>
		/// <param name="viewPlanePoint">The 3D point with respect to the view plane.</param>
		/// <returns>The 3D point in model space.</returns>
		public Point ToModel(Point viewPlanePoint)
		{
			double x, y, z;
			AdkViewPlaneToModel(out x, out y, out z, viewPlanePoint.X, viewPlanePoint.Y, viewPlanePoint.Z, (int)this.m_viewType, this.m_rotation2d, this.m_look.X, this.m_look.Y, this.m_look.Z, this.m_round, this.m_wheel, this.Distance, this.Angle);
			return new Point(x, y, z);
		}

		/// <summary>Sets only the center, width and height of the view so that a specified <paramref name="extent"/> exactly fits in it.</summary>
		/// <param name="extent">The extent to fit into the view.</param>
		/// <remarks>To set the fitting extent precisely, first set any <see cref="Dravarel.Adk.View.Angle"/>, and then call <see cref="Dravarel.Adk.View.SetAngleToFit(Extent)"/> or <see cref="Dravarel.Adk.View.SetDistanceToFit(Extent)"/> depending on the <see cref="Dravarel.Adk.View.ViewType">view type</see>.</remarks>
		public void SetExtentToFit(Extent extent)
		{
			if (extent.IsDegenerate)
			{
				throw new System.ArgumentOutOfRangeException("extent");
			}

			// Corners are measured from the view-plane origin, then expressed along the rotated
			// width and height axes.
			Point origin = new Point(0, 0, 0);
			Vector v1 = this.UnitW;
			Vector v2 = this.UnitH;

			Extent extentAligned = Extent.Nothing();
			// All 8 corners of the extent are projected, and the 2D bounds of their images are
			// collected.
			for (int index = 0; index < 8; ++index)
			{
				Vector v = this.ToViewPlane(extent.GetCorner(index)) - origin;
				extentAligned += new Point(v1.Dot(v), v2.Dot(v), 0.0);
			}

			// The order matters: SetBottomLeft keeps the old top-right corner, then SetTopRight
			// keeps the new bottom-left corner, so both bounds end up applied.
			this.SetBottomLeft(origin + v1 * extentAligned.Lo.X + v2 * extentAligned.Lo.Y);
			this.SetTopRight(origin + v1 * extentAligned.Hi.X + v2 * extentAligned.Hi.Y);
		}

		/// <summary>Sets the angle of the pyramid of view, <see cref="View.Angle"/>, just wide enough so that a specified <paramref name="extent"/> exactly fits in it.</summary>
		/// <param name="extent"> The extent to fit into the view.</param>
		/// <returns><see langword="true"/>, if the angle of the pyramid of view is set within the <see cref="View"/> hard limits, of betwen 0.1 and 179.9 degrees; otherwise, <see langword="false"/> value.</returns>
		/// <exception cref="System.InvalidOperationException">This <see cref="View"/> is not a perspective view.</exception>
		public bool SetAngleToFit(Extent extent)
		{
			if (!this.IsPerspective)
			{
				throw new InvalidOperationException("This View is not a perspective view.");
			}

			// Centre, size and angle are reset to a known frame so the projected coordinates can
			// be scaled back to an angle. An angle of 2·atan(1) is π/2.
			m_centerX = 0.0;
			m_centerY = 0.0;
			this.Width = DefaultWidth;
			this.Height = DefaultHeight;
			m_angle = 2.0 * Math.Atan(1.0);

			Point origin = new Point(0, 0, 0);
			Vector v1 = this.UnitW;
			Vector v2 = this.UnitH;

			Extent extentAligned = Extent.Nothing();
			for (int index = 0; index < 8; ++index)
			{
				Vector v = this.ToViewPlane(extent.GetCorner(index)) - origin;
				extentAligned += new Point(v1.Dot(v), v2.Dot(v), v.Z);
			}

			// A projected corner with z at or below zero cannot be fitted; the widest angle is set
			// and false is returned.
			if (extentAligned.Lo.Z <= 0.0)
			{
				m_angle = View.MaxAngle;
				return false;
			}

			// Half the largest projected extent is taken over 500. For example, 500 gives
			// 2·atan(1) = π/2, and 250 gives about 0.927 radians.
			m_angle = 2.0 * Math.Atan(Math.Max(-Math.Min(extentAligned.Lo.X, extentAligned.Lo.Y), Math.Max(extentAligned.Hi.X, extentAligned.Hi.Y)) / (DefaultDistance / 2.0));

			if (m_angle < View.MinAngle)
			{
				m_angle = View.MinAngle;
				return false;
			}

			if (m_angle > View.MaxAngle)
			{
				m_angle = View.MaxAngle;
				return false;
			}

			return true;
		}

		/// <summary>Sets the distance between the eye and the look point so that a specified <paramref name="extent"/> exactly fits in the view.</summary>
		/// <param name="extent">The extent to fit into the view.</param>
		/// <returns><see langword="true"/>, if the distance is set within the  <see cref="View"/> hard limits, of not less than 0.0001; otherwise, <see langword="false"/>value.</returns>
		/// <exception cref="System.InvalidOperationException">This <see cref="View"/> is not a perspective view.</exception>
		public bool SetDistanceToFit(Extent extent)
		{
			if (!this.IsPerspective)
			{
				throw new InvalidOperationException("This View is not a perspective view.");
			}

			// Size and centre are reset so the four pyramid edges are built from a fixed 1000 ×
			// 1000 frame.
			this.Width = DefaultWidth;
			this.Height = DefaultHeight;
			m_centerX = 0.0;
			m_centerY = 0.0;

			Vector W = this.UnitW * Width / 2.0;
			Vector H = this.UnitH * Height / 2.0;
			// This is the depth at which a 1000-wide frame subtends Angle, so the corners below
			// lie on the pyramid edges.
			Vector V = new Vector(0.0, 0.0, DefaultWidth / 2.0 / Math.Tan(this.Angle / 2.0));

			Point eye = this.Eye;
			Vector normal = m_look - eye;
			normal.Normalize();
			Vector n0 = this.ToModel(this.Center - W - H + V) - eye,
				n1 = this.ToModel(this.Center + W - H + V) - eye,
				n2 = this.ToModel(this.Center - W + H + V) - eye,
				n3 = this.ToModel(this.Center + W + H + V) - eye;
			// The cross products of adjacent edge rays give the normals of the four side planes of
			// the view pyramid.
			Vector[] normals = new Vector[] { n2.Cross(n3), n3.Cross(n1), n1.Cross(n0), n0.Cross(n2) };

			// Setting the offset to minus the default makes Distance read 0, so the loop keeps the
			// largest distance any corner needs.
			m_distance = -DefaultDistance;
			for (int index = 0; index < 8; ++index)
			{
				Vector delta = m_look - extent.GetCorner(index);

				foreach (Vector vector in normals)
				{
					// This is the eye distance at which the corner lies on this side plane. It is
					// taken only if it exceeds the distance so far.
					double projectedDistance = vector.Dot(delta) / vector.Dot(normal);
					if (projectedDistance > this.Distance)
					{
						m_distance = projectedDistance - DefaultDistance;
					}
				}
			}

			// Any result below the minimum, including the starting 0, is raised to 0.0001 and
			// reported as false.
			if (this.Distance < MinDistance)
			{
				this.Distance = MinDistance;
				return false;
			}
			else
            {
				return true;
            }

		}

		#endregion
	}
}
