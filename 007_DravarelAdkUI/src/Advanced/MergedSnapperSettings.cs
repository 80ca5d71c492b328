using System.ComponentModel;
using System.Windows.Forms;
using Dravarel.Adk;

namespace Dravarel.Adk.UI.Advanced {
	/// <summary>
	/// A class combining a set of default settings with a set of settings from
	/// a client supplying some subset of the options; but only the subset
	/// offered at the time this class was written.  Useful for writing
	/// complete <see cref="ISinglePointSnapper"/> and <see cref="IRubberBander"/> implementations.
	/// </summary>
	/// <seealso cref="ISnapperSettings"/>
	/// <seealso cref="ICommandSettings"/>
	/// <seealso cref="ISnapperSettingsProvider"/>
	/// <seealso cref="ICommandSettingsProvider"/>
	/// <seealso cref="MergedCommandSettings"/>
	/// <seealso cref="Dravarel.Adk.UI.Grips.GripCountProvider"/>
	/// <seealso cref="Dravarel.Adk.UI.Grips.GripDataProvider"/>
	public class MergedSnapperSettings
		: ISnapperSettings {

		/// <summary>
		/// Constructor used if the add-in and the base object need to be kept separate.  If the
		/// add-in and the base object are the same object for some reason, pass the same object
		/// for both parameters.
		/// </summary>
		/// <param name="car">The add-in object, which either supplies its own values or returns
		/// those supplied by the base object</param>
		/// <param name="cdr">The basic settings object</param>
		public MergedSnapperSettings(
			ISnapperSettingsProvider car,
			ISnapperSettings cdr) {
			// Both references are stored as given, with no checks. A null car or cdr only shows up
			// when a property is first read.
			this.car = car;
			this.cdr = cdr;
		}
		#region ISnapperSettings Members

		/// <summary>
		/// Whether Axes snaps are allowed
		/// </summary>
		public bool AllowAxesSnap {
			// Every property is recomputed on each read by asking car, with cdr as the fallback;
			// nothing is cached. For example, a provider that overrides only GetSnapRadius to
			// return 10 makes SnapRadius 10, while every other property matches cdr, and later
			// changes in cdr show up at once.
			get { return car.GetAllowAxesSnap(cdr); }
		}
		/// <summary>
		/// Whether Normal snaps are allowed
		/// </summary>
		[
		Description("Whether Normal snaps are allowed"),
		Category("Behavior")
		]
		public TNSnap	AllowNormalSnap {
			// Same delegation as above: the provider's GetAllowNormalSnap decides, given the
			// defaults.
			get { return car.GetAllowNormalSnap(cdr); }
		}
		/// <summary>
		/// Whether Tangent snaps are allowed
		/// </summary>
		[
		Description("Whether Tangent snaps are allowed"),
		Category("Behavior")
		]
		public TNSnap	AllowTangentSnap {
			get { return car.GetAllowTangentSnap(cdr); }
		}
		/// <summary>
		/// The cursor a Viewer will use while this snap handler is active
		/// </summary>
		[
		Description("The cursor a Viewer will use while this snap handler is active"),
		Category("Mouse")
		]
		public Cursor	Cursor {
			get { return car.GetCursor(cdr); }
		}
		/// <summary>
		/// The virtual key code which triggers a snap cycle
		/// </summary>
		public Keys CycleKeyData {
			get {
				// Read through the provider like the others, so the key that triggers a snap cycle
				// can differ per add-in.
				return car.GetCycleKeyData(cdr);
			}
		}
		/// <summary>
		/// Whether Grid snaps are allowed
		/// </summary>
		[
		Description("Whether Grid snaps are allowed"),
		Category("Behavior")
		]
		public bool GridOn {
			get { return car.GetGridOn(cdr); }
		}
		/// <summary>
		/// The X and Y spacing of the snap grid.
		/// </summary>
		[
		Description("The X and Y spacing of the snap grid."),
		Category("Behavior")
		]
		public Vector GridSpacing {
			get { return car.GetGridSpacing(cdr); }
		}
		/// <summary>
		/// The geometry type filter, which controls the type of primitive which can be snapped.  For
		/// example, if you want to let the user snap only at the end of a line, this lets you
		/// provide that restriction.
		/// </summary>
		[
		Description("The geometry type filter."),
		Category("Behavior")
		]
		public HitGeometry	HitGeometry {
			get { return car.GetHitGeometry(cdr); }
		}
		/// <summary>
		/// The inclusion list filter, which limits the objects from which snaps can come.
		/// </summary>
		[
		Description("The inclusion list filter"),
		Category("Behavior")
		]
		public string HitInclusionList {
			get { return car.GetHitInclusionList(cdr); }
		}
		/// <summary>
		/// The editability filter, which limits the objects from which snaps can come.
		/// </summary>
		[
		Description("The editability filter."),
		Category("Behavior")
		]
		public SnapEditable	HitOnlyEditable {
			get { return car.GetHitOnlyEditable(cdr); }
		}
		/// <summary>
		/// Whether snaps can find a line or point which is currently
		/// drawn as a hidden line, or whether they must appear visible.  The
		/// snap can always find surfaces under other surfaces, although there
		/// may need to be a -CURSORLOCATE to actually see the hole.
		/// </summary>
		[
		Description("Whether snaps can find hidden lines in a hidden-line view."),
		Category("Behavior")
		]
		public bool	ObserveHiddenLine {
			// Passed through the provider like the others; this class adds no logic about hidden
			// lines.
			get { return car.GetObserveHiddenLine(cdr); }
		}
		/// <summary>
		/// Text string representing the prompt the user is asked to respond to
		/// </summary>
		[
		Description("Gets and sets the prompt text to display."),
		Category("Behavior")
		]
		public string Prompt {
			get { return car.GetPrompt(cdr); }
		}
		/// <summary>
		/// The local coordinate axes being used for snapping
		/// </summary>
		[
		Description("The snapping reference axes"),
		Category("Behavior")
		]
		public Axes		ReferenceAxes {
			get { return car.GetReferenceAxes(cdr); }
		}
		/// <summary>
		/// The reference point for Tangent, Normal and Axes snaps.
		/// </summary>
		[
		Description("The reference point for Tangent, Normal and Axes snaps."),
		Category("Behavior")
		]
		public Point ReferencePoint {
			get { return car.GetReferencePoint(cdr); }
		}
		/// <summary>
		/// The radius in pixels of the ellipsoid of snapping.
		/// </summary>
		[
		Description("The search radius for snapping."),
		Category("Behavior")
		]
		public double SnapRadius {
			get { return car.GetSnapRadius(cdr); }
		}
		#endregion

		/// <summary>
		/// Assigned only in the constructor, so the pairing of add-in and defaults is fixed for the
		/// object's lifetime.
		/// </summary>
		private ISnapperSettingsProvider car;
		private ISnapperSettings cdr;
	}
}
