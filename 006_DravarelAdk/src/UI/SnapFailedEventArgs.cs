/*
 * Event data for a failed snap: the constructor turns the snap code into a failure reason and
 * keeps the modifier keys, mouse buttons and tick count. Only Handled can be changed afterwards.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
namespace Dravarel.Adk.UI
{
	#region Documentation
	/// <include file='DocUI.xml' path='DocUI/SnapFailedEventArgs/Class/Doc/*'/>
	#endregion Documentation
	public class SnapFailedEventArgs
		: EventArgs
	{

		/// <summary>
		/// Handled starts false, which matches its DefaultValue, and a handler can set it.
		/// </summary>
		[
		Description( "Whether this event can be considered dealt with" ),
		Category( "Behavior" ),
		DefaultValue( false )
		]
		public bool Handled { get { return handled; } set { handled = value; } }
		bool handled;

		[
		Description( "The snap code which caused the failure" ),
		Category( "Behavior" )
		]
		public SnapFailedReason SnapFailedReason { get { return snapFailedReason; } }
		SnapFailedReason snapFailedReason;

		[
		Description( "A copy of the modifier keys in effect when the snap calculation started." ),
		Category( "Key" )
		]
		public Keys ModifierKeys { get { return modifierKeys; } }
		Keys modifierKeys;

		[
		Description( "Indicates which mouse buttons were pressed when the snap calculation started." ),
		Category( "Mouse" )
		]
		public MouseButtons MouseButtons { get { return mouseButtons; } }
		MouseButtons mouseButtons;

		[
		Description( "The time when this snap originated." ),
		Category( "Behavior" )
		]
		public int TickCount { get { return tickCount; } }
		int tickCount;

		/// <summary>
		/// The constructor is internal, so only code in this assembly can create the event data.
		/// </summary>
		internal SnapFailedEventArgs(
			SnapCode snapCode,
			Keys modifierKeys,
			MouseButtons mouseButtons,
			int tickCount
		)
		{
			// Five snap codes have a reason of their own and every other code falls to
			// NothingFound; for example, SnapCode.Centre gives NoCenterOfStraightLine.
			switch( snapCode )
			{
				case SnapCode.Centre:
					snapFailedReason = SnapFailedReason.NoCenterOfStraightLine;
					break;
				case SnapCode.End:
					snapFailedReason = SnapFailedReason.NoSuitableLineEnd;
					break;
				case SnapCode.Inside:
					snapFailedReason = SnapFailedReason.NoClosedPrimitive;
					break;
				case SnapCode.Normal:
					snapFailedReason = SnapFailedReason.CannotConstructNormal;
					break;
				case SnapCode.Tangent:
					snapFailedReason = SnapFailedReason.CannotConstructTangent;
					break;
				default:
					snapFailedReason = SnapFailedReason.NothingFound;
					break;
			}
			// Keys and MouseButtons are enums, so these fields hold value copies fixed at
			// construction.
			this.modifierKeys = modifierKeys;
			this.mouseButtons = mouseButtons;
			this.tickCount = tickCount;

		}

	}

}
