/*
 * Routes mouse, keyboard and Windows Forms drag-and-drop events from a set of Viewer controls to a
 * stack of ICommand objects keyed by integer level, where the highest level is the current
 * command. Pointer movement queues a hover snap on a Snapper; its HoverFeedback callback builds a
 * list of candidate hits or traced paths that the cycle key steps through, draws markers and
 * guides into overlay sets, and starts a timer that later turns the chosen hit into wave guides.
 * An AwaitingState machine tracks click, drag, double-click and drop gestures, snapping on the
 * spot and calling OnSnap, OnClick, OnDoubleClick or OnDrag on the command. A drag may hand input
 * to another ISnapHandler until the button is released. Settings come from an optional provider
 * merged with built-in defaults, then pass through the active handler's GetSettings. Every overlay
 * set must hold one overlay per viewer, so adding or removing a viewer updates all of them.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using System.Windows.Forms;
using Dravarel.Adk;
using Dravarel.Adk.UI.Advanced;
using Dravarel.Adk.UI.Controls;
using Dravarel.AdkImp;

namespace Dravarel.Adk.UI
{
    /// <summary>
    /// A command processor for arbitrary interactive work. More than one command
    /// may be registered at any one time. Commands are not self-activating.
    /// </summary>
	[Serializable]
    [Description("A command processor for interactions within one or more Viewers")]
    [DefaultEvent("HoverFeedback")]
    [DefaultProperty("Viewers")]
	public class CommandProcessor : System.ComponentModel.Component, ICommandProcessor
    {
        /// <summary>
        /// Created by InitializeComponent and disposed in Dispose together with any components
        /// added to it.
        /// </summary>
        private System.ComponentModel.Container components;
        [NonSerialized]
        private PerCommand currentCommand;
        [NonSerialized]
        private ISnapHandler currentSnapHandler;   // an ICommand or potentially a drop target
        /// <summary>
        /// Created on first use by the Viewers getter and set back to null in Dispose after every
        /// viewer has been disengaged.
        /// </summary>
        private ViewerCollection viewers;
        private OverlaySetCollection overlaySets;
        /// <summary>
        /// Plane for command drag overlays.
        /// </summary>
        private OverlaySet dragOverlaySet = new OverlaySet();
        /// <summary>
        /// The set of commands, ordered by level, with commands of higher precedence coming
        /// later in the list.
        /// </summary>
        [NonSerialized]
        private SortedList<int, PerCommand> commandsByLevel = new SortedList<int, PerCommand>();
        /// <summary>
        /// The last point sent to any command is kept for use as a default "reference point"
        /// in provisional snapping: it is returned as the reference point by our own implementation
        /// of a snap settings interface.
        /// </summary>
        private Point lastPointSentToAnyCommand = new Point(0, 0, 0);
        /// <summary>
        /// The button that started the current gesture; MouseUp ignores every other button, and a
        /// second press counts towards a double click only if it uses this button.
        /// </summary>
        private MouseButtons activeButton;
        /// <summary>
        /// Screen position of the press that began the gesture; closePoint centres its tolerance
        /// box here, and sendSnap uses it as the screen position of the new wave point.
        /// </summary>
        private System.Drawing.Point activeScreenPosition;
        /// <summary>
        /// Tick count of the first press, reset at the second press of a double click;
        /// tryDoubleClickState measures the remaining double-click time from it.
        /// </summary>
        private int activeTickCount;
        /// <summary>
        /// Snap result captured at mouse down and passed again to OnClick, OnDoubleClick and
        /// OnDrag; it is cleared each time the state returns to Snap.
        /// </summary>
        private Snapper.SnapEventArgsAndGuides activeSnapEventArgs;
        [NonSerialized]
        private Dravarel.Adk.UI.Controls.Viewer hoverViewer;
        [NonSerialized]
        private Snapper snapper;
        private Keys cycleKeyData = Keys.Space;
        [NonSerialized]
        private DragEventArgs latestDragEventArgs;
        /// <summary>
        /// Zero or NaN means the radius is derived from the primary screen; see SnapRadius.
        /// </summary>
        private double snapRadius;
        /// <summary>
        /// Receives framework drag-and-drop hovers and drops; unlike currentSnapHandler it is never
        /// a command.
        /// </summary>
        private ISnapHandler dropTarget;            // a non-command for drag and drop
        /// <summary>
        /// Built on first read of GuideAngles and returned as a mutable list, so callers can add or
        /// remove directions in place.
        /// </summary>
        private List<Vector> guideAngles;
        private Image lastPositionMarker;
        /// <summary>
        /// Built-in defaults; also returned directly by CommandSettings and SnapperSettings when no
        /// command or handler is active.
        /// </summary>
        private SnapSettings snapSettings;
        private ICommandSettingsProvider commandSettingsProvider;
        /// <summary>
        /// Reset to null whenever the provider changes, so the next CachedSettings read rebuilds
        /// it.
        /// </summary>
        private ICommandSettings cachedSettings;
        private bool enableGuides = true;
        private string guideLabelParallel = resources_adkctls.GuideLabelParallel;
        private string guideLabelExtension = resources_adkctls.GuideLabelExtension;
        private string guideLabelAngleFormat = "F1";
        /// <summary>
        /// Converts radians to the label unit; the default gives degrees, so an angle of pi/2 is
        /// shown as 90.
        /// </summary>
        private double guideLabelUnit = 180/Math.PI;
        /// <summary>
        /// Snap: idle hovering. ClickOrDrag: button down, waiting for release or movement.
        /// DoubleClick: released, waiting for a second press. DoubleDrag: second press held.
        /// InDragHandler: OnDrag is running. Drop: a handler returned by OnDrag receives hovers
        /// until release.
        /// </summary>
        private enum AwaitingState
        {
            Snap, ClickOrDrag, DoubleClick, DoubleDrag, InDragHandler, Drop
        };
        private AwaitingState state = AwaitingState.Snap;
        /// <summary>
        /// One-shot timer whose interval is set to the double-click time left; when it fires, the
        /// double-click window closes.
        /// </summary>
        private System.Windows.Forms.Timer doubleClickTimer = new System.Windows.Forms.Timer();
        /// <summary>
        /// Limits OnHover delivery to about one call per 55 ms while the pointer moves; queueHover
        /// arms it and deliverDeferredHover stops it.
        /// </summary>
        private System.Windows.Forms.Timer hoverDeferredTimer = new System.Windows.Forms.Timer();
        /// <summary>
        /// The drop effect the hover or drop handler last chose; it is written back into
        /// DragEventArgs so the cursor keeps showing that effect between deferred deliveries.
        /// </summary>
        private DragDropEffects lastDropEffect;
        /// <summary>
        /// The newest deferred hover, which replaces any older one not yet delivered, so only the
        /// latest pointer position reaches OnHover.
        /// </summary>
        private SnapEventArgs hoverDeferredEventArgs;
        private Dravarel.Adk.UI.Controls.Viewer hoverDeferredViewer;
        /// <summary>
        /// Kept after delivery so that snapper_HoverFeedback can send OnHoverSnap to the handler
        /// that received the matching OnHover; only cancelDeferredHover clears it.
        /// </summary>
        private ISnapHandler hoverDeferredHandler;
        private int hoverDeferredStartTick;

        /// <summary>
        /// One snap candidate: the end hit with its feedback, plus an optional trace start hit and
        /// direction. A null start means a plain hit with no traced path.
        /// </summary>
        class PathOrJump
        {
            public Hit start;
            public HitWithFeedback end;
            public bool forwards;
            public PathOrJump(Hit start, HitWithFeedback end, bool forwards)
            {
                this.start = start;
                this.end = end;
                this.forwards = forwards;
            }
        }
        /// <summary>
        /// Candidates from the latest hover feedback in display order; index 0 is offered first and
        /// the cycle key moves hoverSnapCycleIndex round them.
        /// </summary>
        private List<PathOrJump> hoverSnapPathsJumpsAndHits = new List<PathOrJump>(12);
        private System.Drawing.Point hoverScreenPosition;
        /// <summary>
        /// The full hover result the candidates came from, or null when it gave none; snap() reuses
        /// a candidate only while this is set.
        /// </summary>
        private FullHoverSnapEventArgs hoverSnapFullHitData;
        private int hoverSnapCycleIndex;
        /// <summary>
        /// Started after each hover feedback with an interval of 1.5 times the double-click time,
        /// e.g. 750 ms for a 500 ms setting, so wave guides appear only once the pointer rests on a
        /// snap.
        /// </summary>
        private System.Windows.Forms.Timer hoverGuideWaveTimer = new System.Windows.Forms.Timer();
        /// <summary>
        /// Hits where the current trace starts, or null when no trace start exists; PathStartHits
        /// recomputes them when the command's TraceFrom changes.
        /// </summary>
        private Hit[] pathStartHits;
        /// <summary>
        /// The TraceFrom value pathStartHits was last derived from; resetting it to null forces a
        /// fresh comparison on the next PathStartHits read.
        /// </summary>
        private Point? pathLastTracefrom;
        /// <summary>
        /// Screen position of the last wave point; the wave timer does nothing more until the
        /// pointer has moved well away from it.
        /// </summary>
        private System.Drawing.Point? hoverGuideScreenPosition;

        /// <summary>
        /// Counts only guides reported by the snapper itself, leaving out guides this class
        /// constructed, such as extensions, parallels and angle guides.
        /// </summary>
        private static int numRealGuides(Guide[] guides)
        {
            int r = 0;
            foreach (Guide g in guides)
                if (g.Source == GuideSource.Snapper)
                    r++;
            return r;
        }

        /// <summary>
        /// Compares squared distances to avoid a square root, so the pointer must move more than 2r
        /// pixels. With r = 5 the threshold is 100: an offset of (8,7) gives 113 and passes, while
        /// (6,8) gives exactly 100 and fails.
        /// </summary>
        private static bool mouseMovedFarEnoughForGuides(System.Drawing.Point a, System.Drawing.Point b, double r)
        {
            int x = a.X - b.X;
            int y = a.Y - b.Y;
            return x*x+y*y > 4*r*r;
        }

        private void hoverGuideWaveTimer_Tick(Object sender, EventArgs e)
        {
            // The timer is used as a one-shot delay, so it is stopped before anything else runs.
            hoverGuideWaveTimer.Stop();
            if (hoverGuideScreenPosition != null && !mouseMovedFarEnoughForGuides(hoverScreenPosition, hoverGuideScreenPosition.Value, CommandSettings.SnapRadius))
                return;
            if (!EnableGuides)
                return;
            // The cycle index is checked against the candidate count because the list can be
            // cleared by a new hover between the timer starting and firing.
            if (currentCommand != null && hoverSnapCycleIndex < hoverSnapPathsJumpsAndHits.Count )
            {
                if (!Dravarel.Adk.UI.Snapper.guidelinesAreRequired(SnapperSettings.HitGeometry))
                    return;
                // Guides are built from whichever candidate the cycle key currently selects, not
                // always the first one.
                HitWithFeedback final = hoverSnapPathsJumpsAndHits[hoverSnapCycleIndex].end;

                switch (final.m_snapCode)
                {
                    // For these snap codes the hit lies on real segments, so only their extension
                    // and parallel guides are added; no wave point is created and the reference
                    // point stays the same.
                    case SnapResult.s_solid_botNorth:
                    case SnapResult.s_solid_botTanAdj:
                    case SnapResult.s_solid_botTanCoin:
                    case SnapResult.s_solid_botTanOpp:
                    case SnapResult.s_solid_bottangent:
                    case SnapResult.s_solid_topNorth:
                    case SnapResult.s_solid_topTanAdj:
                    case SnapResult.s_solid_toptangent:
                    case SnapResult.s_wireMesh:
                        addContributingSegments(final.m_hit, final.m_guides);
                        break;
                    // These codes add segment guides and also make the hit a wave point with one
                    // guide per GuideAngles direction.
                    case SnapResult.s_mesh_botTanAdj:
                    case SnapResult.s_mesh_botTanCoin:
                    case SnapResult.s_solid_top:
                        addWavePoint(final.m_hit, final.m_guides, hoverScreenPosition);
                        break;
                    // These codes need at least one snapper guide before a wave point is made, and
                    // s_toptangent below needs two; this matches minRealLinesNeeded.
                    case SnapResult.s_mesh_botNorth:
                    case SnapResult.s_mesh_bottangent:
                    case SnapResult.s_mesh_topNorth:
                        if (numRealGuides(final.m_guides) < 1)
                            break;
                        addWavePoint(final.m_hit, final.m_guides, hoverScreenPosition);
                        break;
                    case SnapResult.s_toptangent:
                        if (numRealGuides(final.m_guides) < 2)
                            break;
                        addWavePoint(final.m_hit, final.m_guides, hoverScreenPosition);
                        break;
                    default:
                        break;
                }
                // A throwaway overlay set, one overlay per viewer, used to flash the pending
                // guides and then fade them to zero opacity; it is disposed when the flash ends.
                using (OverlaySet overlaySet = new OverlaySet())
                {
                    foreach (Dravarel.Adk.UI.Controls.Viewer v in Viewers)
                        overlaySet.Add(v.Overlays.Create());
                    overlaySet.Erase();
                    overlaySet.SetOpacity(1.0);
                    foreach (Guide g in currentCommand.PendingGuides)
                    {
                        drawGuide(overlaySet, g, final.m_feedbackPoint, false);
                    }
                    overlaySet.Render();
                    // Blocks the calling thread for the flash time so the guides stay visible
                    // before the opacity drops.
                    System.Threading.Thread.Sleep(guideFlashMilliseconds());
                    overlaySet.SetOpacity(0.0);
                    overlaySet.Render();
                }
                // Merges the new guides into the command's snapper guides, skipping any that are
                // collinear with existing ones, so later hovers and normal snaps can snap to them.
                currentCommand.movePendingToSnapperGuides();
            }
        }

        /// <summary>
        /// For each straight snapper guide (bulge 0 on its first arc), adds an extension along the
        /// same polyline anchored at the hit, and a parallel line through the reference point with
        /// the same direction vector. For example, segment (0,0)-(10,0) with reference point (5,5)
        /// gives the parallel (5,5)-(15,5). Arc guides are skipped.
        /// </summary>
        private void addContributingSegments(Hit h, Guide[] guides)
        {
            // Read once before the loop, so every parallel in this call passes through the same
            // reference point.
            Point refPoint = SnapperSettings.ReferencePoint;
            foreach (Guide srcGuide in guides)
            {
                if (srcGuide.Source == GuideSource.Snapper)
                {
                    if (srcGuide.Polyline.Arcs[0].Bulge == 0)
                    {
                        currentCommand.PendingGuides.Add(new Guide(GuideSource.ExtendedSegment, srcGuide.Polyline, h.Position));
                        currentCommand.PendingGuides.Add(new Guide(GuideSource.ParallelSegment,
                            new Polyline(new Arc(refPoint,
                                refPoint+(srcGuide.Polyline.Arcs[0].End-srcGuide.Polyline.Arcs[0].Start))),
                            h.Position));
                    }
                }
            }
        }

        /// <summary>
        /// Only hits with a position become wave points. A wave point gets segment guides plus one
        /// guide per GuideAngles vector, and it becomes the new reference point.
        /// </summary>
        private void addWavePoint(Hit h, Guide[] guides, System.Drawing.Point screenPosition)
        {
            // Tests the Position flag as a bitmask, so hits that also carry other geometry flags
            // still qualify.
            if ((HitGeometry.Position & h.HitGeometry) == HitGeometry.Position)
            {
                if (EnableGuides && currentCommand != null)
                {
                    addContributingSegments(h, guides);
                    Point p = h.Position;
                    // Guide length is the point's distance from the origin, but never less than
                    // 100. For example, p = (300,400,0) makes each angle guide run 500 units from
                    // p along its direction.
                    double dist = Math.Max(100, (p - new Point(0, 0, 0)).Length);

                    foreach (Vector v in GuideAngles)
                    {
                        currentCommand.PendingGuides.Add(
                            new Guide(GuideSource.ConstructableAngle,
                                new Polyline(new Arc(p, p + (v.Unit * dist))), p));
                    }
                }
                // This becomes the ReferencePoint reported by the built-in SnapSettings, which
                // anchors parallel guides and the last-position marker.
                lastPointSentToAnyCommand = h.Position;
            }
            // Recorded even for hits without a position, so the wave timer still waits for the
            // pointer to move away before building more guides.
            hoverGuideScreenPosition = screenPosition;
        }

        /// <summary>
        /// Half the caret blink time, but never less than 100 ms. For example, 530 gives 265 and
        /// 150 gives 100; a non-positive setting, meaning no blinking, gives 200.
        /// </summary>
        private static int guideFlashMilliseconds()
        {
            int n = SystemInformation.CaretBlinkTime;
            if (n <= 0) return 200;
            return Math.Max(n, 200) / 2;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="CommandProcessor"/> class.
        /// </summary>
        /// <param name="container">The container to add this component to.</param>
        public CommandProcessor(System.ComponentModel.IContainer container)
        {
            // Registers with the designer container so that disposing the container also disposes
            // this processor; otherwise this overload does the same as the parameterless one.
            container.Add(this);
            InitializeComponent();
            snapSettings = new SnapSettings(this);
            overlaySets = new OverlaySetCollection(this);
            doubleClickTimer.Tick += new System.EventHandler(doubleClickTimer_Tick);
            hoverDeferredTimer.Tick += new EventHandler(hoverSuppressionTimer_Tick);
            // 55 ms is also the staleness limit checked in queueHover, so deferred hovers arrive
            // at roughly this rate during continuous movement.
            hoverDeferredTimer.Interval = 55;
            hoverGuideWaveTimer.Tick += new EventHandler(hoverGuideWaveTimer_Tick);
            hoverGuideWaveTimer.Interval = SystemInformation.DoubleClickTime * 3 / 2;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="CommandProcessor"/> class.
        /// </summary>
        public CommandProcessor()
		{
			InitializeComponent();
            snapSettings = new SnapSettings(this);
            overlaySets = new OverlaySetCollection(this);
            doubleClickTimer.Tick += new System.EventHandler(doubleClickTimer_Tick);
            hoverDeferredTimer.Tick += new EventHandler(hoverSuppressionTimer_Tick);
            hoverDeferredTimer.Interval = 55;
            hoverGuideWaveTimer.Tick += new EventHandler(hoverGuideWaveTimer_Tick);
            hoverGuideWaveTimer.Interval = SystemInformation.DoubleClickTime * 3 / 2;
		}

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            // The snapper is disposed even when disposing is false; setting the field to null
            // means a later Snapper read builds a new one.
            if (snapper != null)
                snapper.Dispose();
            snapper = null;
            if (disposing)
            {
                if (components != null)
                    components.Dispose();
                // Clearing the viewers disengages every viewer and clears all overlay sets, so no
                // viewer keeps handlers that point back at this processor.
                if (viewers != null)
                    viewers.Clear();
                viewers = null;
                if (dragOverlaySet != null)
                    dragOverlaySet.Dispose();
                dragOverlaySet = null;
                doubleClickTimer.Tick -= new System.EventHandler(doubleClickTimer_Tick);
                doubleClickTimer = null;
                hoverGuideWaveTimer.Tick -= new EventHandler(hoverGuideWaveTimer_Tick);
                hoverGuideWaveTimer = null;
                hoverViewer = null;
            }
            base.Dispose(disposing);
        }
        /// <summary>Gets or sets the snap search <c>radius</c> to be applied to command snapping.</summary>
        /// <value>The snap radius.</value>
        /// <remarks>If set to a non-positive value, the snap radius is determined dynamically from the primary monitor.
        ///  The set method fires off a new hover snap, to ensure that the next such is not in the old range.</remarks>
        [Description("The snap search radius.")]
        [Category("Mouse")]
        public double SnapRadius
        {
            get
            {
                // The fallback is sqrt(0.01125 * diagonal) pixels of the primary working area. For
                // 1920x1040 the diagonal is about 2184, 0.01125 times that is about 24.6, and the
                // radius is about 5 pixels.
                if (double.IsNaN(snapRadius) || snapRadius <= 0)
                {
                    Rectangle wa = Screen.PrimaryScreen.WorkingArea;
                    return Math.Sqrt(0.01125 * Math.Sqrt(wa.Height * wa.Height + wa.Width * wa.Width));
                }
                else
                    return snapRadius;
            }
            set
            {

                // A new radius requeues the hover only in Snap or Drop; mid-gesture states keep
                // the snap already taken at mouse down.
                if (snapRadius != value)
                {
                    snapRadius = value;
                    switch (state)
                    {
                        case AwaitingState.Snap:
                        case AwaitingState.Drop:
                            queueHover();
                            break;
                        default:
                            break;
                    }
                }
            }
        }

        /// <summary>The prompt string for the current command.</summary>
        /// <value>The prompt string, or null if there is no command active.</value>
        /// <remarks>An event is raised when this changes.</remarks>
        [Description("The prompt text to display for the current command")]
        [Category("Behavior")]
        [Bindable(true)]
        public string Prompt
        {
            get
            {
                // Read from the active snap handler's settings, so while a drop is in progress it
                // shows the drop handler's prompt rather than the command's.
                return SnapperSettings.Prompt;
            }
        }

        /// <summary>
        /// The key code and modifiers which cycles round snapped hits (default: Space).
        /// </summary>
        [Description("The key code and modifiers which cycles round snapped hits.")]
        [Category("Behavior")]
        [DefaultValue(System.Windows.Forms.Keys.Space)]
        public Keys CycleKeyData
        {
            get { return cycleKeyData; }
            set { cycleKeyData = value; }
        }

        /// <summary>
        /// A custom object which can be used to override the default command settings properties.
        /// </summary>
        [Description("An object which can override the default command settings.")]
        [Category("Behavior")]
        [DefaultValue(null)]
        public ICommandSettingsProvider CommandSettingsProvider
        {
            get { return commandSettingsProvider; }
            set
            {
                if (value != commandSettingsProvider)
                {
                    commandSettingsProvider = value;
                    // Drops the merged settings so the next CachedSettings read combines the new
                    // provider with the defaults.
                    cachedSettings = null;
                }
            }
        }

        [Description("Overlay sets maintained for temporary graphics lasting over several commands")]
        [Category("Behavior")]
        public OverlaySetCollection OverlaySets
        {
            get
            {
                return overlaySets;
            }
        }

        private ICommandSettings CachedSettings
        {
            get
            {
                // Built lazily: either the built-in defaults alone, or the provider merged over
                // those defaults.
                if (cachedSettings == null)
                {
                    if (commandSettingsProvider == null)
                        cachedSettings = snapSettings;
                    else
                        cachedSettings = new MergedCommandSettings(commandSettingsProvider, snapSettings);
                }
                return cachedSettings;
            }
        }

        /// <summary>
        /// Settings of the running command, which may differ from SnapperSettings while a drag
        /// handler is active; both fall back to the plain defaults without the provider when
        /// nothing is active.
        /// </summary>
        private ICommandSettings CommandSettings
        {
            get
            {
                if (currentCommand != null && currentCommand.command != null)
                    return currentCommand.command.GetSettings(CachedSettings);
                return snapSettings;
            }
        }

        private ISnapperSettings SnapperSettings
        {
            get
            {
                if (currentSnapHandler != null)
                    return currentSnapHandler.GetSettings(CachedSettings);
                return snapSettings;
            }
        }

        /// <summary>
        /// Follows the designer's ShouldSerialize and Reset naming pattern, so only an explicit
        /// positive radius is saved and Reset restores the screen-derived value.
        /// </summary>
        private bool ShouldSerializeSnapRadius()
        {
            return !double.IsNaN(snapRadius) && snapRadius > 0;
        }

        private void ResetSnapRadius()
        {
            snapRadius = 0;
        }

        private Snapper Snapper
        {
            get
            {
                if (snapper == null)
                {
                    // The event handlers are attached once, at creation, so each Snapper this
                    // processor creates reports to it.
                    snapper = new Snapper();
                    snapper.HoverFeedback += new FullHoverSnapEventHandler(snapper_HoverFeedback);
                    snapper.HoverSnapFailed += new SnapFailedEventHandler(snapper_HoverSnapFailed);
                }
                return snapper;
            }
        }

        /// <summary>
        /// Gets or sets the snap handler which receives drops from Framework drag and drop
        /// in the viewers, or null if the viewers accept no drops.
        /// </summary>
        [Description("Provides drop-target behaviour for Framework drag and drop")]
        [Category("DragDrop")]
        [DefaultValue(null)]
        public ISnapHandler DropTarget
        {
            get { return dropTarget; }
            set
            {
                // The same rule, drops allowed only when there is a target, is applied in engage
                // to viewers added later.
                if (value != dropTarget)
                {
                    dropTarget = value;
                    bool allowDrop = (value != null);
                    foreach (Dravarel.Adk.UI.Controls.Viewer v in Viewers)
                        v.AllowDrop = allowDrop;
                }
            }
        }

        /// <summary>
        /// The OverlaySetCollection class represents a collection of overlay sets maintained for a command processor
        /// which can be used to share temporary graphics over several commands.
        /// </summary>
        [Description("The collection of overlay sets defined for a command processor")]
        public class OverlaySetCollection : System.Collections.Generic.IEnumerable<OverlaySet>, System.Collections.IEnumerable
        {
            private CommandProcessor owner;
            internal System.Collections.Generic.List<OverlaySet> contents = new System.Collections.Generic.List<OverlaySet>();

            internal OverlaySetCollection(CommandProcessor owner)
            {
                this.owner = owner;
            }

            /// <summary>
            /// Create a new overlay set which the owning processor will keep coherent with the viewers
            /// it controls. The set holds one overlay for each viewer the processor currently has.
            /// </summary>
            /// <returns>The new overlay set.</returns>
            public OverlaySet Create()
            {
                // One overlay per current viewer; storing the set in contents lets engage and
                // ViewerCollection.Remove keep it matched to viewers added or removed later.
                OverlaySet s = new OverlaySet();
                foreach (Dravarel.Adk.UI.Controls.Viewer v in owner.Viewers)
                    s.Add(v.Overlays.Create());
                contents.Add(s);
                // Invalidated at once so the new, empty set is redrawn in every viewer.
                s.Invalidate();
                return s;
            }

            public IEnumerator<OverlaySet> GetEnumerator()
            {
                return contents.GetEnumerator();
            }

            System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
            {
                return contents.GetEnumerator();
            }
        }

        /// <summary>
        /// A viewer list that subscribes to or unsubscribes from each viewer's events as it
        /// changes, and keeps every overlay set holding exactly one overlay per viewer.
        /// </summary>
        private class ViewerCollection : ICollection<Dravarel.Adk.UI.Controls.Viewer>
        {
            private CommandProcessor owner;
            private List<Dravarel.Adk.UI.Controls.Viewer> contents = new List<Dravarel.Adk.UI.Controls.Viewer>();

            internal ViewerCollection(CommandProcessor owner)
            {
                this.owner = owner;
            }

            public void Add(Dravarel.Adk.UI.Controls.Viewer item)
            {
                // engage may make the new viewer the hover viewer if the pointer is over it, so
                // the previous value is kept for comparison.
                Dravarel.Adk.UI.Controls.Viewer previousHover = owner.hoverViewer;
                contents.Add(item);
                owner.engage(item);
                // When the hover viewer changes, any command that was hovering in the previous
                // viewer is paused, and a new hover is queued from the pointer's position in the
                // new one.
                if (previousHover != owner.hoverViewer && owner.currentCommand != null)
                {
                    if (previousHover != null)
                        owner.currentCommand.command.OnPause();
                    owner.queueHover();
                }
            }

            public void Clear()
            {
                // The hover viewer and snapper are reset before disengaging, so no queued hover
                // completes against a viewer that is being removed.
                owner.hoverViewer = null;
                if (owner.snapper != null)
                    owner.Snapper.Cancel();
                if (owner.dragOverlaySet != null)
                    owner.dragOverlaySet.Clear();
                foreach (PerCommand p in owner.commandsByLevel.Values)
                {
                    if (p.overlaySet != null)
                        p.overlaySet.Clear();
                }
                foreach (OverlaySet s in owner.overlaySets)
                    s.Clear();
                // User overlay sets are emptied and also dropped from the collection, while
                // command overlay sets are only emptied and stay with their commands.
                owner.overlaySets.contents.Clear();
                foreach (Dravarel.Adk.UI.Controls.Viewer v in contents)
                    owner.disengage(v);
                contents.Clear();
            }

            public bool Contains(Dravarel.Adk.UI.Controls.Viewer item)
            {
                return contents.Contains(item);
            }

            public void CopyTo(Dravarel.Adk.UI.Controls.Viewer[] array, int arrayIndex)
            {
                contents.CopyTo(array, arrayIndex);
            }

            public int Count
            {
                get { return contents.Count; }
            }

            public bool IsReadOnly
            {
                get { return false; }
            }

            public bool Remove(Dravarel.Adk.UI.Controls.Viewer item)
            {
                // The viewer's overlays are stripped from each set only when it was actually in
                // the list.
                bool removed = contents.Remove(item);
                if (removed)
                {
                    owner.disengage(item);
                    if (owner.dragOverlaySet != null)
                        owner.dragOverlaySet.Remove(item.Overlays);
                    if (owner.overlaySets != null)
                    {
                        foreach (OverlaySet s in owner.overlaySets)
                            s.Remove(item.Overlays);
                    }
                    foreach (PerCommand p in owner.commandsByLevel.Values)
                    {
                        if (p.overlaySet != null)
                            p.overlaySet.Remove(item.Overlays);
                    }
                }
                return removed;
            }

            public IEnumerator<Dravarel.Adk.UI.Controls.Viewer> GetEnumerator()
            {
                return contents.GetEnumerator();
            }

            System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
            {
                return contents.GetEnumerator();
            }
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }

        /// <summary>
        /// Start a command on a specified level, finishing any existing commands on the same or a higher level.
        /// The command can be null, to signify that none are to be started.
        /// </summary>
        /// <param name="command">The new command, or null.</param>
        /// <param name="level">The new command's level.</param>
        public void Start(ICommand command, int level)
		{
            // Commands at or above the new level are collected here and finished only after the
            // new current command is in place.
            ICommand[] tbc = null;
            int index = 0;
            OverlaySet sharedOverlaySet = null;
            // find the first entry at or above the level
            int upper = commandsByLevel.Count;
            while (index < upper)
            {
                int i = (index + upper) / 2;
                int midLevel = commandsByLevel.Keys[i];
                if (midLevel == level)
                {
                    index = i;
                    break;
                }
                else if (midLevel < level)
                    index = i + 1;
                else if (midLevel > level)
                    upper = i;
            }
            // handler to look for finished commands
            EventHandler anyCommand_Finished = new System.EventHandler(this.anyCommand_Finished);
            // retire commands at the same or higher levels
            tbc = new ICommand[commandsByLevel.Count - index];
            
            // Walks down from the top. Each retired command is unsubscribed before it is removed,
            // so its later Finish call does not reach anyCommand_Finished, and its overlay set is
            // disposed. tbc keeps the commands in their original level order.
            for (int i = commandsByLevel.Count; i != index; i--)
            {
                PerCommand percom = commandsByLevel.Values[i-1];
                tbc[i-1-index] = percom.command;
                percom.command.Finished -= anyCommand_Finished;
                commandsByLevel.RemoveAt(i - 1);
                if (percom.overlaySet != null)
                {
                    percom.overlaySet.Dispose();
                }
            }
            // The new command gets its own overlay set with one overlay per viewer; it is handed
            // to OnStarted and kept so overlays follow later viewer changes.
            if (command != null)
            {
                sharedOverlaySet = new OverlaySet();
                foreach (Dravarel.Adk.UI.Controls.Viewer v in Viewers)
                    sharedOverlaySet.Add(v.Overlays.Create());
                PerCommand t = new PerCommand();
                t.command = command;
                t.overlaySet = sharedOverlaySet;
                // Cannot collide with an existing key, because any entry at this level was removed
                // above.
                commandsByLevel.Add(level, t);
                command.Finished += anyCommand_Finished;
            }
            // With a null command, the highest remaining command becomes current but receives no
            // OnStarted, since it was already started earlier.
            setCurrentCommand(sharedOverlaySet);
            if (tbc != null)
            {
                // The retired commands are finished after the switch, so anything they do on
                // finishing happens with the new command already current.
                foreach (ICommand c in tbc)
                    c.Finish();
            }
        }

        /// <summary>
        /// Gets or sets whether snap guides are constructed and used (default: true).
        /// </summary>
        [Description("Whether snap guides are to be used")]
        [Category("Behavior")]
        [DefaultValue(true)]
        public bool EnableGuides
        {
            get
            {
                return enableGuides;
            }
            set
            {
                enableGuides = value;
            }
        }

        /// <summary>
        /// The axes-level vectors for wave guides to be constructed at every snap point at which snapping is performed
        /// (default (1,0,0),(0,1,0)).
        /// </summary>
        [Description("The angles to be used for snap guides constructed through a wave point")]
        [Category("Behavior")]
        public List<Vector> GuideAngles
        {
            get
            {
                if (guideAngles == null)
                {
                    // Defaults to the X and Y axes, giving horizontal and vertical guides through
                    // each wave point.
                    guideAngles = new List<Vector>(2);
                    guideAngles.Add(new Vector(1, 0, 0));
                    guideAngles.Add(new Vector(0, 1, 0));
                }
                return guideAngles;
            }
        }

        /// <summary>
        /// Gets or sets the numeric format for the label of an angular guide (default: "F1").
        /// </summary>
        [Description("The format used for snap guides at specified angles")]
        [Category("Appearance")]
        [Localizable(true)]
        [DefaultValue("F1")]
        public string GuideLabelAngleFormat
        {
            get { return guideLabelAngleFormat; }
            set { guideLabelAngleFormat = value; }
        }

        /// <summary>
        /// Gets or sets the unit by which a guide's angle will be multiplied before formatting (default: 180/Pi).
        /// The angle is measured in radians.
        /// </summary>
        [Description("The label for snap guides constructed parallel to a line")]
        [Category("Appearance")]
        [Localizable(true)]
        [DefaultValue(180/Math.PI)]
        public double GuideLabelUnit
        {
            get { return guideLabelUnit; }
            set { guideLabelUnit = value; }
        }

        /// <summary>
        /// Gets or sets the label for a parallel guide (default: "Parallel").
        /// </summary>
        [Description("The label for snap guides constructed parallel to a line")]
        [Category("Appearance")]
        [Localizable(true)]
        [DefaultValue("Parallel")]
        public string GuideLabelParallel
        {
            get { return guideLabelParallel; }
            set { guideLabelParallel = value; }
        }

        /// <summary>
        /// Gets or sets the label for an extension guide (default: "Extension").
        /// </summary>
        [Description("The label for snap guides which extend a line")]
        [Category("Appearance")]
        [Localizable(true)]
        [DefaultValue("Extension")]
        public string GuideLabelExtension
        {
            get { return guideLabelExtension; }
            set { guideLabelExtension = value; }
        }

        [Description("A symbol for the last-position marker")]
        [Category("Appearance")]
        [DefaultValue(null)]
        public Image LastPositionMarker
        {
            get
            {
                return lastPositionMarker;
            }
            set
            {
                lastPositionMarker = value;
            }
        }

        /// <summary>
        /// Gets the highest priority level of all running commands.
        /// </summary>
        /// <remarks>The value is zero when no commands are running.</remarks>
        [Category("Behavior")]
		[DefaultValue(0)]
        [Description("Gets the highest priority level of all running commands.")]
        public int Level
		{
			get 
			{
                // Keys are sorted ascending, so the last key is the highest level; a processor
                // whose only commands have negative levels returns a negative value.
                if (commandsByLevel.Count == 0)
                    return 0;
                else
				    return commandsByLevel.Keys[commandsByLevel.Count-1];
			}
		}

        /// <summary>
        /// Gets the collection of viewers which this command processor will listen to.
        /// </summary>
		[Category("Behavior")]
        [Description("Defines the viewers to use.")]
        public System.Collections.Generic.ICollection<Dravarel.Adk.UI.Controls.Viewer> Viewers
        {
            get
            {
                // Created on first read, so it is always available to designers and callers.
                if (viewers == null)
                    viewers = new ViewerCollection(this);
                return viewers;
            }
        }

        /// <summary>Raised when hover snapping occurs at the active command.</summary>
        [Category("Mouse")]
        [Description("Raised when any command's hover-snap occurs.")]
        public event HoverFeedbackEventHandler HoverFeedback;

        /// <summary>Raised when hover snapping fails to find anything suitable.</summary>
        [Category("Mouse")]
        [Description("Hover-snap calculations found nothing suitable")]
        public event SnapFailedEventHandler HoverSnapFailed;

        /// <summary>Raised when snap point snapping or dropping fails to find anything suitable. The command has also been
        /// given a chance to respond to the event by this point.</summary>
		[Category("Mouse")]
        [Description("Snap or drop where there is nothing to snap to.")]
        public event SnapFailedEventHandler SnapFailed;

        /// <summary>Raised when the text of prompt string is updated.</summary>
		[Category("Behavior")]
        [Description("Raised when the prompt string changes.")]
        public event System.EventHandler PromptChanged;

        /// <summary>Raises a <c>HoverFeedback</c> event, first drawing the snap feedback where the settings ask for it.
        /// </summary>
        /// <remarks>This must be overridden if its behaviour is to be altered.</remarks>
        [Description("Raises a HoverFeedback event.")]
        protected virtual void OnHoverFeedback(HoverFeedbackEventArgs e)
        {
            // Drawing is skipped entirely when HoverFeedback is None, but the event is still
            // raised either way.
            ICommandSettings cs = CommandSettings;
            if (cs.HoverFeedback != Dravarel.Adk.UI.HoverFeedback.None)
            {
                // Candidate end hits are highlighted only when the Tracing mode asks for path
                // starts to be shown.
                drawSnapMarker(e, shouldShowPathStarts(cs) ? hoverSnapPathsJumpsAndHits : null);
                drawlastPositionMarker(e.HoverSnap.OverlaySet, SnapperSettings.ReferencePoint, LastPositionMarker);
            }
            if (this.HoverFeedback != null)
                this.HoverFeedback(this, e);
        }

        private static void drawlastPositionMarker(OverlaySet overlaySet, Dravarel.Adk.Point point, Image marker)
        {
            // Draws only into the first overlay and then breaks, so the marker appears once.
            // Without an image it draws a ring the size of the system drag rectangle plus 2
            // pixels: with a 4x4 drag size, the ring is 6x6 and centred on the point.
            foreach (Overlay thisOverlay in overlaySet)
            {
                Dravarel.Adk.Point p = thisOverlay.ToDisplay(point);
                if (marker == null)
                {
                    Size dragSize = SystemInformation.DragSize;
                    using (Pen outlinePen = new Pen(Color.FromArgb(192, Color.FromKnownColor(KnownColor.Highlight)), 2.0f))
                    {
                        thisOverlay.Graphics.DrawEllipse(outlinePen, (float)(p.X - dragSize.Width / 2 - 1), (float)(p.Y - dragSize.Height / 2 - 1), dragSize.Width + 2, dragSize.Height + 2);
                    }
                }
                else
                {
                    thisOverlay.Graphics.DrawImage(marker, (float)(p.X - marker.Width / 2.0), (float)(p.Y - marker.Height / 2.0));
                }
                break;
            }
        }

        private bool shouldShowPathStarts(ICommandSettings sts)
        {
            // UntilDetached shows candidates only while no trace start exists; once a start has
            // been picked, the traced path takes over.
            switch (sts.Tracing)
            {
                case Tracing.None:
                    return false;
                case Tracing.UntilDetached:
                    return this.PathStartHits == null;
                case Tracing.Continuous:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>Raises a <c>HoverSnapFailed</c> event.</summary>
        /// <remarks>This must be overridden if its behaviour is to be altered.</remarks>
        protected virtual void OnHoverSnapFailed(SnapFailedEventArgs e)
        {
            if (HoverSnapFailed != null)
            HoverSnapFailed(this, e);
        }


        /// <summary>Raises a <c>SnapFailed</c> event.</summary>
        /// <remarks>
        /// <para>This must be overridden if its behaviour is to be altered.</para>
        /// <para>If the event is generated, but its <see cref="SnapFailedEventArgs.Handled" /> property is false, raising the event
        /// pops up a message widget to alert the user to the fact that their pick event failed. Set the property
        /// to true to stop this if, for example, there is already another way of telling them directly.</para>
        /// </remarks>
        protected virtual void OnSnapFailed(SnapFailedEventArgs e)
        {
            if (SnapFailed != null)
            SnapFailed(this, e);
            // Listeners set Handled to stop the message box; otherwise the user sees a message
            // chosen from the failure reason, with any unlisted reason shown as nothing found.
            if (!e.Handled)
            {
                string failMessage;
                switch (e.SnapFailedReason)
                {
                    case SnapFailedReason.NoCenterOfStraightLine:
                        failMessage = resources_adkctls.SnapFailedNoCenterOfStraightLine;
                        break;
                    case SnapFailedReason.NoSuitableLineEnd:
                        failMessage = resources_adkctls.SnapFailedNoSuitableLineEnd;
                        break;
                    case SnapFailedReason.NoSnappableClosedPrimitive:
                        failMessage = resources_adkctls.SnapFailedNoClosedPrimitive;
                        break;
                    case SnapFailedReason.CannotConstructNormal:
                        failMessage = resources_adkctls.SnapFailedCannotConstructNormal;
                        break;
                    case SnapFailedReason.CannotConstructTangent:
                        failMessage = resources_adkctls.SnapFailedCannotConstructTangent;
                        break;
                    default:
                        failMessage = resources_adkctls.SnapFailedNothingFound;
                        break;
                }
                MessageBox.Show(failMessage, resources_adkctls.SnapFailedTitle);
            }
        }

        /// <summary>
        /// Gives the marker's label text: two snap codes read as "Point", NotPresent gives null so
        /// no marker is drawn, and every other code shows its enum name.
        /// </summary>
        private static string snapWord(SnapResult sr)
        {
            switch (sr)
            {
                case SnapResult.s_mesh_topNorth:
                case SnapResult.s_toptangent:
                    return "Point";
                case SnapResult.s_NotPresent:
                    return null;
            }
            return sr.ToString();
        }

        private static void drawSnapMarker(HoverFeedbackEventArgs e, List<PathOrJump> showPathStarts)
        {
            // A null label means no snap was found, so no overlay is touched.
            string mm = snapWord(e.FeedbackSnap);
            if (mm != null)
            {
                foreach (Overlay o in e.HoverSnap.OverlaySet)
                {
                    using (Pen p = new Pen(Color.FromArgb(128, Color.FromKnownColor(KnownColor.Highlight)), 3f))
                    {
                        if (showPathStarts != null)
                        {
                            foreach (PathOrJump pop in showPathStarts)
                            {
                                // Highlights every candidate that ends at the same position as the
                                // current hit, so several coincident hits are shown together.
                                if (pop.end.m_hit.Position == e.HoverSnap.Hit.Position)
                                    o.Draw(pop.end.m_hit, p);
                            }
                        }
                        // With a trace start, the path from the start to the hit is drawn instead
                        // of just the hit.
                        if (e.HoverSnap.TraceHit0 != null)
                        {
                            Polyline ply = null;
                            // A point-and-curve hit has no usable edge parameters, so the trace is
                            // shown as a straight line from the start.
                            if ((e.HoverSnap.Hit.HitGeometry & (HitGeometry.Point | HitGeometry.Curve)) == (HitGeometry.Point | HitGeometry.Curve))
                            {
                                ply = new Polyline(new Arc(e.HoverSnap.TraceHit0.Position, e.HoverSnap.Hit.Position));
                            }
                            else
                            {
                                // Reads the polyline, segment index and fraction along the segment
                                // for both ends; a backwards trace swaps them so the buffer is
                                // always built in the polyline's own direction.
                                LineLikePathInfo start = new LineLikePathInfo(e.HoverSnap.TraceHit0), end = new LineLikePathInfo(e.HoverSnap.Hit);
                                if (!e.HoverSnap.TraceForwards)
                                {
                                    LineLikePathInfo tmp = start; start = end; end = tmp;
                                }
                                
                                // Counts the arcs the path covers, wrapping round the polyline.
                                // With 5 arcs, start in segment 3 and end in segment 1: -2 + 5 =
                                // 3, plus 1 = 4 arcs (3, 4, 0, 1). With both in the same segment
                                // but the end earlier, the path goes all the way round: count + 1
                                // arcs.
                                int nArcsOut = end.segmentNumber - start.segmentNumber;
                                if (nArcsOut == 0 && end.alongSegment < start.alongSegment)
                                    nArcsOut = start.arcs.Count;
                                else if (nArcsOut < 0)
                                    nArcsOut = nArcsOut + start.arcs.Count;
                                nArcsOut++;
                                
                                // Polyline buffer layout: 3 start coordinates, then 7 values per
                                // arc (bulge, a 3-component vector, end coordinates).
                                double[] buf = new double[nArcsOut * 7 + 3];
                                Arc a = start.arcs[start.segmentNumber];
                                double bulge;
                                Point pos;
                                Vector up;
                                double k;

                                // Splits the start arc at the start fraction; pos is the split
                                // point, and k is used below as the bulge of the part that
                                // remains.
                                a.Split(start.alongSegment, out bulge, out pos, out up, out k);
                                if (1 == nArcsOut)
                                {
                                    buf[0] = pos.X; buf[1] = pos.Y; buf[2] = pos.Z;
                                    a.Start = pos;
                                    a.Bulge = k;

                                    // The end fraction is rescaled to the shortened arc. With
                                    // start 0.2 and end 0.6 on the original arc, the split falls
                                    // at (0.6 - 0.2) / (1 - 0.2) = 0.5 of the remainder.
                                    a.Split((end.alongSegment - start.alongSegment)/(1-start.alongSegment),
                                        out bulge, out pos, out up, out k);

                                    buf[3] = bulge;
                                    buf[4] = a.PlaneNormal.X; buf[5] = a.PlaneNormal.Y; buf[6] = a.PlaneNormal.Z;
                                    buf[7] = pos.X; buf[8] = pos.Y; buf[9] = pos.Z;
                                    
                                }
                                else
                                {
                                    // the new line start, up and bulge and end
                                    buf[0] = pos.X; buf[1] = pos.Y; buf[2] = pos.Z;
                                    buf[3] = k;
                                    buf[4] = a.Up.X; buf[5] = a.Up.Y; buf[6] = a.Up.Z;
                                    buf[7] = a.End.X; buf[8] = a.End.Y; buf[9] = a.End.Z;
                                    // Copies whole intermediate arcs, wrapping round a closed
                                    // polyline. Each arc's slot offset counts from the start
                                    // segment: with 5 arcs and start 3, arc 4 goes at offset 7 and
                                    // arc 0 at offset 14.
                                    for (int i = (start.segmentNumber + 1) % start.arcs.Count; 
                                            i != end.segmentNumber; i = (i + 1) % start.arcs.Count)
                                    {
                                        a = start.arcs[i];
                                        int b = ((i - start.segmentNumber + start.arcs.Count) % start.arcs.Count)*7;
                                        buf[b + 3] = a.Bulge;
                                        buf[b + 4] = a.Up.X; buf[b + 5] = a.Up.Y; buf[b + 6] = a.Up.Z;
                                        buf[b + 7] = a.End.X; buf[b + 8] = a.End.Y; buf[b + 9] = a.End.Z;
                                    }
                                    // The last arc is cut at the end fraction and fills the final
                                    // 7-value slot.
                                    a = start.arcs[end.segmentNumber];
                                    int lst = (nArcsOut - 1)*7;
                                    a.Split(end.alongSegment, out bulge, out pos, out up, out k);
                                    buf[lst + 3] = bulge;
                                    buf[lst + 4] = a.Up.X; buf[lst + 5] = a.Up.Y; buf[lst + 6] = a.Up.Z;
                                    buf[lst + 7] = pos.X; buf[lst + 8] = pos.Y; buf[lst + 9] = pos.Z;
                                }
                                ply = new Polyline(buf);
                            }
                            o.Draw(ply, p);
                        }
                        else
                            o.Draw(e.HoverSnap.Hit, p);
                    }
                    // The label and cross go into the first overlay that has a Graphics, and the
                    // method then returns, so they are drawn only once.
                    Graphics g = o.Graphics;
                    if (g != null)
                    {
                        Point q = o.ToDisplay(e.FeedbackPoint);
                        int pX = (int)(q.X + 0.5), pY = (int)(q.Y + 0.5);
                        Font f = SystemFonts.DefaultFont;
                        // Text height is three quarters of the default font height but at least 9
                        // pixels; gap is a quarter of that, rounded, e.g. 9 px gives 2. The text
                        // sits up and to the right of the point.
                        float gapF = SystemFonts.DefaultFont.GetHeight(g) * 3.0f/4.0f;
                        if (gapF < 9.0f) gapF = 9.0f;
                        using (Font f2 = new Font(SystemFonts.DefaultFont.FontFamily, gapF, f.Style, GraphicsUnit.Pixel))
                        {
                            int gap = (int)(gapF / 4 + 0.5f);
                            using (SolidBrush background = new SolidBrush(Color.FromArgb(254, Color.Black)))
                            {
                                g.DrawString(mm, f2, background, pX + gap, pY - (int)(gapF)-gap);
                            }
                            // The cross is drawn twice, first wide and half-transparent white,
                            // then thin black, so it stays visible on both light and dark
                            // backgrounds.
                            using (Pen ring = new Pen(Color.FromArgb(128, Color.White), 3.0f))
                            {
                                drawSmallCross(g, pX, pY, gap, ring);
                                ring.Color = Color.Black;
                                ring.Width = 1.0f;
                                drawSmallCross(g, pX, pY, gap, ring);
                            }
                        }
                        return;
                    }
                }
            }
        }

        private static void drawSmallCross(Graphics g, int cX, int cY, int h2, Pen workingPen)
        {
            g.DrawLine(workingPen, cX - h2, cY - h2, cX + h2, cY + h2);
            g.DrawLine(workingPen, cX + h2, cY - h2, cX - h2, cY + h2);
        }

        /// <summary>Raises a <c>PromptChanged</c> event.</summary>
        /// <remarks>This must be overridden if its behaviour is to be altered.</remarks>
        protected virtual void OnPromptChanged(System.EventArgs e)
        {
            if (PromptChanged != null)
                PromptChanged(this, e);
        }

        /// <summary>
        /// Helper method to make the top command current.
        /// </summary>
        /// <param name="onStartedParameter">The overlay set to supply as a parameter to OnStarted for
        /// the new command, or null for none.</param>
        private void setCurrentCommand(OverlaySet onStartedParameter)
        {
            // Any gesture or trace belonging to the outgoing command is dropped before the switch.
            state = AwaitingState.Snap;
            activeSnapEventArgs = null;
            pathStartHits = null;
            pathLastTracefrom = null;
            if (currentCommand != null)
            {
                // The outgoing command is paused with the drag overlays erased around it, and
                // unsubscribed so that later property changes no longer affect prompts or cursors.
                currentCommand.command.OnPause();
                currentCommand.command.PropertyChanged -= new System.ComponentModel.PropertyChangedEventHandler(this.currentCommand_PropertyChanged);
                dragOverlaySet.Erase();
                dragOverlaySet.SetOpacity(1.0);
                dragOverlaySet.Render();
            }
            if (commandsByLevel.Count > 0)
                currentCommand = commandsByLevel.Values[commandsByLevel.Count - 1];
            else
                currentCommand = null;
            if (currentCommand != null)
            {
                currentSnapHandler = currentCommand.command;
                currentCommand.command.PropertyChanged += new System.ComponentModel.PropertyChangedEventHandler(this.currentCommand_PropertyChanged);
                // OnStarted runs only for a command just added by Start; a command that becomes
                // current again because a higher one finished gets no second call.
                if (onStartedParameter != null)
                    currentCommand.command.OnStarted(onStartedParameter);
            }
            else
                currentSnapHandler = null;
            // Cursors, the hover and the prompt are refreshed last, so they reflect the new
            // current command and handler.
            updateForCommand();
            OnPromptChanged(System.EventArgs.Empty);
        }

        /// <summary>
        /// Sets the Cursor for each associated viewer to the current command's default
        /// cursor, or to the default cursor if there is no active command.
        /// </summary>
        private void updateForCommand()
        {
            if (viewers != null)
            {
                Cursor c = null;
                if (currentCommand != null)
                    c = SnapperSettings.Cursor;
                if (null == c)
                    c = Cursors.Default;
                foreach (Dravarel.Adk.UI.Controls.Viewer v in viewers)
                    v.Cursor = c;
                // The hover is requeued only when no gesture is in progress, so the changed
                // settings take effect at once.
                switch (state)
                {
                    case AwaitingState.Snap:
                    case AwaitingState.Drop:
                        queueHover();
                        break;
                }
            }
        }

        /// <summary>
        /// Issue a hover based on viewer, snap handler, mouse button and position
        /// parameters. Action depends on whether the viewer has a window and the
        /// snap handler is non-null (indicating that there is one to work for).
        /// </summary>
        private void queueHover()
        {
            // Uses the live pointer position and buttons; nothing is queued without a hover viewer
            // and a handler to receive the result.
            if (hoverViewer != null && currentSnapHandler != null)
                queueHover(hoverViewer.PointToClient(Control.MousePosition),
                    Control.MouseButtons, Control.ModifierKeys, null,
                    hoverViewer, currentSnapHandler, currentCommand.snapperGuides);
        }

        private void queueHover(System.Drawing.Point mouseLocation, MouseButtons mouseButtons, System.Windows.Forms.Keys modifierKeys,
            DragEventArgs dea,
            Dravarel.Adk.UI.Controls.Viewer viewer, ISnapHandler handler, System.Collections.Generic.ICollection<Guide> guides)
        {
            // Any earlier hover's candidates and pending wave are discarded before the new hover
            // starts, so the cycle key and wave timer never act on stale hits.
            hoverGuideWaveTimer.Stop();
            hoverSnapFullHitData = null;
            hoverSnapPathsJumpsAndHits.Clear();
            hoverSnapCycleIndex = 0;
            if (viewer != null && handler != null && viewer.Window != null)
            {
                int startTick = System.Environment.TickCount;
                hoverScreenPosition = viewer.PointToScreen(mouseLocation);
                // find suitable settings
                ISnapperSettings settings = handler.GetSettings(CachedSettings);
                Dravarel.Adk.View view = viewer.View;
                Dravarel.Adk.Point p = viewer.AdjustToDrawing(mouseLocation.X, mouseLocation.Y);
                Dravarel.Adk.Point q = view.ToViewPlane(p);
                // Immediate event args for the raw drawing point, without a hit search; they carry
                // drag data and effects when this hover comes from a framework drag.
                SnapEventArgs aboutToBeSent = Dravarel.Adk.UI.Snapper.DotSnap(
                    modifierKeys, mouseButtons,
                    (dea == null ? System.Windows.Forms.DragDropEffects.None : dea.AllowedEffect),
                    (dea == null ? null : dea.Data),
                    startTick, viewer.Window, dragOverlaySet,
                    settings.HitGeometry, p);
                if (dea != null)
                {
                    aboutToBeSent.Effect = dea.Effect;
                }
                hoverDeferredEventArgs = aboutToBeSent;
                hoverDeferredViewer = viewer;
                hoverDeferredHandler = handler;
                // OnHover is delivered at most about every 55 ms: if a deferred hover has waited
                // longer than that it is sent now, otherwise the timer sends the newest one when
                // it fires.
                if (hoverDeferredTimer.Enabled)
                {
                    if (startTick - hoverDeferredStartTick > 55)
                        deliverDeferredHover();
                }
                else
                {
                    hoverDeferredStartTick = startTick;
                    hoverDeferredTimer.Start();
                }
                // Converts the snap radius from pixels to view units. For example, a view 200
                // units wide shown in 800 pixels with a 5-pixel radius searches 1.25 units.
                double hr = view.Width / viewer.InnerRectangle.Width * settings.SnapRadius;
                // The real hit search is queued, and its result arrives later through
                // snapper_HoverFeedback or snapper_HoverSnapFailed.
                this.Snapper.QueueHover(q.X, q.Y, SnapCode.Normal,
                    viewer.Window, dragOverlaySet,
                    view, viewer.ExtraDataPresentation, hr,
                    settings,
                    guides,
                    modifierKeys, mouseButtons, aboutToBeSent.AllowedEffect, aboutToBeSent.Data, startTick,
                    handler.OnHoverSnapFailed);
                // Restores the effect last chosen by a handler, so the drag cursor does not
                // flicker while the new hover is pending.
                if (dea != null)
                    dea.Effect = lastDropEffect;
            }
            else
            {
                // With nothing to hover for, leftover drag graphics are erased.
                dragOverlaySet.Erase();
                dragOverlaySet.SetOpacity(1.0);
                dragOverlaySet.Render();
            }
        }

        /// <summary>
        /// The number of snapper guides a snap code needs before the constructed guides can be
        /// hidden; drawVisibleSnapperGuides shows those guides whenever fewer than this many real
        /// lines are present.
        /// </summary>
        private static int minRealLinesNeeded(SnapResult snapCode)
        {
            switch (snapCode)
            {
                case SnapResult.s_mesh_botNorth:
                case SnapResult.s_solid_bottangent:
                case SnapResult.s_mesh_bottangent:
                case SnapResult.s_solid_topNorth:
                case SnapResult.s_solid_toptangent:
                case SnapResult.s_mesh_topNorth:
                    return 1;
                case SnapResult.s_toptangent:
                    return 2;
                default:
                    return 0;
            }
        }

        private void drawGuide(OverlaySet ovf, Guide guide, Point hitPosition, bool withLabels)
        {
            Polyline displayedLine = null;
            // A guide with ends is drawn as stored; an endless guide is clipped to a huge cube
            // around the origin before drawing.
            if (guide.HasEnds)
                displayedLine = guide.Polyline;
            else
            {
                Point start = guide.Polyline.Arcs[0].Start;
                Vector dir = guide.Polyline.Arcs[0].End - start;
                Vector[] dirs = new Vector[] {
                    new Vector(1,0,0), new Vector(-1,0,0), new Vector(0,1,0), new Vector(0,-1,0),
                    new Vector(0,0,1), new Vector(0,0,-1)
                };
                const double veryBig = 49999999999.9999;
                double mn = Double.MaxValue;
                double mx = Double.MinValue;
                // For each cube face, dd is the parameter where start + dd*dir meets the plane v·x
                // = veryBig. Faces ahead (t > 0) give the nearest forward exit mn, and faces
                // behind (t < 0) the nearest backward exit mx. Faces parallel to the line give NaN
                // or infinity and are skipped. For dir (1,0,0) from the origin, the result runs
                // from -veryBig to +veryBig along x.
                foreach (Vector v in dirs)
                {
                    Point r = new Point() + (v * veryBig);
                    double t = v.Dot(dir);
                    double dd = v.Dot(r - start) / t;
                    if (Double.IsNaN(dd) || Double.IsInfinity(dd))
                        continue;
                    if (t > 0 && (dd < mn))
                        mn = dd;
                    if (t < 0 && dd > mx)
                        mx = dd;
                }
                displayedLine = new Polyline(new Arc(start + (mx * dir), start + (mn * dir)));
            }
            string label = null;
            if (withLabels)
            {
                switch (guide.Source)
                {
                    case GuideSource.ConstructableAngle:
                        // The direction is expressed in the reference axes and flipped to point
                        // from the wave point towards the hit. The label is its atan2 angle times
                        // GuideLabelUnit, e.g. (0,1,0) gives pi/2, shown as "90.0".
                        Vector unitDelta = new Transformation(new Axes(), CommandSettings.ReferenceAxes).Transform(guide.Polyline.Arcs[0].End-guide.Polyline.Arcs[0].Start).Unit;
                        if (unitDelta.Dot(hitPosition - guide.WavePosition) < 0) unitDelta *= -1;
                        if (unitDelta.X != 0 || unitDelta.Y != 0)       // angle not well-defined if vector so long in Z, in practice
                            label = (Math.Atan2(unitDelta.Y, unitDelta.X) * GuideLabelUnit).ToString(GuideLabelAngleFormat);
                        break;
                    case GuideSource.ExtendedSegment:
                        label = GuideLabelExtension;
                        break;
                    case GuideSource.ParallelSegment:
                        label = GuideLabelParallel;
                        break;
                    default:
                        break;
                }
            }
            foreach (Overlay ov in ovf)
            {
                using (Pen p = new Pen(Color.FromArgb(128, Color.FromKnownColor(KnownColor.Highlight)), 1.5f))
                {
                    p.DashStyle = DashStyle.Dash;
                    ov.Draw(displayedLine, p);
                    Graphics g = ov.Graphics;
                    // Overlays without a Graphics get only the dashed line; the ring and label
                    // need a Graphics.
                    if (g == null)
                        continue;
                    p.DashStyle = DashStyle.Solid;
                    Point wavePos = ov.ToDisplay(guide.WavePosition);
                    Size dragSize = SystemInformation.DragSize;
                    g.DrawEllipse(p, (float)(wavePos.X - dragSize.Width/2 - 1), (float)(wavePos.Y - dragSize.Height/2 - 1), dragSize.Width + 2, dragSize.Height + 2);
                    if (label != null)
                    {
                        SizeF szl = g.MeasureString(label, SystemFonts.MenuFont);
                        Point start = ov.ToDisplay(guide.Polyline.Arcs[0].Start);
                        Vector dirv = (ov.ToDisplay(guide.Polyline.Arcs[0].End) - start).Unit;
                        // The label starts at the hit projected onto the guide in display
                        // coordinates, then moves 3.5 label heights along the guide towards the
                        // wave point.
                        Point labelPtRaw = (dirv.Dot(ov.ToDisplay(hitPosition) - start) * dirv) + start;
                        if (dirv.Dot(labelPtRaw - wavePos) < 0)
                            labelPtRaw = labelPtRaw + (dirv * szl.Height *3.5);
                        else
                            labelPtRaw = labelPtRaw - (dirv * szl.Height * 3.5);
                        PointF labelPt = new PointF((float)labelPtRaw.X, (float)labelPtRaw.Y);
                        g.FillRectangle(SystemBrushes.Info, new RectangleF(labelPt, szl));
                        TextRenderingHint trs = g.TextRenderingHint;
                        // The caller's text rendering hint is saved and restored, so other drawing
                        // on this Graphics is unaffected.
                        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit;
                        g.DrawString(label, SystemFonts.MenuFont, SystemBrushes.InfoText, labelPt);
                        g.TextRenderingHint = trs;
                    }
                }
            }
        }

        private void drawVisibleSnapperGuides(OverlaySet ovf, HitWithFeedback hwf)
        {
            if (currentCommand == null)
                return;
            // Reset on every call; snap() passes this list for non-normal snap codes, so it must
            // match what the user can see.
            if (currentCommand.visibleGuides == null)
                currentCommand.visibleGuides = new List<Guide>();
            else
                currentCommand.visibleGuides.Clear();
            int realLines = 0;
            foreach (Guide g in hwf.m_guides)
            {
                // Snapper guides count as real lines but are not drawn here; provisional segments
                // are drawn and counted; every other kind is left for the second pass.
                switch (g.Source)
                {
                    case GuideSource.Snapper:
                        realLines++;
                        continue;
                    case GuideSource.ProvisionalSegment:
                        break;
                    default:
                        continue;
                }
                realLines++;
                drawGuide(ovf, g, hwf.m_feedbackPoint, true);
                currentCommand.visibleGuides.Add(g);
            }
            // Constructed guides (angle, parallel and extension) are shown only when there are too
            // few real lines for the snap code to be explained without them.
            if (realLines < minRealLinesNeeded(hwf.m_snapCode))
            {
                foreach (Guide g in hwf.m_guides)
                {
                    switch (g.Source)
                    {
                        case GuideSource.ConstructableAngle:
                        case GuideSource.ParallelSegment:
                        case GuideSource.ExtendedSegment:
                            break;
                        default:
                            continue;
                    }
                    drawGuide(ovf, g, hwf.m_feedbackPoint, true);
                    currentCommand.visibleGuides.Add(g);
                }
            }
        }

        private void engage(Dravarel.Adk.UI.Controls.Viewer v)
        {
            // Each subscription here is mirrored in disengage. The viewer's overlays are added to
            // every existing set, so its overlay count matches the other viewers.
            v.Hover += new System.Windows.Forms.MouseEventHandler(this.viewers_Hover);
            v.KeyDown += new System.Windows.Forms.KeyEventHandler(this.viewers_KeyDown);
            v.MouseDown += new System.Windows.Forms.MouseEventHandler(this.viewers_MouseDown);
            v.MouseUp += new System.Windows.Forms.MouseEventHandler(this.viewers_MouseUp);
            v.Pause += new System.EventHandler(this.viewers_Pause);
            v.ViewChanged += new ViewChangedEventHandler(this.viewers_ViewChanged);
            v.WindowChanged += new System.EventHandler(this.viewers_WindowChanged);
            v.AllowDrop = (dropTarget != null);
            v.DragEnter += new DragEventHandler(viewer_DragEnter);
            v.DragOver += new DragEventHandler(viewer_DragOver);
            v.DragDrop += new DragEventHandler(viewer_DragDrop);
            v.DragLeave += new EventHandler(viewer_DragLeave);
            dragOverlaySet.Add(v.Overlays.Create());
            foreach (PerCommand p in commandsByLevel.Values)
            {
                p.overlaySet.Add(v.Overlays.Create());
            }
            foreach (OverlaySet s in overlaySets)
            {
                s.Add(v.Overlays.Create());
            }
            if (currentCommand != null)
            {
                Cursor c = SnapperSettings.Cursor;
                if (null == c)
                    c = Cursors.Default;
                v.Cursor = c;
            }
            // The new viewer becomes the hover viewer only if the pointer is inside its client
            // area and not over a child control.
            System.Drawing.Point p2 = v.PointToClient(Control.MousePosition);
            if (v.ClientRectangle.Contains(p2) && v.GetChildAtPoint(p2) == null)
                hoverViewer = v;
        }

        private void disengage(Dravarel.Adk.UI.Controls.Viewer v)
        {
            // Removing a newly created delegate works because delegates with the same target and
            // method compare equal.
            v.Hover -= new System.Windows.Forms.MouseEventHandler(this.viewers_Hover);
            v.KeyDown -= new System.Windows.Forms.KeyEventHandler(this.viewers_KeyDown);
            v.MouseDown -= new System.Windows.Forms.MouseEventHandler(this.viewers_MouseDown);
            v.MouseUp -= new System.Windows.Forms.MouseEventHandler(this.viewers_MouseUp);
            v.Pause -= new System.EventHandler(this.viewers_Pause);
            v.ViewChanged -= new ViewChangedEventHandler(this.viewers_ViewChanged);
            v.WindowChanged -= new System.EventHandler(this.viewers_WindowChanged);
            v.AllowDrop = false;
            v.DragEnter -= new DragEventHandler(viewer_DragEnter);
            v.DragOver -= new DragEventHandler(viewer_DragOver);
            v.DragDrop -= new DragEventHandler(viewer_DragDrop);
            v.DragLeave -= new EventHandler(viewer_DragLeave);
            // A pending hover for this viewer is cancelled so no feedback arrives for a viewer the
            // processor no longer watches.
            if (v == hoverViewer)
            {
                if (snapper != null)
                    snapper.Cancel();
                hoverViewer = null;
            }
        }

        private Snapper.SnapEventArgsAndGuides snap(SnapCode snapCode,
            int x, int y, MouseButtons mouseButtons, int snapStartTick)
        {
            PathOrJump p = null;
            // A normal snap reuses the candidate the hover already chose, including any cycling,
            // so clicking takes exactly what the user sees; otherwise a search runs now at the
            // given point.
            if (hoverSnapFullHitData != null && snapCode == SnapCode.Normal && hoverSnapCycleIndex < hoverSnapPathsJumpsAndHits.Count)
                p = hoverSnapPathsJumpsAndHits[hoverSnapCycleIndex];
            else
            {
                ISnapperSettings settings = SnapperSettings;
                Dravarel.Adk.View view = hoverViewer.View;
                double hr = view.Width / hoverViewer.InnerRectangle.Width * settings.SnapRadius;
                Dravarel.Adk.Point q = hoverViewer.AdjustToDrawing(x, y);
                Dravarel.Adk.Point qq= view.ToViewPlane(q);

                HitWithFeedback[] hits = Dravarel.Adk.UI.Snapper.ScreenSnapHits(qq.X, qq.Y, snapCode, hoverViewer.Window, null,
                  view, hoverViewer.ExtraDataPresentation, hr,
                  settings,
                  snapCode == SnapCode.Normal ? currentCommand.snapperGuides : currentCommand.visibleGuides,
                  Control.ModifierKeys, mouseButtons, DragDropEffects.None, null, snapStartTick);
                if (hits.Length == 0)
                {
                    // An empty HitWithFeedback stands for no hit; callers treat a null Hit in the
                    // result as a failed snap.
                    p = new PathOrJump(null, new HitWithFeedback(), true);
                }
                else if (this.CommandSettings.Tracing != Tracing.None)
                {
                    // With tracing on, the best traced path from the current start hits wins, and
                    // falls back to no hit when no path connects them.
                    Hit[] startHits = PathStartHits;
                    List<PathOrJump> paths = new List<PathOrJump>();
                    getTracePathsAndJumps(paths, startHits, hits);
                    p = paths.Count > 0 ? paths[0] : new PathOrJump(null, new HitWithFeedback(), true);
                }
                else
                {
                    p = new PathOrJump(null, hits[0], true);
                }
            }
            return new Snapper.SnapEventArgsAndGuides(new Snapper.ASnapEventArgs(Control.ModifierKeys, mouseButtons,
                DragDropEffects.None, null, snapStartTick, hoverViewer.Window, null, p.end.m_hit, p.start, p.forwards), 
                p.end.m_guides);
        }

        private bool sendSnap(Snapper.SnapEventArgsAndGuides e, SnapCode k)
        {
            // The drag overlays are erased and the trace start is dropped whether or not the snap
            // succeeds, so the next trace begins fresh.
            bool gotit = (e.sea.Hit != null);
            dragOverlaySet.Erase();
            dragOverlaySet.SetOpacity(1);
            dragOverlaySet.Render();
            pathStartHits = null;
            pathLastTracefrom = null;
            if (gotit)
            {
                // The old guides are cleared before the new wave point, so guides from the
                // previous snap do not linger.
                currentCommand.clearGuides();
                addWavePoint(e.sea.Hit, e.guides, activeScreenPosition);
                currentCommand.command.OnSnap(e.sea);
            }
            else
            {
                SnapFailedEventArgs f = new SnapFailedEventArgs(k,
                    e.sea.ModifierKeys, e.sea.MouseButtons, e.sea.TickCount);
                // The command hears about the failure first; the processor's own OnSnapFailed then
                // raises SnapFailed and may show a message box.
                currentCommand.command.OnSnapFailed(f);
                OnSnapFailed(f);
            }
            return gotit;
        }

        /// <summary>
        /// Brings the drag overlay set to the front of the given overlays, erases it and calls the snap method.
        /// The overlay set is always rendered before this method completes, even if the snap method throws.
        /// </summary>
        private void callSnapMethod(ViewerOverlayCollection overlays, SnapEventDelegate f, SnapEventArgs e)
        {
            dragOverlaySet.MoveToFront(overlays);
            dragOverlaySet.Erase();
            dragOverlaySet.SetOpacity(1);
            try
            {
                f(e);
            }
            finally
            {
                dragOverlaySet.Render();
            }
        }

        /// <summary>
        /// Matches ISnapHandler.OnHover, so callSnapMethod can wrap any handler's hover call.
        /// </summary>
        private delegate void SnapEventDelegate(SnapEventArgs e);

        #region Dynamic event interceptors

        private void viewers_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            int startTick = System.Environment.TickCount;
            hoverViewer = (Dravarel.Adk.UI.Controls.Viewer)sender;
            hoverGuideWaveTimer.Stop();
            if (currentCommand != null)
            {
                if (hoverViewer != null)
                {
                    // A key that maps to a non-normal snap code is a snap shortcut; the pointer
                    // position is read only in that case.
                    SnapCode k = Dravarel.Adk.UI.Snapper.SnapCode((char)e.KeyCode);
                    System.Drawing.Point p = new System.Drawing.Point();
                    if (k != SnapCode.Normal)
                        p = hoverViewer.PointToClient(Control.MousePosition);
                    switch (state)
                    {
                        case AwaitingState.Snap:
                            // The command sees the key first, and the processor acts only if the
                            // command leaves it unhandled.
                            currentCommand.command.OnKeyDown(e);
                            if (!e.Handled && hoverViewer.Window != null)
                            {
                                if (k != SnapCode.Normal)
                                {
                                    ICommandSettings stsMerged = CommandSettings;
                                    // With tracing on and no start yet, a snap key sets the trace
                                    // start instead of snapping.
                                    if (stsMerged.Tracing != Tracing.None && PathStartHits == null)
                                    {
                                        setTraceStartFromPointer(startTick, k, p, stsMerged);
                                    }
                                    else
                                    {
                                        sendSnap(snap(k, p.X, p.Y, Control.MouseButtons, startTick),
                                        k);
                                    }
                                    e.Handled = true;
                                    queueHover();
                                }
                                else if (hoverSnapFullHitData != null && e.KeyData == SnapperSettings.CycleKeyData)
                                {
                                    // Steps round the candidates. With one candidate, w equals the
                                    // current index, so nothing is redrawn.
                                    int w = (hoverSnapCycleIndex + 1) % hoverSnapPathsJumpsAndHits.Count;
                                    if (w != hoverSnapCycleIndex)
                                    {
                                        hoverSnapCycleIndex = w;
                                        PathOrJump pp = hoverSnapPathsJumpsAndHits[w];
                                        // The chosen candidate is redrawn as a full hover: guides,
                                        // OnHoverSnap to the handler, then feedback, all inside
                                        // one erase-and-render cycle of its overlay set.
                                        SnapEventArgs seSoon = mkSnapEventArgs(hoverSnapFullHitData, pp.end.m_hit, pp.start, pp.forwards);
                                        seSoon.OverlaySet.Erase();
                                        seSoon.OverlaySet.SetOpacity(1.0);
                                        drawVisibleSnapperGuides(seSoon.OverlaySet, pp.end);
                                        currentSnapHandler.OnHoverSnap(seSoon);
                                        OnHoverFeedback(new HoverFeedbackEventArgs(
                                            pp.end.m_snapCode,
                                            pp.end.m_feedbackPoint,
                                            hoverSnapFullHitData.FeedbackPlaneNormal,
                                            seSoon));
                                        seSoon.OverlaySet.Render();
                                    }
                                }
                            }
                            break;
                        case AwaitingState.Drop:
                            // A snap key in the Drop state completes the drop through the drop
                            // handler at the pointer, then hands control back to the command.
                            if (!e.Handled && k != SnapCode.Normal && hoverViewer.Window != null)
                            {
                                if (snapper != null)
                                    snapper.Cancel();
                                Snapper.SnapEventArgsAndGuides s = snap(k, p.X, p.Y, Control.MouseButtons, startTick);
                                if (s.sea.Hit != null)
                                {
                                    currentCommand.clearGuides();
                                    addWavePoint(s.sea.Hit, s.guides, Control.MousePosition);
                                    currentSnapHandler.OnSnap(s.sea);
                                }
                                else
                                {
                                    SnapFailedEventArgs t = new SnapFailedEventArgs(k,
                                        s.sea.ModifierKeys, s.sea.MouseButtons, startTick);
                                    currentSnapHandler.OnSnapFailed(t);
                                    OnSnapFailed(t);
                                }
                                e.Handled = true;
                                state = AwaitingState.Snap;
                                activeSnapEventArgs = null;
                                currentSnapHandler = currentCommand.command;
                                queueHover();
                                OnPromptChanged(System.EventArgs.Empty);
                            }
                            else if (!e.Handled && e.KeyCode == Keys.Escape)
                            {
                                cancelDropState(startTick);
                            }
                            // In the Drop state every key is marked handled, so nothing reaches
                            // the command until the drop ends.
                            e.Handled = true;
                            break;
                        case AwaitingState.ClickOrDrag:
                        case AwaitingState.DoubleClick:
                        case AwaitingState.DoubleDrag:
                        case AwaitingState.InDragHandler:
                            // Escape abandons any press, drag or double-click gesture, releases
                            // mouse capture and returns to hovering.
                            if (!e.Handled && e.KeyCode == Keys.Escape)
                            {
                                if (hoverViewer != null)
                                    hoverViewer.Capture = false;
                                if (state == AwaitingState.DoubleClick)
                                    doubleClickTimer.Stop();
                                e.Handled = true;
                                state = AwaitingState.Snap;
                                activeSnapEventArgs = null;
                                queueHover(p, Control.MouseButtons, Control.ModifierKeys,
                                    null, hoverViewer, currentCommand.command,
                                    currentCommand.snapperGuides);
                            }
                            break;
                    }
                }
            }
        }

        private void setTraceStartFromPointer(int startTick, SnapCode snapCode, System.Drawing.Point p, ICommandSettings csets)
        {
            // With a normal code and hover candidates, the trace start is every candidate that
            // ends where the selected one does, beginning with the selected one. For example,
            // positions [A, B, A] with index 2 are visited in the order 2, 0, 1, giving start hits
            // [candidate 2, candidate 0].
            if (snapCode == SnapCode.Normal && hoverSnapPathsJumpsAndHits.Count > 0)
            {
                Dravarel.Adk.Point  basePoint = hoverSnapPathsJumpsAndHits[hoverSnapCycleIndex].end.m_hit.Position;
                // Two passes over the same order: the first counts matching candidates to size the
                // array, the second fills it.
                int goodSoFar = 0;
                for (int i = 0; i < hoverSnapPathsJumpsAndHits.Count; i++)
                {
                    if (hoverSnapPathsJumpsAndHits[(i+hoverSnapCycleIndex)%hoverSnapPathsJumpsAndHits.Count].end.m_hit.Position == basePoint)
                        goodSoFar++;
                }
                pathStartHits = new Hit[goodSoFar];
                goodSoFar = 0;
                for (int i = 0; i < hoverSnapPathsJumpsAndHits.Count; i++)
                {
                    PathOrJump hasIt = hoverSnapPathsJumpsAndHits[(i + hoverSnapCycleIndex) % hoverSnapPathsJumpsAndHits.Count];
                    if (hasIt.end.m_hit.Position == basePoint)
                    {
                        pathStartHits[goodSoFar] = hasIt.end.m_hit;
                        goodSoFar++;
                    }
                }
            }
            else
            {
                // Otherwise a search runs now with the given code and no guides, and every hit
                // becomes a start hit.
                ISnapperSettings settings = csets;
                Dravarel.Adk.View view = hoverViewer.View;
                double hr = view.Width / hoverViewer.InnerRectangle.Width * settings.SnapRadius;
                Dravarel.Adk.Point q = hoverViewer.AdjustToDrawing(p.X, p.Y);
                Dravarel.Adk.Point qq = view.ToViewPlane(q);
                HitWithFeedback[] hits = Dravarel.Adk.UI.Snapper.ScreenSnapHits(qq.X, qq.Y, snapCode, hoverViewer.Window, null,
                  view, hoverViewer.ExtraDataPresentation, hr,
                  settings, null,
                  Control.ModifierKeys, Control.MouseButtons, DragDropEffects.None, null, startTick);
                pathStartHits = new Hit[hits.Length];
                for (int i = 0; i < hits.Length; i++)
                    pathStartHits[i] = hits[i].m_hit;
            }
            // Resets the remembered TraceFrom, so PathStartHits keeps these hits while the
            // command's TraceFrom is null and replaces them once it is set.
            pathLastTracefrom = null;
        }

        private void cancelDropState(int startTick)
        {
            if (currentCommand != null && hoverViewer != null && hoverViewer.Window != null)
            {
                if (snapper != null)
                    snapper.Cancel();
                // The drop handler is told the drop failed; the finally block restores the
                // command's state even if the handler throws.
                try
                {
                    currentSnapHandler.OnSnapFailed(new SnapFailedEventArgs(SnapCode.Normal,
                        Control.ModifierKeys, Control.MouseButtons, startTick));
                }
                finally
                {
                    state = AwaitingState.Snap;
                    activeSnapEventArgs = null;
                    currentSnapHandler = currentCommand.command;
                }
                queueHover();
            }
            else
            {
                state = AwaitingState.Snap;
                activeSnapEventArgs = null;
                currentSnapHandler = (currentCommand == null ? null : currentCommand.command);
            }
            // The prompt comes from the active handler, which has just changed back to the
            // command.
            OnPromptChanged(System.EventArgs.Empty);
        }

        private void viewers_MouseDown(object sender, MouseEventArgs e)
        {
            if ((e.Button & MouseButtons.Middle) != 0)  // A panning gesture, not for us
                return;
            int startTick = System.Environment.TickCount;
            Dravarel.Adk.UI.Controls.Viewer v = (Dravarel.Adk.UI.Controls.Viewer)sender;
            hoverViewer = v;
            switch (state)
            {
                case AwaitingState.Snap:    // begin snap before starting mouse gesture.
                    // Mouse capture keeps the release and drag events in this viewer even if the
                    // pointer leaves it.
                    if (currentCommand != null && hoverViewer.Window != null)
                    {
                        v.Capture = true;
                        ICommandSettings stsMerged = CommandSettings;
                        // With tracing on and no start yet, the press only sets the trace start,
                        // and the state stays Snap.
                        if (stsMerged.Tracing != Tracing.None && PathStartHits == null)
                        {
                            setTraceStartFromPointer(startTick, SnapCode.Normal, new System.Drawing.Point(e.X, e.Y), stsMerged);
                        }
                        else
                        {
                            state = AwaitingState.ClickOrDrag;
                            activeSnapEventArgs = snap(SnapCode.Normal, e.X, e.Y, e.Button, startTick);
                            activeTickCount = startTick;
                            activeScreenPosition = v.PointToScreen(e.Location);
                            activeButton = e.Button;
                            // A failed snap ends the gesture at once, so no click, drag or double
                            // click follows it.
                            if (!sendSnap(activeSnapEventArgs, SnapCode.Normal))
                            {
                                state = AwaitingState.Snap;
                                v.Capture = false;
                                activeSnapEventArgs = null;
                            }
                        }
                    }
                    break;
                case AwaitingState.DoubleClick:   // complete a gesture
                    if (e.Button == activeButton)
                    {
                        doubleClickTimer.Stop();
                        // The second press counts only within the system double-click box around
                        // the first press and within the double-click time; OnDoubleClick receives
                        // the snap taken at the first press.
                        if (closePoint(e.Location, SystemInformation.DoubleClickSize)
                            && startTick - activeTickCount < SystemInformation.DoubleClickTime
                            && currentCommand != null && hoverViewer.Window != null)
                        {
                            v.Capture = true;
                            state = AwaitingState.DoubleDrag;
                            currentCommand.command.OnDoubleClick(activeSnapEventArgs.sea);
                            activeTickCount = startTick;
                        }
                        else
                        {
                            state = AwaitingState.Snap;
                            activeSnapEventArgs = null;
                            queueHover();
                        }
                    }
                    break;
                case AwaitingState.ClickOrDrag:
                case AwaitingState.DoubleDrag:
                case AwaitingState.InDragHandler:
                case AwaitingState.Drop:
                    break;
            }
        }

        /// <summary>
        /// A box of the given size centred on the press position. With a 4x4 box and a press at
        /// (100,100), the box spans x and y from 98 to 101.
        /// </summary>
        private bool closePoint(System.Drawing.Point p, Size boxSize)
        {
            Rectangle r = new Rectangle(new System.Drawing.Point(activeScreenPosition.X - boxSize.Width/2,
                activeScreenPosition.Y - boxSize.Height/2), boxSize);
            return r.Contains(hoverViewer.PointToScreen(p));
        }

        private void viewers_MouseUp(object sender, MouseEventArgs e)
        {
            if ((e.Button & MouseButtons.Middle) != 0)  // A panning gesture, not for us
                return;
            int startTick = System.Environment.TickCount;
            Dravarel.Adk.UI.Controls.Viewer v = (Dravarel.Adk.UI.Controls.Viewer)sender;
            hoverViewer = v;
            // A release of any other button is ignored and keeps mouse capture.
            if (e.Button == activeButton)
            {
                v.Capture = false;
                switch (state)
                {
                    case AwaitingState.Snap:
                    case AwaitingState.DoubleClick:
                        break;
                    case AwaitingState.ClickOrDrag:
                    case AwaitingState.InDragHandler:
                        if (currentCommand != null && hoverViewer.Window != null && activeSnapEventArgs != null)
                        {
                            AwaitingState busy = state;
                            currentCommand.command.OnClick(activeSnapEventArgs.sea);
                            // OnClick may start a nested gesture that changes the state; if so, no
                            // double click is awaited.
                            if (state != busy)  // Don't wait if a child snap handler has returned w/o double-click or up command
                                break;
                            tryDoubleClickState();
                        }
                        break;
                    case AwaitingState.Drop:
                        // Releasing in the Drop state snaps once more at the release point and
                        // gives the result to the drop handler; the finally block always returns
                        // control to the command.
                        try
                        {
                            if (currentSnapHandler != null && hoverViewer.Window != null)
                            {
                                if (snapper != null)
                                    snapper.Cancel();
                                Snapper.SnapEventArgsAndGuides e2 = snap(SnapCode.Normal, e.X, e.Y, e.Button, startTick);
                                if (e2.sea.Hit != null)
                                {
                                    currentCommand.clearGuides();
                                    addWavePoint(e2.sea.Hit, e2.guides, Control.MousePosition);
                                    currentSnapHandler.OnSnap(e2.sea);
                                }
                                else
                                {
                                    SnapFailedEventArgs f = new SnapFailedEventArgs(SnapCode.Normal,
                                        e2.sea.ModifierKeys, e2.sea.MouseButtons, startTick);
                                    state = AwaitingState.Snap;
                                    currentSnapHandler.OnSnapFailed(f);
                                    OnSnapFailed(f);
                                }
                            }
                        }
                        finally
                        {
                            state = AwaitingState.Snap;
                            activeSnapEventArgs = null;
                            currentSnapHandler = (currentCommand == null ? null : currentCommand.command);
                        }
                        queueHover();
                        OnPromptChanged(System.EventArgs.Empty);
                        break;
                    case AwaitingState.DoubleDrag:
                        // After a double-click drag, the double-click window is measured again
                        // from the second press.
                        tryDoubleClickState();
                        break;
                }
            }
        }

        private void tryDoubleClickState()
        {
            // Time left in the double-click window. With a 500 ms setting, a press at tick 1000
            // and a release at 1200, 300 ms remain. Commands that set StandardDoubleClick to false
            // return to hovering at once.
            int timeLeft = (SystemInformation.DoubleClickTime + activeTickCount) - System.Environment.TickCount;
            if (timeLeft > 0 && CommandSettings.StandardDoubleClick)
            {
                state = AwaitingState.DoubleClick;
                doubleClickTimer.Interval = timeLeft;
                doubleClickTimer.Start();
            }
            else
            {
                state = AwaitingState.Snap;
                activeSnapEventArgs = null;
                queueHover();
            }
        }

        private void doubleClickTimer_Tick(object sender, System.EventArgs e)
        {
            // A tick after the state has already moved on, e.g. after a second press, changes
            // nothing.
            switch (state)
            {
                case AwaitingState.DoubleClick:
                    doubleClickTimer.Stop();
                    state = AwaitingState.Snap;
                    activeSnapEventArgs = null;
                    queueHover();
                    break;
            }
        }

		private void hoverSuppressionTimer_Tick(Object sender, System.EventArgs e)
		{
			deliverDeferredHover();
		}

		/// <summary>
		/// Feeds the handler's last drop effect into the args and reads it back afterwards, so drop
		/// effects carry from one hover to the next. hoverDeferredHandler stays set for the
		/// matching OnHoverSnap.
		/// </summary>
		private void deliverDeferredHover()
        {
            if (hoverDeferredTimer != null)
                hoverDeferredTimer.Stop();
            if (hoverDeferredEventArgs != null && hoverDeferredViewer != null && hoverDeferredHandler != null)
            {
                hoverDeferredEventArgs.Effect = lastDropEffect;
                SnapEventArgs seSoon = hoverDeferredEventArgs;
                callSnapMethod(hoverDeferredViewer.Overlays, hoverDeferredHandler.OnHover, seSoon);
                lastDropEffect = seSoon.Effect;
            }
            hoverDeferredEventArgs = null;
            hoverDeferredViewer = null;
		}

        private void viewers_Hover(object sender, MouseEventArgs e)
        {
            if ((e.Button & MouseButtons.Middle) != 0)  // A panning gesture, not for us
                return;
            hoverViewer = (Dravarel.Adk.UI.Controls.Viewer)sender;
            switch (state)
            {
                case AwaitingState.Snap:
                case AwaitingState.Drop:
                    // Hovers go to the active handler: the command normally, or the drop handler
                    // in the Drop state.
                    queueHover(e.Location, e.Button, Control.ModifierKeys, null,
                        hoverViewer, currentSnapHandler, 
                        currentCommand != null ? currentCommand.snapperGuides : null);
                    break;
                case AwaitingState.ClickOrDrag:
                case AwaitingState.DoubleDrag:
                    // Only movement outside the system drag rectangle around the press turns a
                    // press into a drag.
                    if (!closePoint(e.Location, SystemInformation.DragSize))
                    {
                        if (currentCommand != null && hoverViewer.Window != null)
                        {
                            AwaitingState previousState = state;
                            if (state == previousState && activeSnapEventArgs != null)
                            {
                                ISnapHandler res = null;
                                // InDragHandler stops further hovers from starting another drag
                                // while OnDrag runs; the finally block restores the previous state
                                // unless OnDrag moved to Drop.
                                state = AwaitingState.InDragHandler;
                                try
                                {
                                    res = currentCommand.command.OnDrag(activeSnapEventArgs.sea);
                                    if (res != null)
                                    {
                                        // A non-null result takes over hovers and the release as
                                        // the drop handler; the prompt changes to the handler's
                                        // own.
                                        currentSnapHandler = res;
                                        state = AwaitingState.Drop;
                                        OnPromptChanged(System.EventArgs.Empty);
                                    }
                                    else
                                    {
                                        // When OnDrag runs its own drag, pending messages are
                                        // processed before hovering resumes.
                                        Application.DoEvents();     // if it doesn't switch to the overlay-drawing drop state.
                                    }
                                }
                                finally
                                {
                                    if (state == AwaitingState.InDragHandler)
                                        state = previousState;
                                }
                            }
                        }
                        else
                        {
                            state = AwaitingState.Snap;
                            activeSnapEventArgs = null;
                        }
                        queueHover();
                    }
                    break;
                case AwaitingState.DoubleClick:
                case AwaitingState.InDragHandler:
                    break;
            }
        }

        private void viewers_Pause(object sender, System.EventArgs e)
        {
            switch (state)
            {
                // Leaving the viewer abandons a press or drag, but a pending double click and a
                // drop stay open.
                case AwaitingState.ClickOrDrag:
                case AwaitingState.DoubleDrag:
                case AwaitingState.InDragHandler:
                    state = AwaitingState.Snap;
                    activeSnapEventArgs = null;
                    break;
                case AwaitingState.Snap:
                    break;
                case AwaitingState.Drop:
                    break;
            }
            if (sender == hoverViewer)
            {
                hoverViewer = null;
                hoverGuideScreenPosition = null;
                Snapper.Cancel();
            }
            if (currentCommand != null)
            {
                // The command is paused with the drag overlays erased first and rendered after, so
                // any graphics it leaves are cleared.
                dragOverlaySet.Erase();
                dragOverlaySet.SetOpacity(1.0);
                currentCommand.command.OnPause();
                dragOverlaySet.Render();
            }
        }

        private void viewers_ViewChanged(object sender, ViewChangedEventArgs e)
        {
            viewerWriggled(sender);
        }

		private void viewers_WindowChanged(object sender, EventArgs e)
		{
            viewerWriggled(sender);
		}
        
        /// <summary>
        /// A change of view or window makes any hover in flight invalid, so it is cancelled and
        /// requeued with the same gesture state rules as elsewhere.
        /// </summary>
        private void viewerWriggled(object sender)
        {
			if (sender == hoverViewer)
			{
                hoverGuideScreenPosition = null;
				Snapper.Cancel();
				switch (state)
				{
					case AwaitingState.Snap:
					case AwaitingState.Drop:
						queueHover();
						break;
				}
			}
        }

        #endregion

        #region Drag and drop interception

        private void viewer_DragEnter(object sender, DragEventArgs e)
        {
            // A framework drag takes over the viewer, so the current handler is paused and any
            // pending hover, wave or deferred delivery is dropped before the first DragOver.
            if (currentSnapHandler != null)
            {
                dragOverlaySet.Erase();
                dragOverlaySet.SetOpacity(1.0);
                currentSnapHandler.OnPause();
                dragOverlaySet.Render();
            }
            Snapper.Cancel();
            hoverGuideWaveTimer.Stop();
            hoverGuideScreenPosition = null;
            cancelDeferredHover();
            viewer_DragOver(sender, e);
        }

        private void viewer_DragOver(object sender, DragEventArgs e)
        {
			if (dropTarget != null)
			{
				// Requeues a hover only when the allowed effects, key state or position changed;
				// repeated identical DragOver calls just repeat the last effect.
				if (latestDragEventArgs == null || e.AllowedEffect != latestDragEventArgs.AllowedEffect ||
						e.KeyState != latestDragEventArgs.KeyState ||
						e.X != latestDragEventArgs.X || e.Y != latestDragEventArgs.Y)
						{
							Dravarel.Adk.UI.Controls.Viewer v = (Dravarel.Adk.UI.Controls.Viewer)sender;
							MouseButtons mb = MouseButtons.None;
							Keys md = Keys.None;
							// Maps the documented DragEventArgs.KeyState bits: 1 left, 2 right, 4
							// Shift, 8 Ctrl, 16 middle, 32 Alt.
							if ((e.KeyState & 0x01) != 0)
								mb |= MouseButtons.Left;
							if ((e.KeyState & 0x02) != 0)
								mb |= MouseButtons.Right;
							if ((e.KeyState & 0x04) != 0)
								md |= Keys.Shift;
							if ((e.KeyState & 0x08) != 0)
								md |= Keys.Control;
							if ((e.KeyState & 0x10) != 0)
								mb |= MouseButtons.Middle;
							if ((e.KeyState & 0x20) != 0)
								md |= Keys.Alt;
							System.Drawing.Point q = new System.Drawing.Point(e.X, e.Y);
							queueHover(v.PointToClient(q), mb, md, e, v, dropTarget, null);
						}
			}
            // Always reports the effect last chosen by the drop target, or the previous value when
            // no target is set.
            e.Effect = lastDropEffect;
            latestDragEventArgs = e;
        }

        private void viewer_DragDrop(object sender, DragEventArgs e)
        {
			if (dropTarget != null)
			{
			    int startTick = System.Environment.TickCount;
				if (snapper != null)
					snapper.Cancel();
				Dravarel.Adk.UI.Controls.Viewer viewer = (Dravarel.Adk.UI.Controls.Viewer)sender;
				MouseButtons mouseButtons = MouseButtons.None;
				Keys modifierKeys = Keys.None;
				if ((e.KeyState & 0x01) != 0)
					mouseButtons |= MouseButtons.Left;
				if ((e.KeyState & 0x02) != 0)
					mouseButtons |= MouseButtons.Right;
				if ((e.KeyState & 0x04) != 0)
					modifierKeys |= Keys.Shift;
				if ((e.KeyState & 0x08) != 0)
					modifierKeys |= Keys.Control;
				if ((e.KeyState & 0x10) != 0)
					mouseButtons |= MouseButtons.Middle;
				if ((e.KeyState & 0x20) != 0)
					modifierKeys |= Keys.Alt;
		        System.Drawing.Point q = new System.Drawing.Point(e.X, e.Y);
		        System.Drawing.Point r = viewer.PointToClient(q);
                /* build a set of hits at the cursor position */
				ISnapperSettings settings = dropTarget.GetSettings(CachedSettings);
				Dravarel.Adk.View view = viewer.View;
				double hr = view.Width / viewer.InnerRectangle.Width * settings.SnapRadius;
				Dravarel.Adk.Point p = viewer.AdjustToDrawing(r.X, r.Y);
				Dravarel.Adk.Point qq = view.ToViewPlane(p);

                SnapEventArgs e2 = Dravarel.Adk.UI.Snapper.ScreenSnap(qq.X, qq.Y, SnapCode.Normal,
                    viewer.Window, null,
                  view, viewer.ExtraDataPresentation, hr,
                  settings, null, 
                  modifierKeys, mouseButtons, e.AllowedEffect, e.Data, startTick).sea;

                e2.Effect = e.Effect;
				dragOverlaySet.Erase();
				dragOverlaySet.SetOpacity(1);
				dragOverlaySet.Render();
				// The drop target sets the final effect on success; a failed snap reports no
				// effect, so the source keeps its data.
				if (e2.Hit != null)
				{
					dropTarget.OnSnap(e2);
					e.Effect = e2.Effect;
				}
				else
				{
					dropTarget.OnSnapFailed(new SnapFailedEventArgs(SnapCode.Normal,
                        e2.ModifierKeys, e2.MouseButtons, startTick));
					e.Effect = DragDropEffects.None;
				}
			}
			// Afterwards drag state is cleared and hovering resumes for the command.
			latestDragEventArgs = null;
			Snapper.Cancel();
			hoverGuideWaveTimer.Stop();
			cancelDeferredHover();
			queueHover();
        }

        private void viewer_DragLeave(object sender, EventArgs e)
        {
			// The drop target is paused so it can remove any hover graphics; the command's hover
			// is then requeued.
			if (dropTarget != null)
				dropTarget.OnPause();
			latestDragEventArgs = null;
			Snapper.Cancel();
			hoverGuideWaveTimer.Stop();
			hoverGuideScreenPosition = null;
			cancelDeferredHover();
			queueHover();
		}


        /// <summary>
        /// Stops the delivery timer and forgets the pending hover and its handler, so no late
        /// OnHover or OnHoverSnap is sent.
        /// </summary>
        private void cancelDeferredHover()
        {
            hoverDeferredTimer.Stop();
            hoverDeferredHandler = null;
            hoverDeferredEventArgs = null;
            hoverDeferredViewer = null;
        }

        #endregion

        #region Command delegates

        private void anyCommand_Finished(object sender, System.EventArgs e)
        {
            PerCommand q = new PerCommand();
            // Searches from the top, since the finishing command is most often the highest one.
            int i = commandsByLevel.Count-1;
            for (; i >= 0; i--)
            {
                q = commandsByLevel.Values[i];
                if (q.command == sender)
                    break;
            }
            // A command retired by Start was unsubscribed first, so it is not found here and
            // nothing is removed twice.
            if (i >= 0)
            {
                commandsByLevel.RemoveAt(i);
                q.command.Finished -= new System.EventHandler(anyCommand_Finished);
                if (q.overlaySet != null)
                {
                    q.overlaySet.Dispose();
                }
                dragOverlaySet.Erase();
                dragOverlaySet.SetOpacity(1.0);
                dragOverlaySet.Render();
            }
            // The current command changes only if the finished command was current; a lower
            // command finishing leaves the current one running.
            if (currentCommand != null && sender == currentCommand.command)
                setCurrentCommand(null);
        }

        private void currentCommand_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            string x = e.PropertyName;
            // A null or empty property name means all properties changed, so the prompt is
            // refreshed; cursors and the hover are refreshed for any change.
            if (x == null || x.Length == 0 || x == "Prompt")
                OnPromptChanged(System.EventArgs.Empty);
            updateForCommand();

        }

        /// <summary>
        /// State kept for each running command: the overlay set given to OnStarted, the guides
        /// drawn for the current candidate, guides built by the wave timer but not yet used, and
        /// guides passed to hover and normal snaps.
        /// </summary>
        class PerCommand
        {
            public ICommand command;
            public OverlaySet overlaySet;
            public List<Guide> visibleGuides;
            private List<Guide> pendingGuides;
            public List<Guide> snapperGuides;

            public List<Guide> PendingGuides
            {
                get
                {
                    if (pendingGuides == null)
                        pendingGuides = new List<Guide>();
                    return pendingGuides;
                }
            }

            /// <summary>
            /// Two guides are duplicates when each one's endpoints lie within 0.0001 of the other's
            /// line. For example, (0,0)-(1,0) and (5,0)-(7,0) are duplicates even though they do
            /// not overlap, while (0,0.001)-(1,0.001) lies 0.001 away and is kept.
            /// </summary>
            public void movePendingToSnapperGuides()
            {
                if (pendingGuides != null)
                {
                    if (snapperGuides == null)
                        snapperGuides = new List<Guide>();
                    foreach (Guide g in pendingGuides)
                    {

                        bool alreadyExists = false;
                        foreach (Guide h in snapperGuides)
                        {
                            Dravarel.Adk.Point hr = h.Polyline.Arcs[0].Start;
                            Dravarel.Adk.Point he = h.Polyline.Arcs[0].End;
                            Dravarel.Adk.Point gr = g.Polyline.Arcs[0].Start;
                            Dravarel.Adk.Point ge = g.Polyline.Arcs[0].End;
                            Dravarel.Adk.Vector hdelt = (he - hr).Unit;
                            // The cross product of a unit direction with an offset gives the
                            // point's perpendicular distance from that line.
                            if ((hdelt.Cross(gr - hr)).Length > 0.0001)
                                continue;
                            if ((hdelt.Cross(ge - hr)).Length > 0.0001)
                                continue;
                            Dravarel.Adk.Vector gdelt = (ge - gr).Unit;
                            if ((gdelt.Cross(hr - gr)).Length > 0.0001)
                                continue;
                            if ((gdelt.Cross(he - gr)).Length > 0.0001)
                                continue;
                            alreadyExists = true;
                            break;
                        }
                        if (!alreadyExists)
                            snapperGuides.Add(g);
                    }
                    pendingGuides.Clear();
                }
            }

            /// <summary>
            /// Called before each completed snap, so only guides from the newest wave point are
            /// active.
            /// </summary>
            public void clearGuides()
            {
                if (snapperGuides != null)
                    snapperGuides.Clear();
                if (pendingGuides != null)
                    pendingGuides.Clear();
            }
        }

        #endregion

        #region Snap auxiliaries

        /// <summary>
        /// Built-in defaults used when no provider or command overrides them. ReferencePoint,
        /// SnapRadius and CycleKeyData read live from the processor, so changes to those take
        /// effect without rebuilding the cached settings.
        /// </summary>
        private class SnapSettings : ICommandSettings, ISnapperSettings
        {
            private CommandProcessor owner;

            public SnapSettings(CommandProcessor owner)
            {
                this.owner = owner;
            }

            public HitGeometry HitGeometry
            {
                get { return HitGeometry.Point | HitGeometry.Curve; }
            }

            public bool AllowAxesSnap
            {
                get { return true; }
            }

            public TNSnap AllowNormalSnap
            {
                get { return TNSnap.AnySurface; }
            }

            public TNSnap AllowTangentSnap
            {
                get { return TNSnap.None; }
            }

            public bool GridOn
            {
                get { return false; }
            }

            public Dravarel.Adk.Vector GridSpacing
            {
                get { return new Dravarel.Adk.Vector(1, 1, 0); }
            }

            public string HitInclusionList
            {
                get { return null; }
            }

            public SnapEditable HitOnlyEditable
            {
                get { return SnapEditable.Both; }
            }

            public HoverFeedback HoverFeedback
            {
                get { return Dravarel.Adk.UI.HoverFeedback.Full; }
            }

            public bool ObserveHiddenLine
            {
                get { return true; }
            }

            public Dravarel.Adk.Axes ReferenceAxes
            {
                get { return new Dravarel.Adk.Axes(); }
            }

            public Dravarel.Adk.Point ReferencePoint
            {
                // Updated by addWavePoint on each completed snap that has a position.
                get { return owner.lastPointSentToAnyCommand;  /* set on every command snap */ }
            }

            public double SnapRadius
            {
                get { return owner.SnapRadius; }
            }

            public Cursor Cursor
            {
                get { return null; }
            }

            public string Prompt
            {
                get { return null; }
            }

            public bool StandardDoubleClick
            {
                get { return true; }
            }

            public System.Windows.Forms.Keys CycleKeyData
            {
                get { return owner.CycleKeyData; }
            }

            public Point? TraceFrom
            {
                get { return null; }
            }

            public Tracing Tracing
            {
                // Tracing is off by default, so a command must turn it on through its own
                // settings.
                get { return Tracing.None; }
            }
        }

        #endregion

        #region Path-tracing utilities

        private Hit[] PathStartHits
        {
            get
            {
                // Recomputes when TraceFrom changes between null and a value, or between two
                // values; otherwise it returns the cached hits, which setTraceStartFromPointer may
                // have set.
                Point? tracePoint = CommandSettings.TraceFrom;
                if (((tracePoint == null) != (pathLastTracefrom == null))
                    || tracePoint != null && tracePoint.Value != pathLastTracefrom.Value)
                {
                    if (tracePoint != null)
                    {
                        ISnapperSettings settings = SnapperSettings;
                        // A zero-radius 3D snap at the trace point, using the current snap
                        // handler's settings; it needs a hover viewer for the window and
                        // presentation.
                        Dravarel.AdkImp.HitWithFeedback[] hits = Dravarel.AdkImp.Snapper.ThreeDSnap(tracePoint.Value, SnapCode.Neutral, hoverViewer.Window,
                            (Dravarel.AdkImp.ViewerPresentation)hoverViewer.ExtraDataPresentation, 0, settings.HitGeometry,
                            settings.HitOnlyEditable, settings.HitInclusionList, settings.AllowAxesSnap,
                            settings.AllowTangentSnap, settings.AllowNormalSnap, settings.GridOn,
                            settings.GridSpacing.X, settings.GridSpacing.Y, settings.ObserveHiddenLine,
                            settings.ReferenceAxes, settings.ReferencePoint, null);

                        pathStartHits = new Hit[hits.Length];
                        for (int i = 0; i < hits.Length; i++)
                            pathStartHits[i] = hits[i].m_hit;
                    }
                    else
                    {
                        pathStartHits = null;
                    }
                    pathLastTracefrom = tracePoint;
                }
                return pathStartHits;
            }
        }

        /// <summary>
        /// along is the distance along the polyline from its start; jump is the straight-line
        /// distance from the first hit in the same list; index points into the start or end array.
        /// </summary>
        private struct Subterminal
        {
            public double along, jump;
            public int index;
            public Subterminal(double along, double jump, int index)
            {
                this.along = along;
                this.jump = jump;
                this.index = index;
            }
        }

        class Subpath
        {
            private Subterminal start, end;
            private Dravarel.Adk.Polyline.ArcCollection arcs;
            private Dravarel.Adk.Primitive pri;
            private bool forwards;


            public Subpath(Dravarel.Adk.Primitive pri, Dravarel.Adk.Polyline.ArcCollection arcs, Subterminal start, Subterminal end, bool forwards)
            {
                this.start = start;
                this.end = end;
                this.arcs = arcs;
                this.pri = pri;
                this.forwards = forwards;
            }

            public Subterminal Start { get { return start; } }
            public Subterminal End { get { return end; } }
            public Dravarel.Adk.Polyline.ArcCollection Arcs { get { return arcs; } }
            public Dravarel.Adk.Primitive Primitive { get { return pri; } }
            public bool Forwards { get { return forwards; } }

            /// <summary>
            /// Path length in the travel direction, wrapping round the polyline when negative. With
            /// total length 10, start at 8 and end at 2 going forwards: -6 + 10 = 4. Going
            /// backwards from 2 to 8: -6 becomes 4 the same way.
            /// </summary>
            public double Length
            {
                get
                {
                    double len = End.along - Start.along;
                    if (!Forwards)
                        len = -len;
                    if (len < 0)
                        foreach (Dravarel.Adk.Arc a in Arcs)
                            len += a.Length;
                    return len;
                }
            }
        }

        /// <summary>
        /// Picks the polyline, segment index and fraction for an edge hit, checking curve, surface,
        /// raster and OLE in that order. Other hits get null arcs, so callers build this only after
        /// an edge test.
        /// </summary>
        private struct LineLikePathInfo
        {
            public Dravarel.Adk.Polyline.ArcCollection arcs;
            public int segmentNumber;
            public double alongSegment;

            public LineLikePathInfo(Hit h)
            {
                HitGeometry hg = h.HitGeometry;
                if ((hg & (HitGeometry.Edge | HitGeometry.Curve)) == (HitGeometry.Edge | HitGeometry.Curve))
                {
                    arcs = h.LinePrimitive.Polyline.Arcs;
                    segmentNumber = h.LineSegmentNumber;
                    alongSegment = h.LineSegmentDistanceAlong;
                }
                else if ((hg & (HitGeometry.Edge | HitGeometry.Surface)) == (HitGeometry.Edge | HitGeometry.Surface))
                {
                    arcs = h.PhotoPrimitive.Polyline.Arcs;
                    segmentNumber = h.PhotoSegmentNumber;
                    alongSegment = h.PhotoSegmentDistanceAlong;
                }
                else if ((hg & (HitGeometry.Edge | HitGeometry.RasterUnderlay)) == (HitGeometry.Edge | HitGeometry.RasterUnderlay))
                {
                    arcs = h.RasterPrimitive.Polyline.Arcs;
                    segmentNumber = h.RasterSegmentNumber;
                    alongSegment = h.RasterSegmentDistanceAlong;
                }
                else if ((hg & (HitGeometry.Edge | HitGeometry.OleUnderlay)) == (HitGeometry.Edge | HitGeometry.OleUnderlay))
                {
                    arcs = h.OlePrimitive.Polyline.Arcs;
                    segmentNumber = h.OleSegmentNumber;
                    alongSegment = h.OleSegmentDistanceAlong;
                }
                else
                {
                    arcs = null;
                    segmentNumber = 0;
                    alongSegment = 0.0;
                }
            }
        }

        private static void getTracePathsAndJumps(List<PathOrJump> hoverPaths, Hit[] pathStarts, HitWithFeedback[] pathEnds)
        {
            // Every edge start hit is paired with every edge end hit on the same primitive; point
            // hits are added at the end as straight jumps.
            List<Subpath> possible = new List<Subpath>(pathStarts.Length * pathEnds.Length);
            Dravarel.Adk.Primitive basePrim = null;
            double baseDistAlong = System.Double.NaN;
            for (int i = 0; i < pathStarts.Length; i++ )
            {
                Hit h1 = pathStarts[i];
                HitGeometry hg1 = h1.HitGeometry;
                if ((hg1 & (HitGeometry.Edge | HitGeometry.Curve)) == (HitGeometry.Edge | HitGeometry.Curve) ||
                    (hg1 & (HitGeometry.Edge | HitGeometry.Surface)) == (HitGeometry.Edge | HitGeometry.Surface) ||
                    (hg1 & (HitGeometry.Edge | HitGeometry.RasterUnderlay)) == (HitGeometry.Edge | HitGeometry.RasterUnderlay) ||
                    (hg1 & (HitGeometry.Edge | HitGeometry.OleUnderlay)) == (HitGeometry.Edge | HitGeometry.OleUnderlay))
                {
                    LineLikePathInfo arcs1 = new LineLikePathInfo(h1);
                    // Don't rerun jump against start on a new surface
                    if (h1.Primitive != basePrim || arcs1.segmentNumber + arcs1.alongSegment != baseDistAlong)
                    {
                        basePrim = h1.Primitive;
                        baseDistAlong = arcs1.segmentNumber + arcs1.alongSegment;
                        // A closed polyline can be traced either way round, so each pairing is
                        // added in both directions.
                        bool fullyClosed = arcs1.arcs[0].Start == arcs1.arcs[arcs1.arcs.Count-1].End;
                        double distanceStart = pathDistance(arcs1.arcs, arcs1.segmentNumber, arcs1.alongSegment);
                        // The distance from the first start hit; the sort prefers paths whose ends
                        // are near the best-ranked hits.
                        double jumpStart = (h1.Position - pathStarts[0].Position).Length;
                        double queueAlong = Double.NaN;
                        for (int j = 0; j < pathEnds.Length; j++)
                        {
                            Hit h2 = pathEnds[j].m_hit;
                            HitGeometry hg2 = h2.HitGeometry;
                            if ((hg2 & (HitGeometry.Edge | HitGeometry.Curve)) == (HitGeometry.Edge | HitGeometry.Curve) ||
                                (hg2 & (HitGeometry.Edge | HitGeometry.Surface)) == (HitGeometry.Edge | HitGeometry.Surface) ||
                                (hg2 & (HitGeometry.Edge | HitGeometry.RasterUnderlay)) == (HitGeometry.Edge | HitGeometry.RasterUnderlay) ||
                                (hg2 & (HitGeometry.Edge | HitGeometry.OleUnderlay)) == (HitGeometry.Edge | HitGeometry.OleUnderlay))
                            {
                                LineLikePathInfo arcs2 = new LineLikePathInfo(h2);
                                // Only end hits on the start's primitive can be traced, and
                                // consecutive ends at the same position are skipped.
                                if (h1.Primitive == h2.Primitive && arcs2.segmentNumber+arcs2.alongSegment != queueAlong)
                                {
                                    queueAlong = arcs2.segmentNumber+arcs2.alongSegment;
                                    double jump2 = (h2.Position - pathEnds[0].m_hit.Position).Length;
                                    double distance2 = pathDistance(arcs2.arcs, arcs2.segmentNumber, arcs2.alongSegment);
                                    // The default direction runs from the smaller distance along
                                    // the path to the larger.
                                    bool forwards = (distanceStart <= distance2);
                                    possible.Add(new Subpath(
                                        h1.Primitive, arcs1.arcs,
                                        new Subterminal(distanceStart, jumpStart, i),
                                        new Subterminal(distance2, jump2, j),
                                        forwards));
                                    if (fullyClosed)
                                    {
                                        possible.Add(new Subpath(
                                            h1.Primitive, arcs1.arcs,
                                            new Subterminal(distanceStart, jumpStart, i),
                                            new Subterminal(distance2, jump2, j),
                                            !forwards));
                                    }
                                    
                                }
                            }
                        }
                    }
                }
            }
            // better sorting: deals with deviations from ideal which are caused by some zero-length
            // subparts occurring in paths.
            possible.Sort(delegate (Subpath a, Subpath b)
            {
                // Within a primitive, paths with a smaller total jump come first, then shorter
                // paths; differences within 0.0001 count as equal. Across primitives, the end
                // hit's index in the snap result decides.
                if (a.Primitive == b.Primitive)
                {
                    if (a.Start.jump + a.End.jump + 0.0001 < b.Start.jump + b.End.jump)
                        return -1;
                    if (a.Start.jump + a.End.jump > b.Start.jump + b.End.jump + 0.0001)
                        return 1;
                    double c = a.Length - b.Length;
                    if (c < -0.0001)
                        return -1;
                    if (c > 0.0001)
                        return 1;
                    return 0;
                }
                if (a.End.index < b.End.index)
                    return -1;
                else
                    return 1;
            });
            foreach (Subpath sp in possible)
                hoverPaths.Add(new PathOrJump(pathStarts[sp.Start.index], pathEnds[sp.End.index], sp.Forwards));
            // Point jumps use only the first point start hit, paired with every point end hit;
            // they follow all traced paths.
            for (int i=0; i<pathStarts.Length; i++)
                if ((pathStarts[i].HitGeometry & (HitGeometry.Point | HitGeometry.Curve)) == (HitGeometry.Point | HitGeometry.Curve))
                {
                    for (int j=0; j<pathEnds.Length; j++)
                        if ((pathEnds[j].m_hit.HitGeometry & (HitGeometry.Point | HitGeometry.Curve)) == (HitGeometry.Point | HitGeometry.Curve))
                            hoverPaths.Add(new PathOrJump(pathStarts[i], pathEnds[j], true));
                    break;
                }
        }

        /// <summary>
        /// Sums the lengths of the earlier segments plus the fraction of the current one. With
        /// lengths [3, 4, 5], segment 2 at 0.5 gives 3 + 4 + 2.5 = 9.5.
        /// </summary>
        private static double pathDistance(Dravarel.Adk.Polyline.ArcCollection arcs, int segNumber, double distAlong)
        {
            double r = 0.0;
            for (int j=0; j<segNumber; j++)
                r += arcs[j].Length;
            r += arcs[segNumber].Length * distAlong;
            return r;
        }


        #endregion

        #region ICommandProcessor Members

        /// <summary>
        /// Copies the shared fields of the hover result and swaps in the chosen hit, trace start
        /// and direction.
        /// </summary>
        private static SnapEventArgs mkSnapEventArgs(FullHoverSnapEventArgs e, Hit h, Hit traceStart, bool forwards)
        {
            return new Snapper.ASnapEventArgs(e.ModifierKeys, e.MouseButtons, e.AllowedEffect,
                e.Data, e.TickCount, e.Window,
                e.OverlaySet, h, traceStart, forwards);
        }

        private void snapper_HoverFeedback(object sender, FullHoverSnapEventArgs e)
        {
            hoverGuideWaveTimer.Stop();
            hoverSnapCycleIndex = 0;
            hoverSnapPathsJumpsAndHits.Clear();
            // With tracing on and no start yet, only point and edge hits are offered, since only
            // those can start a trace; with a start, traced paths are offered instead.
            if (this.CommandSettings.Tracing != Tracing.None)
            {
                Hit[] startHits = PathStartHits;
                if (startHits == null)
                {
                    foreach (HitWithFeedback h in e.Hits)
                    {
                        HitGeometry hg = h.m_hit.HitGeometry;
                        if ((hg & (HitGeometry.Point | HitGeometry.Curve)) == (HitGeometry.Point | HitGeometry.Curve)
                            || (hg & (HitGeometry.Edge | HitGeometry.Curve)) == (HitGeometry.Edge | HitGeometry.Curve)
                            || (hg & (HitGeometry.Edge | HitGeometry.Surface)) == (HitGeometry.Edge | HitGeometry.Surface)
                            || (hg & (HitGeometry.Edge | HitGeometry.RasterUnderlay)) == (HitGeometry.Edge | HitGeometry.RasterUnderlay)
                            || (hg & (HitGeometry.Edge | HitGeometry.OleUnderlay)) == (HitGeometry.Edge | HitGeometry.OleUnderlay))
                            hoverSnapPathsJumpsAndHits.Add(new PathOrJump(null, h, true));
                    }
                }
                else
                {
                    getTracePathsAndJumps(hoverSnapPathsJumpsAndHits, startHits, e.Hits);
                }
            }
            else
            {
                foreach (HitWithFeedback h in e.Hits)
                    hoverSnapPathsJumpsAndHits.Add(new PathOrJump(null, h, true));
            }
            if (hoverSnapPathsJumpsAndHits.Count > 0)
            {
                hoverSnapFullHitData = e;
                PathOrJump p = hoverSnapPathsJumpsAndHits[0];
                SnapEventArgs seNow = mkSnapEventArgs(hoverSnapFullHitData, p.end.m_hit, p.start, p.forwards);
                // Only a handler that still holds a deferred hover receives OnHoverSnap, and the
                // drop effect it picks is kept for the next drag event.
                if (hoverDeferredHandler != null)
                {
                    hoverDeferredHandler.OnHoverSnap(seNow);
                    lastDropEffect = seNow.Effect;
                }
                drawVisibleSnapperGuides(seNow.OverlaySet, p.end);
                OnHoverFeedback(new HoverFeedbackEventArgs(
                    p.end.m_snapCode,
                    p.end.m_feedbackPoint,
                    e.FeedbackPlaneNormal,
                    seNow));
            }
            else
            {
                // With no candidates, feedback still goes out with NotPresent, so no marker is
                // drawn but listeners hear of the empty result.
                hoverSnapFullHitData = null;
                OnHoverFeedback(new HoverFeedbackEventArgs(SnapResult.s_NotPresent, new Point(0, 0, 0),
                    e.FeedbackPlaneNormal, mkSnapEventArgs(e, null, null, true)));
            }

            // The deferred OnHover is dropped once the real snap has arrived, and the wave timer
            // starts counting from this feedback.
            cancelDeferredHover();
            hoverGuideWaveTimer.Start();
        }

		private void snapper_HoverSnapFailed(object sender, SnapFailedEventArgs e)
		{
			OnHoverSnapFailed(e);
			hoverGuideWaveTimer.Stop();
            cancelDeferredHover();
			// After a failed hover snap, drag-over reports no drop effect until a later hover sets
			// one.
			lastDropEffect = DragDropEffects.None;
		}
        #endregion
    }
}
