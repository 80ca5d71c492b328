/*
 * Groups overlays so that one call draws, erases, renders or changes the opacity of all of them,
 * passing each operation to every member in list order. Add subscribes to each member's Disposed
 * and Invalidated events, and Remove or Clear unsubscribes. As a result, a member that disposes
 * itself drops out of the set, and any member's invalidation is raised again as the set's own
 * Invalidated event. Clear and Dispose also dispose the members, while Remove only detaches them.
 * MoveToFront puts an overlay at index 0 of the list.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
namespace Dravarel.Adk.UI
{
	#region Documentation
	/// <include file='DocUI.xml' path='DocUI/OverlaySet/Class/Doc/*'/>
	#endregion Documentation
	[
	Description( "A layer of temporary graphics drawn in front of several viewers" ),
	DefaultProperty( "Window" ),
	DefaultEvent( "Invalidated" ),
	]
	public class OverlaySet
		: IOverlay, IEnumerable<Overlay>, IDisposable
	{
		#region Initializing
		//---------------------
		// Public constructors
		//---------------------
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Constructor/Doc/*'/>
		#endregion Documentation
		public OverlaySet()
		{
		}
		#endregion Initializing

		#region Access
		//------------------------------
		//  Adding and removing element
		//------------------------------
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="Add"]/*'/>
		#endregion Documentation
		public void Add( Overlay overlay )
		{
			if( overlay == null )
			{
				throw new ArgumentNullException( "overlay" );
			}
			// Duplicates are rejected before subscribing, so each member carries one pair of
			// handlers from this set and its invalidations are passed on once.
			if( contents.Contains( overlay ) )
			{
				throw new ArgumentOutOfRangeException( "overlay" );
			}
			contents.Add( overlay );
			overlay.Disposed += new EventHandler( overlay_Disposed );
			overlay.Invalidated += new InvalidOverlaysEventHandler( overlay_Invalidated );
		}
		#region Documentation
		/// <summary>
		/// Event handler by which this instance passes on an Invalidated event from its elements.
		/// </summary>
		/// <param name="sender"><c>null</c>.</param>
		/// <param name="e">Event arguments.</param>
		#endregion Documentation
		void overlay_Invalidated( object sender, InvalidOverlaysEventArgs e )
		{
			// Passes on the member's own event args, so the list of invalid overlays is unchanged,
			// while the sender becomes this set.
			if( Invalidated != null )
			{
				Invalidated( this, e );
			}
		}
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="Clear"]/*'/>
		#endregion Documentation
		public void Clear()
		{
			// The delegates are built once and reused for every member; they count as equal to the
			// ones Add attached, so the unsubscriptions take effect.
			EventHandler disposedHandler = new EventHandler( overlay_Disposed );
			InvalidOverlaysEventHandler invalidatedHandler = new InvalidOverlaysEventHandler( overlay_Invalidated );
			// Disposed is detached before Dispose runs, so a member's disposal cannot reach
			// overlay_Disposed and remove it from contents in the middle of this enumeration.
			foreach( Overlay overlay in contents )
			{
				overlay.Disposed -= disposedHandler;
				overlay.Invalidated -= invalidatedHandler;
				overlay.Dispose();
			}
			contents.Clear();
		}
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="MoveToFront"]/Doc/*'/>
		#endregion Documentation
		public void MoveToFront( Overlay overlay )
		{
			if( overlay == null )
			{
				throw new ArgumentNullException( "overlay" );
			}
			// Checking index 0 first avoids removing and reinserting an overlay that is already
			// there; on an empty set the indexer throws ArgumentOutOfRangeException here.
			if( contents[0] != overlay )
			{
				// Remove returning false means the overlay is not a member.
				if( !contents.Remove( overlay ) )
				{
					throw new ArgumentOutOfRangeException( "overlay" );
				}
				contents.Insert( 0, overlay );
			}
		}
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="MoveToFront"]/Param[@name="overlaysOfViewer"]/*'/>
		#endregion Documentation
		public void MoveToFront( ViewerOverlayCollection overlaysOfViewer )
		{
			if( overlaysOfViewer == null )
			{
				throw new ArgumentNullException( "overlaysOfViewer" );
			}
			// Only the first overlay of the viewer collection that is also a member moves to index
			// 0; the others stay where they are.
			foreach( Overlay overlay in overlaysOfViewer )
			{
				if( contents.Remove( overlay ) )
				{
					contents.Insert( 0, overlay );
					return;
				}
			}
			// Reached when no overlay of the collection belongs to this set, which includes an
			// empty collection.
			throw new ArgumentOutOfRangeException( "overlaysOfViewer" );
		}
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="Remove"]/Doc/*'/>
		#endregion Documentation
		public void Remove( Overlay overlay )
		{
			if( overlay == null )
			{
				throw new ArgumentNullException( "overlay" );
			}
			// Handlers are detached only after a successful removal; unlike Clear, Remove does not
			// dispose the overlay.
			if( !contents.Remove( overlay ) )
			{
				throw new ArgumentOutOfRangeException( "overlay" );
			}
			// Each new delegate compares equal to the one attached in Add, because delegate
			// equality compares target and method.
			overlay.Disposed -= new EventHandler( overlay_Disposed );
			overlay.Invalidated -= new InvalidOverlaysEventHandler( overlay_Invalidated );
		}
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="Remove"]/Param[@name="overlaysOfViewer"]/*'/>
		#endregion Documentation
		public void Remove( ViewerOverlayCollection overlaysOfViewer )
		{
			if( overlaysOfViewer == null )
			{
				throw new ArgumentOutOfRangeException( "overlaysOfViewer" );
			}
			// Every member found in the collection is removed and detached; the exception below is
			// raised only when none were found.
			int count = 0;
			foreach( Overlay overlay in overlaysOfViewer )
			{
				if( contents.Remove( overlay ) )
				{
					overlay.Disposed -= new EventHandler( overlay_Disposed );
					overlay.Invalidated -= new InvalidOverlaysEventHandler( overlay_Invalidated );
					count++;
				}
			}
			if( count == 0 )
			{
				throw new ArgumentOutOfRangeException( "overlaysOfViewer" );
			}
		}
		/// <summary>
		/// Removes a member that disposes itself, so later Draw and Render calls skip it; the cast
		/// takes the sender to be the disposed overlay.
		/// </summary>
		void overlay_Disposed( object sender, EventArgs e )
		{
			if( contents != null )
			{
				contents.Remove( (Overlay)sender );
			}
		}
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Event[@name="Disposed"]/Member/*'/>
		#endregion Documentation
		[
		Description( "Allows the Dispose method to be monitored" ),
		Category( "Action" )
		]
		public event EventHandler Disposed;

		#endregion Access

		#region Operations
		//-------------------------
		//  Drawing job description
		//--------------------------
		// 0.
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="Render"]/Doc/*'/>
		#endregion Documentation
		public void Render()
		{
			foreach( Overlay overlay in contents )
			{
				overlay.Render();
			}
		}
		//------------------------------
		//  Drawing geometric primitives
		//------------------------------
		// 1.
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="Draw_Geom"]/*'/>
		#endregion Documentation
		public void Draw( Polyline polyline, Pen pen )
		{
			// Each Draw overload passes its arguments unchanged to every member in list order;
			// with no members, nothing happens.
			foreach( Overlay overlay in contents )
			{
				overlay.Draw( polyline, pen );
			}
		}
		// 2.
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="Draw_GeomT"]/*'/>
		#endregion Documentation
		public void Draw( Polyline polyline, Pen pen, Transformation transform )
		{
			foreach( Overlay overlay in contents )
			{
				overlay.Draw( polyline, pen, transform );
			}
		}
		//-------------------
		//  Drawing primitive
		//-------------------
		// 1.
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="Draw_Prim"]/*'/>
		#endregion Documentation
		public void Draw( Primitive primitive, DrawMode drawMode )
		{
			foreach( Overlay overlay in contents )
			{
				overlay.Draw( primitive, drawMode );
			}
		}
		//-------------------
		//  Drawing primitive
		//-------------------
		// 2.
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="Draw_PrimT"]/*'/>
		#endregion Documentation
		public void Draw( Primitive primitive, DrawMode drawMode, Transformation transform )
		{
			foreach( Overlay overlay in contents )
			{
				overlay.Draw( primitive, drawMode, transform );
			}
		}
		// 3.
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="Draw_PrimTO"]/*'/>
		#endregion Documentation
		public void Draw( Primitive primitive, DrawMode drawMode, Obj parent, Transformation transform )
		{
			foreach( Overlay overlay in contents )
			{
				overlay.Draw( primitive, drawMode, parent, transform );
			}
		}
		//---------------
		//  Drawing data
		//---------------
		// 1.
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="Draw_Obj"]/*'/>
		#endregion Documentation
		public void Draw( Obj obj, DrawMode drawMode )
		{
			foreach( Overlay overlay in contents )
			{
				overlay.Draw( obj, drawMode );
			}
		}
		// 2.
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="Draw_ObjT"]/*'/>
		#endregion Documentation
		public void Draw( Obj obj, DrawMode drawMode, Transformation transform )
		{
			foreach( Overlay overlay in contents )
			{
				overlay.Draw( obj, drawMode, transform );
			}
		}
		// 3.
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="Draw_ObjL"]/*'/>
		#endregion Documentation
		public void Draw( Obj obj, DrawMode drawMode, ILayerLike parent, Transformation transform )
		{
			foreach( Overlay overlay in contents )
			{
				overlay.Draw( obj, drawMode, parent, transform );
			}
		}
		//------------
		//  Drawing hit
		//------------
		// 1.
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="Draw_Hit"]/*'/>
		#endregion Documentation
		public void Draw( Hit hit, Pen pen )
		{
			foreach( Overlay overlay in contents )
			{
				overlay.Draw( hit, pen );
			}
		}
		
		//--------
		// Erasing
		//--------
		// 1.
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="Erase"]/*'/>
		#endregion Documentation
		public void Erase()
		{
			foreach( Overlay overlay in contents )
			{
				overlay.Erase();
			}
		}
		//--------------
		// Invalidating
		//--------------
		// 1.
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="Invalidate"]/*'/>
		#endregion Documentation
		public void Invalidate()
		{
			// The steps run in order: erase all members, raise one Invalidated event that lists
			// all of them, then render all. Handlers therefore run between erasing and
			// re-rendering.
			foreach( Overlay overlay in contents )
			{
				overlay.Erase();
			}
			if( Invalidated != null )
			{
				// ToArray passes a snapshot, so a handler that changes the set does not alter the
				// array it receives.
				Invalidated( this, new InvalidOverlaysEventArgs( contents.ToArray() ) );
			}
			foreach( Overlay overlay in contents )
			{
				overlay.Render();
			}
		}
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Method[@name="SetOpacity"]/*'/>
		#endregion Documentation
		public void SetOpacity( double opacity )
		{
			// No range check is made here; the value goes to each member as given.
			foreach( Overlay overlay in contents )
			{
				overlay.Opacity = opacity;
			}
		}
		#region Documentation
		/// <include file='DocUI.xml' path='DocUI/OverlaySet/Event[@name="Invalidated"]/Member/*'/>
		#endregion Documentation
		[
		Description( "Raised when any overlays need to have their graphics drawn" ),
		Category( "Behavior" )
		]
		public event InvalidOverlaysEventHandler Invalidated;

		#endregion Operations

		#region Internals
		//-------------------
		// Private Data Area
		//-------------------
		private List<Overlay> contents = new List<Overlay>();
		#endregion Internals


		/// <summary>
		/// Returns the Overlays in the set as a .NET strongly ranked enumeration.
		/// </summary>
		/// <returns>The Overlays, in sequence.</returns>
		public IEnumerator<Overlay> GetEnumerator()
		{
			// List<Overlay>.Enumerator already implements IEnumerator<Overlay>, so the as-cast
			// boxes it and never yields null; changing the set during enumeration throws, as with
			// any List.
			return contents.GetEnumerator() as IEnumerator<Overlay>;
		}

		/// <summary>
		/// Returns the Overlays in the set as a weakly ranked .NET enumerator.
		/// </summary>
		/// <returns>The Overlays, in sequence.</returns>
		IEnumerator IEnumerable.GetEnumerator()
		{
			return contents.GetEnumerator();
		}
		/// <summary>
		/// Disposes all the overlays.
		/// As well as raising the Disposed event, this method also calls Dispose on
		/// all the contained Overlay elements.
		/// </summary>
		public void Dispose()
		{
			// Disposed is raised before Clear, so subscribers can still reach the members; Clear
			// then disposes each one, and a second Dispose raises the event again on an empty set.
			if( Disposed != null )
			{
				Disposed( this, EventArgs.Empty );
			}
			Clear();
		}



	}
}
