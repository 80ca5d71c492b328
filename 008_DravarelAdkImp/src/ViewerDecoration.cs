/*
 * Designer component holding viewer decoration settings: which scroll bars, thumbwheels and zoom
 * bar show, where the buttons sit, the nudge mode and step sizes, and the scroll bar limits. Each
 * setter returns early when the value is unchanged and otherwise stores it and raises
 * PropertyChanged with the property's name, so listeners hear only real changes. The constructor
 * sets the six nudge steps to the values their DefaultValue attributes declare; the booleans and
 * both enums start at their zero values, which equal their declared defaults of false, Top and
 * Swing. The four scroll limits have no DefaultValue and start at 0.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing.Design;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Dravarel.Adk.UI;

namespace Dravarel.AdkImp
{
    public class ViewerDecoration : Component
    {
        /// <summary>
        /// The Category, DefaultValue and Description attributes only shape the property grid and
        /// designer serialization; they do not set the field.
        /// </summary>
        [Category("Appearance")]
        [DefaultValue(false)]
        [Description("Whether to display a horizontal scroll bar")]
        public bool HorizontalScroll
        {
            // MarshalAs U1 passes the bool as a single byte on both the getter's return and the
            // setter's parameter.
            [return: MarshalAs(UnmanagedType.U1)]
            get { return m_horizontalScroll; }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                // Setting the current value raises nothing, so repeated assignments from bindings
                // do not cause repeated notifications.
                if (value == m_horizontalScroll)
                    return;
                m_horizontalScroll = value;
                // The string is what handlers receive as the property name; it has to be kept
                // equal to the property name if either is renamed.
                raise_PropertyChanged(this, new PropertyChangedEventArgs("HorizontalScroll"));
            }
        }
        [Category("Appearance")]
        [Description("Whether to display a vertical scroll bar")]
        [DefaultValue(false)]
        public bool VerticalScroll
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get { return m_verticalScroll; }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                if (value == m_verticalScroll)
                    return;
                m_verticalScroll = value;
                raise_PropertyChanged(this, new PropertyChangedEventArgs("VerticalScroll"));
            }
        }
        [Category("Appearance")]
        [Description("Whether to display the Round thumbwheel")]
        [DefaultValue(false)]
        public bool RoundThumbwheel
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get { return m_roundThumbwheel; }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                // Same pattern as the scroll bar flags: compare, store, then notify.
                if (value == m_roundThumbwheel)
                    return;
                m_roundThumbwheel = value;
                raise_PropertyChanged(this, new PropertyChangedEventArgs("RoundThumbwheel"));
            }
        }
        [DefaultValue(false)]
        [Category("Appearance")]
        [Description("Whether to display the Wheel thumbwheel")]
        public bool WheelThumbwheel
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get { return m_wheelThumbwheel; }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                if (value == m_wheelThumbwheel)
                    return;
                m_wheelThumbwheel = value;
                raise_PropertyChanged(this, new PropertyChangedEventArgs("WheelThumbwheel"));
            }
        }
        [Category("Appearance")]
        [DefaultValue(false)]
        [Description("Whether to display the Zoom scale control")]
        public bool ZoomBar
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get { return m_zoomBar; }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                if (value == m_zoomBar)
                    return;
                m_zoomBar = value;
                raise_PropertyChanged(this, new PropertyChangedEventArgs("ZoomBar"));
            }
        }
        [Description("Define where on the Viewer the buttons and Zoom Bar appear")]
        [DefaultValue(ButtonOrientation.Top)]
        [Category("Appearance")]
        public ButtonOrientation qButtonOrientation
        {
            // ButtonOrientation.Top is the enum's first member, so a new decoration already
            // matches the declared default without the constructor setting it.
            get { return m_buttonOrientation; }
            set
            {
                if (value == m_buttonOrientation)
                    return;
                m_buttonOrientation = value;
                // The name passed keeps the q prefix, matching the property as declared.
                raise_PropertyChanged(this, new PropertyChangedEventArgs("qButtonOrientation"));
            }
        }
        [Category("Appearance")]
        [DefaultValue(NudgeMode.Swing)]
        [Description("Sets the nudging mode for any nudge buttons")]
        public NudgeMode qNudgeMode
        {
            // NudgeMode.Swing is the first member, so the unset field equals the declared default.
            get { return m_nudgeMode; }
            set
            {
                if (value == m_nudgeMode)
                    return;
                m_nudgeMode = value;
                raise_PropertyChanged(this, new PropertyChangedEventArgs("qNudgeMode"));
            }
        }
        /// <summary>
        /// Behaves like the other display flags; only the stored bool changes here, and whatever
        /// reads it decides what inverting means.
        /// </summary>
        [Category("Appearance")]
        [DefaultValue(false)]
        [Description("Reverse the meaning of left and right spins of the Wheel and Round thumbwheels")]
        public bool InvertThumbwheel
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get { return m_invertThumbwheel; }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                if (value == m_invertThumbwheel)
                    return;
                m_invertThumbwheel = value;
                raise_PropertyChanged(this, new PropertyChangedEventArgs("InvertThumbwheel"));
            }
        }
        /// <summary>
        /// DefaultValue only tells the designer what not to serialize and what Reset restores; the
        /// constructor is what sets 5.
        /// </summary>
        [Description("??? Default: 5°")]
        [DefaultValue(5d)]
        [Category("Behavior")]
        public double NudgeSwing
        {
            get { return m_nudgeSwing; }
            set
            {
                // Equality is exact, so assigning 5.0 after 5.0 is silent, while any different
                // double, however close, raises the event.
                if (value == m_nudgeSwing)
                    return;
                m_nudgeSwing = value;
                raise_PropertyChanged(this, new PropertyChangedEventArgs("NudgeSwing"));
            }
        }
        [Category("Behavior")]
        [Description("??? Default: 10 mm")]
        [DefaultValue(10d)]
        public double NudgeMove
        {
            get { return m_nudgeMove; }
            set
            {
                // The step is stored as given; no range check is made, so zero or negative steps
                // are accepted.
                if (value == m_nudgeMove)
                    return;
                m_nudgeMove = value;
                raise_PropertyChanged(this, new PropertyChangedEventArgs("NudgeMove"));
            }
        }
        [DefaultValue(2d)]
        [Category("Behavior")]
        [Description("??? Default: 2")]
        public double NudgeZoom
        {
            get { return m_nudgeZoom; }
            set
            {
                // Operands are in the other order here, which makes no difference to the result.
                if (m_nudgeZoom == value)
                    return;
                m_nudgeZoom = value;
                raise_PropertyChanged(this, new PropertyChangedEventArgs("NudgeZoom"));
            }
        }
        [Category("Behavior")]
        [DefaultValue(30d)]
        [Description("??? Default: 30°")]
        public double NudgeSwingShift
        {
            get { return m_nudgeSwingShift; }
            set
            {
                // The Shift step defaults to 30 against 5 for the plain swing step, both set in
                // the constructor.
                if (m_nudgeSwingShift == value)
                    return;
                m_nudgeSwingShift = value;
                raise_PropertyChanged(this, new PropertyChangedEventArgs("NudgeSwingShift"));
            }
        }
        [DefaultValue(100d)]
        [Category("Behavior")]
        [Description("??? Default: 100 mm")]
        public double NudgeMoveShift
        {
            get { return m_nudgeMoveShift; }
            set
            {
                // Defaults to 100 against 10 for the plain move step.
                if (m_nudgeMoveShift == value)
                    return;
                m_nudgeMoveShift = value;
                raise_PropertyChanged(this, new PropertyChangedEventArgs("NudgeMoveShift"));
            }
        }
        [Description("??? Default: 2")]
        [DefaultValue(2d)]
        [Category("Behavior")]
        public double NudgeZoomShift
        {
            get { return m_nudgeZoomShift; }
            set
            {
                // Defaults to 2, the same as the plain zoom step.
                if (m_nudgeZoomShift == value)
                    return;
                m_nudgeZoomShift = value;
                raise_PropertyChanged(this, new PropertyChangedEventArgs("NudgeZoomShift"));
            }
        }
        /// <summary>
        /// Without a DefaultValue the designer treats any value as set and serializes it; a new
        /// decoration starts at 0.
        /// </summary>
        [Category("Behavior")]
        [Description("The view coordinate of the left end of the horizontal scroll bar")]
        public double HorizontalScrollLeftLimit
        {
            get { return m_horizontalScrollLeftLimit; }
            set
            {
                if (value == m_horizontalScrollLeftLimit)
                    return;
                // The left and right limits are stored independently, with no check that left is
                // less than right.
                m_horizontalScrollLeftLimit = value;
                raise_PropertyChanged(this, new PropertyChangedEventArgs("HorizontalScrollLeftLimit"));
            }
        }
        [Description("The view coordinate of the right end of the horizontal scroll bar")]
        [Category("Behavior")]
        public double HorizontalScrollRightLimit
        {
            get { return m_horizontalScrollRightLimit; }
            set
            {
                if (value == m_horizontalScrollRightLimit)
                    return;
                m_horizontalScrollRightLimit = value;
                raise_PropertyChanged(this, new PropertyChangedEventArgs("HorizontalScrollRightLimit"));
            }
        }
        [Category("Behavior")]
        [Description("The view coordinate of the bottom of the vertical scroll bar")]
        public double VerticalScrollBottomLimit
        {
            get { return m_verticalScrollBottomLimit; }
            set
            {
                // Like the horizontal limits, bottom and top are not checked against each other.
                if (value == m_verticalScrollBottomLimit)
                    return;
                m_verticalScrollBottomLimit = value;
                raise_PropertyChanged(this, new PropertyChangedEventArgs("VerticalScrollBottomLimit"));
            }
        }
        [Category("Behavior")]
        [Description("The view coordinate of the top of the vertical scroll bar")]
        public double VerticalScrollTopLimit
        {
            get { return m_verticalScrollTopLimit; }
            set
            {
                if (value == m_verticalScrollTopLimit)
                    return;
                m_verticalScrollTopLimit = value;
                raise_PropertyChanged(this, new PropertyChangedEventArgs("VerticalScrollTopLimit"));
            }
        }
        [Category("Behavior")]
        [Description("Some property has changed")]
        public event PropertyChangedEventHandler PropertyChanged
        {
            // Synchronized accessors lock on the instance, so concurrent add and remove calls do
            // not lose a handler while combining.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { this.m_propertyChanged = (PropertyChangedEventHandler)Delegate.Combine(this.m_propertyChanged, value); }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { this.m_propertyChanged = (PropertyChangedEventHandler)Delegate.Remove(this.m_propertyChanged, value); }
        }
        public ViewerDecoration()
        {
            // The flag stays true only if the body is left by an exception; the component then
            // disposes itself before the exception propagates.
            bool flag = true;
            try
            {
                // These six values must stay equal to the DefaultValue attributes above, or the
                // designer will serialize or reset to the wrong values.
                m_nudgeSwing = 5d;
                m_nudgeMove = 10d;
                m_nudgeZoom = 2d;
                m_nudgeSwingShift = 30d;
                m_nudgeMoveShift = 100d;
                m_nudgeZoomShift = 2d;
                flag = false;
            }
            finally
            {
                if (flag)
                {
                    Dispose(true);
                }
            }
        }

        /// <summary>
        /// Written only by the synchronized event accessors, and read once per raise.
        /// </summary>
        private PropertyChangedEventHandler m_propertyChanged;

        /// <summary>
        /// The four scroll limits, in view coordinates, starting at 0.
        /// </summary>
        private double m_horizontalScrollLeftLimit;
        private double m_horizontalScrollRightLimit;
        private double m_verticalScrollBottomLimit;
        private double m_verticalScrollTopLimit;
        /// <summary>
        /// The six nudge steps, each set in the constructor to its declared default.
        /// </summary>
        private double m_nudgeSwing;
        private double m_nudgeMove;
        private double m_nudgeZoom;
        private double m_nudgeSwingShift;
        private double m_nudgeMoveShift;
        private double m_nudgeZoomShift;
        /// <summary>
        /// The display flags, all starting false to match their DefaultValue(false).
        /// </summary>
        private bool m_horizontalScroll;
        private bool m_verticalScroll;
        private bool m_roundThumbwheel;
        private bool m_wheelThumbwheel;
        private bool m_zoomBar;
        private bool m_invertThumbwheel;
        private ButtonOrientation m_buttonOrientation;
        private NudgeMode m_nudgeMode;

        // Methods
        [SpecialName]
        protected void raise_PropertyChanged(object value0, PropertyChangedEventArgs value1)
        {
            // Read once into a local so the null test and the call use the same delegate even if a
            // handler is removed on another thread in between.
            PropertyChangedEventHandler handler = this.m_propertyChanged;
            if (null != handler)
            {
                handler(value0, value1);
                return;
            }
        }
    }
}

namespace Dravarel.AdkImp
{
    /// <summary>Where on the viewer the buttons and zoom bar appear.</summary>
    public enum ButtonOrientation { Top, Bottom, Left, Right }

    /// <summary>What the nudge buttons do.</summary>
    public enum NudgeMode { Swing, Move, Zoom }
}
