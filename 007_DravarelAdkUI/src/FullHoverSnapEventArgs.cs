/*
 * Packs one snap event's input state (modifier keys, mouse buttons, drag-drop effects and data,
 * tick count, window, overlay set, feedback plane normal and hits) into an internal EventArgs. The
 * constructor sets every field once, and each property only returns its field, so no member here
 * changes a field after construction.
 */
using System;
using System.Windows.Forms;
using Dravarel.Adk;
using Dravarel.AdkImp;

namespace Dravarel.Adk.UI {
	internal class FullHoverSnapEventArgs : EventArgs
	{
		private Keys	modifierKeys;
		private MouseButtons	mouseButtons;
		private DragDropEffects	allowedEffect;
		private IDataObject	data;
		private int	tickCount;
		private Window	drg;
		private OverlaySet	overlaySet;
		private Vector	feedbackPlaneNormal;
		/// <summary>
		/// The constructor stores the caller's array reference without copying it, and Hits returns
		/// that same reference, so any change to its elements is seen by every holder of the array.
		/// </summary>
		private HitWithFeedback[] hits;

		public FullHoverSnapEventArgs(
			Keys	modifierKeys,
			MouseButtons	mouseButtons,
			DragDropEffects	allowedEffects,
			IDataObject	data,
			int	tickCount,
			Window	drg,
			OverlaySet	overlaySet,
			Vector	feedbackPlaneNormal,
			HitWithFeedback[]	hits) {
			this.modifierKeys = modifierKeys;
			this.mouseButtons = mouseButtons;
			this.allowedEffect = allowedEffects;
			this.data = data;
			this.tickCount = tickCount;
			this.drg = drg;
			this.overlaySet = overlaySet;
			this.feedbackPlaneNormal = feedbackPlaneNormal;
			this.hits = hits;
		}

		public Vector	FeedbackPlaneNormal {
			get {
				return feedbackPlaneNormal;
			}
		}

		public Keys	ModifierKeys {
			get {
				return modifierKeys;
			}
		}
		public MouseButtons	MouseButtons {
			get {
				return mouseButtons;
			}
		}

		public int	TickCount {
			get {
				return tickCount;
			}
		}

		public Window	Window {
			get {
				return drg;
			}
		}

		public OverlaySet	OverlaySet {
			get {
				return overlaySet;
			}
		}

		public DragDropEffects	AllowedEffect {
			get {
				return allowedEffect;
			}
		}

		public IDataObject	Data {
			get {
				return data;
			}
		}

		public HitWithFeedback[] Hits {
			get {
				return hits;
			}
		}
	}
}
