/*
 * Abstract event data for snap, hover-snap and hover events. It exposes the hit found, the window
 * and time of the snap, the key and mouse state when the snap began, drag-and-drop data and
 * effects, an overlay set for temporary graphics, and the start hit and direction of a trace.
 * Every member is abstract and only Effect has a setter, so a subclass supplies all the values and
 * a handler can write back only the drop effect.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
namespace Dravarel.Adk.UI
{
	#region Documentation
	/// <include file='DocUI.xml' path='DocUI/SnapEventArgs/Class/Doc/*'/>
	#endregion Documentation
	[
		Description( "The event parameter for a Snap, HoverSnap or Hover event." ),
		DefaultProperty( "Hit" ),
	]
	public abstract class SnapEventArgs
		: EventArgs
	{
		[
		Description( "Which drag-and-drop operations are allowed by the drag source" ),
		Category( "DragDrop" )
		]
		public abstract DragDropEffects AllowedEffect { get; }

		[
		Description( "The data being dragged" ),
		Category( "DragDrop" )
		]
		public abstract IDataObject Data { get; }

		/// <summary>
		/// DefaultValue only guides designers and serializers; it does not set the value, which
		/// each subclass must return.
		/// </summary>
		[
		Description( "The target drop effect in a drag-and-drop operation" ),
		Category( "DragDrop" ),
		DefaultValue( DragDropEffects.None )
		]
		public abstract DragDropEffects Effect { get; set; }

		[
		Description( "A copy of the modifier keys in effect when the snap calculation started." ),
		Category( "Key" )
		]
		public abstract Keys ModifierKeys { get; }

		[
		Description( "Indicates which mouse buttons were pressed when the snap calculation started." ),
		Category( "Mouse" )
		]
		public abstract MouseButtons MouseButtons { get; }

		[
		Description( "Drawing surfaces for dragging and rubberbanding graphics" ),
		Category( "Appearance" )
		]
		public abstract OverlaySet OverlaySet { get; }

		[
		Description( "The time when this snap originated." ),
		Category( "Behavior" )
		]
		public abstract int TickCount { get; }

		[
		Description( "The Window where this snap was made" ),
		Category( "Behavior" )
		]
		public abstract Window Window { get; }

		[
		Description( "The position or drawing entity identified by the snap." ),
		Category( "Behavior" )
		]
		public abstract Hit Hit { get; }

		[
		Description( "The position or drawing entity of the start of a trace operation." ),
		Category( "Behavior" )
		]
		public abstract Hit TraceHit0 { get; }
	
		[
		Description( "Whether a trace operation runs forwards or backwards around a closed primitive." ),
		Category( "Behavior" )
		]
		public abstract bool TraceForwards { get; }

		/// <summary>
		/// The constructor is protected, so instances come only from subclasses.
		/// </summary>
		protected SnapEventArgs()
		{
		}
	}
}
