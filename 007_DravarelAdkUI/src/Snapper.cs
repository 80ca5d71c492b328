using System;
using System.Collections.Generic;
using System.Windows.Forms;

using Dravarel.AdkImp;

namespace Dravarel.Adk.UI
{
	/// <summary>
	/// The command processor's snapper: turns a pointer position in a viewer's view plane into
	/// hits through the implementation's snapper (Dravarel.AdkImp.Snapper), at once or as a queued
	/// hover whose answer comes back as a HoverFeedback or HoverSnapFailed event.
	/// </summary>
	internal class Snapper : IDisposable
	{
		private Dravarel.AdkImp.Snapper hoverSnapper = new Dravarel.AdkImp.Snapper();
		/// <summary>Counts queued hovers; an answer is dropped unless it is for the latest one.</summary>
		private int queued;

		public event FullHoverSnapEventHandler HoverFeedback;
		public event SnapFailedEventHandler HoverSnapFailed;

		/// <summary>The snap made on a mouse press, and the guides that took part in it.</summary>
		internal class SnapEventArgsAndGuides
		{
			public SnapEventArgs sea;
			public Guide[] guides;

			public SnapEventArgsAndGuides( SnapEventArgs sea, Guide[] guides )
			{
				this.sea = sea;
				this.guides = guides;
			}
		}

		/// <summary>The snap event parameter the processor hands to commands; Hit is null for a failed snap.</summary>
		internal class ASnapEventArgs : SnapEventArgs
		{
			private Keys modifierKeys;
			private MouseButtons mouseButtons;
			private DragDropEffects allowedEffect;
			private DragDropEffects effect;
			private IDataObject data;
			private int tickCount;
			private Window window;
			private OverlaySet overlaySet;
			private Hit hit;
			private Hit traceHit0;
			private bool traceForwards;

			public ASnapEventArgs( Keys modifierKeys, MouseButtons mouseButtons, DragDropEffects allowedEffect,
				IDataObject data, int tickCount, Window window, OverlaySet overlaySet, Hit hit, Hit traceHit0, bool traceForwards )
			{
				this.modifierKeys = modifierKeys;
				this.mouseButtons = mouseButtons;
				this.allowedEffect = allowedEffect;
				this.data = data;
				this.tickCount = tickCount;
				this.window = window;
				this.overlaySet = overlaySet;
				this.hit = hit;
				this.traceHit0 = traceHit0;
				this.traceForwards = traceForwards;
			}

			public override DragDropEffects AllowedEffect { get { return allowedEffect; } }
			public override IDataObject Data { get { return data; } }
			public override DragDropEffects Effect { get { return effect; } set { effect = value; } }
			public override Keys ModifierKeys { get { return modifierKeys; } }
			public override MouseButtons MouseButtons { get { return mouseButtons; } }
			public override OverlaySet OverlaySet { get { return overlaySet; } }
			public override int TickCount { get { return tickCount; } }
			public override Window Window { get { return window; } }
			public override Hit Hit { get { return hit; } }
			public override Hit TraceHit0 { get { return traceHit0; } }
			public override bool TraceForwards { get { return traceForwards; } }
		}

		/// <summary>
		/// The hover's first answer, from the pointer alone: a free position at p when the hit
		/// geometry allows free positions, else no hit.
		/// </summary>
		public static SnapEventArgs DotSnap( Keys modifierKeys, MouseButtons mouseButtons, DragDropEffects allowedEffect,
			IDataObject data, int tickCount, Window window, OverlaySet overlaySet, HitGeometry hitGeometry, Point p )
		{
			Hit hit = null;
			if( ( hitGeometry & HitGeometry.Free ) == HitGeometry.Free && p.IsFinite )
				hit = new Hit( window.Document, HitGeometry.Free, SnapType.Fixed, p, default( Arc ), null, null, null, 0, 0, default( Justification ) );
			return new ASnapEventArgs( modifierKeys, mouseButtons, allowedEffect, data, tickCount, window, overlaySet, hit, null, true );
		}

		/// <summary>Snaps at once at view-plane position (x, y), onto the drawing or the guides; the hits come best first, none when nothing is found.</summary>
		public static HitWithFeedback[] ScreenSnapHits( double x, double y, SnapCode snapCode, Window window, OverlaySet overlaySet,
			View view, Presentation extraDataPresentation, double radius, ISnapperSettings settings, ICollection<Guide> guides,
			Keys modifierKeys, MouseButtons mouseButtons, DragDropEffects allowedEffect, IDataObject data, int tickCount )
		{
			return Dravarel.AdkImp.Snapper.ThreeDSnap( view.ToModel( new Point( x, y, 0 ) ), snapCode, window,
				(ViewerPresentation)extraDataPresentation, radius, settings.HitGeometry,
				settings.HitOnlyEditable, settings.HitInclusionList, settings.AllowAxesSnap,
				settings.AllowTangentSnap, settings.AllowNormalSnap, settings.GridOn,
				settings.GridSpacing.X, settings.GridSpacing.Y, settings.ObserveHiddenLine,
				settings.ReferenceAxes, settings.ReferencePoint, guides );
		}

		/// <summary>As ScreenSnapHits, giving the best hit (or none) as a snap event.</summary>
		public static SnapEventArgsAndGuides ScreenSnap( double x, double y, SnapCode snapCode, Window window, OverlaySet overlaySet,
			View view, Presentation extraDataPresentation, double radius, ISnapperSettings settings, ICollection<Guide> guides,
			Keys modifierKeys, MouseButtons mouseButtons, DragDropEffects allowedEffect, IDataObject data, int tickCount )
		{
			HitWithFeedback[] hits = ScreenSnapHits( x, y, snapCode, window, overlaySet, view, extraDataPresentation, radius,
				settings, guides, modifierKeys, mouseButtons, allowedEffect, data, tickCount );
			Hit hit = hits.Length == 0 ? null : hits[0].m_hit;
			return new SnapEventArgsAndGuides( new ASnapEventArgs( modifierKeys, mouseButtons, allowedEffect, data, tickCount,
				window, overlaySet, hit, null, true ), hits.Length == 0 ? new Guide[0] : hits[0].m_guides );
		}

		/// <summary>The snap code a key stands for: its letter (A, B, C, D, E, F, G, I, L, M, O, P, T, V), else Normal.</summary>
		public static SnapCode SnapCode( char key )
		{
			if( key > 0 && key < 256 && Enum.IsDefined( typeof( SnapCode ), (byte)key ) )
				return (SnapCode)(byte)key;
			return Dravarel.Adk.UI.SnapCode.Normal;
		}

		/// <summary>Guides only help snaps that can give positions.</summary>
		public static bool guidelinesAreRequired( HitGeometry hitGeometry )
		{
			return ( hitGeometry & HitGeometry.Position ) == HitGeometry.Position;
		}

		/// <summary>
		/// Queues a hover snap at view-plane position (x, y). Its answer replaces any earlier one
		/// still pending: HoverFeedback with the hits, or, when nothing is found, failed and
		/// HoverSnapFailed.
		/// </summary>
		public void QueueHover( double x, double y, SnapCode snapCode, Window window, OverlaySet overlaySet,
			View view, Presentation extraDataPresentation, double radius, ISnapperSettings settings, ICollection<Guide> guides,
			Keys modifierKeys, MouseButtons mouseButtons, DragDropEffects allowedEffect, IDataObject data, int tickCount,
			HoverSnapFailedHandler failed )
		{
			int mine = ++queued;
			hoverSnapper.QueueHover( view.ToModel( new Point( x, y, 0 ) ), snapCode, window,
				(ViewerPresentation)extraDataPresentation, radius, settings.HitGeometry,
				settings.HitOnlyEditable, settings.HitInclusionList, settings.AllowAxesSnap,
				settings.AllowTangentSnap, settings.AllowNormalSnap, settings.GridOn,
				settings.GridSpacing.X, settings.GridSpacing.Y, settings.ObserveHiddenLine,
				settings.ReferenceAxes, settings.ReferencePoint, guides,
				delegate( HitWithFeedback[] hits, Vector feedbackPlaneNormal )
				{
					if( mine != queued )
						return;
					// the answer's feedback replaces the last one on the overlay set, which is shown at once
					overlaySet.Erase();
					overlaySet.SetOpacity( 1.0 );
					if( hits.Length == 0 )
					{
						SnapFailedEventArgs e = new SnapFailedEventArgs( snapCode, modifierKeys, mouseButtons, tickCount );
						failed( e );
						if( HoverSnapFailed != null )
							HoverSnapFailed( this, e );
					}
					else if( HoverFeedback != null )
					{
						HoverFeedback( this, new FullHoverSnapEventArgs( modifierKeys, mouseButtons, allowedEffect, data,
							tickCount, window, overlaySet, feedbackPlaneNormal, hits ) );
					}
					overlaySet.Render();
				} );
		}

		/// <summary>Drops any pending hover; its answer is not reported.</summary>
		public void Cancel()
		{
			++queued;
			hoverSnapper.Cancel();
		}

		public void Dispose()
		{
			Cancel();
			hoverSnapper.Dispose();
		}
	}
}
