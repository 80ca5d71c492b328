using System.ComponentModel;
using System.Windows.Forms;
using Dravarel.Adk;

namespace Dravarel.Adk.UI.Advanced {
	/// <summary>
	/// A class combining a set of default settings with a set of settings from
	/// a client supplying some subset of the options; but only the subset
	/// offered at the time this class was written.  Useful for writing
	/// complete <see cref="ISinglePointSnapper"/> and <see cref="IRubberBander"/>
	/// implementations.
	/// </summary>
	/// <seealso cref="ISnapperSettings"/>
	/// <seealso cref="ICommandSettings"/>
	/// <seealso cref="ISnapperSettingsProvider"/>
	/// <seealso cref="ICommandSettingsProvider"/>
	/// <seealso cref="MergedSnapperSettings"/>
	/// <seealso cref="Dravarel.Adk.UI.Grips.GripCountProvider"/>
	/// <seealso cref="Dravarel.Adk.UI.Grips.GripDataProvider"/>
	public class MergedCommandSettings
		: MergedSnapperSettings, ICommandSettings, ISnapperSettings {
		/// <summary>
		/// Constructor used if the add-in and the base object need to be kept separate.  If the
		/// add-in and the base object are the same object for some reason, pass the same object
		/// for both parameters.
		/// </summary>
		/// <param name="car">The add-in object, which either supplies its own values or returns
		/// those supplied by the base object</param>
		/// <param name="cdr">The basic settings object</param>
		public MergedCommandSettings(
			ICommandSettingsProvider car,
			ICommandSettings cdr)
			: base(car, cdr) {
			// Kept as the command-level types so the command-only members below can reach them.
			// The base class holds the same two objects for the snapper members.
			this.car = car;
			this.cdr = cdr;
		}

		#region ICommandSettings Members

		/// <summary>
		/// The level of system graphic feedback required.
		/// </summary>
		[
		Description("The level of system graphic feedback required."),
		Category("Appearance")
		]
		public HoverFeedback HoverFeedback {
			// Resolved through the command provider, so an add-in can change the feedback level
			// without touching snapping.
			get { return car.GetHoverFeedback(cdr); }
		}
	
		/// <summary>
		/// Whether to generate a ClientValue event when the mouse is double-clicked.  If this is
		/// set <b>false</b>, the event is not suppressed by Dravarel, but may be suppressed by
		/// the command which uses this property.
		/// </summary>
		[
		Description("Whether to generate DoubleClick snap events"),
		Category("Behavior")
		]
		public bool	StandardDoubleClick {
			get {
				return car.GetStandardDoubleClick(cdr);
			}
		}

		[
		Category("Behavior")
		]
		public Point	? TraceFrom {
			// A null TraceFrom from the provider is passed on as null.
			get { return car.GetTraceFrom(cdr); }
		}
		
		[
		Category("Behavior")
		]
		public Tracing Tracing {
			get { return car.GetTracing(cdr); }
		}
		#endregion

		private ICommandSettingsProvider	car;
		private ICommandSettings	cdr;
	}
}
