using System;
using System.ComponentModel;

namespace Dravarel.Adk.UI
{
    /// <summary>
    /// Event arguments for the HoverFeedback event
    /// </summary>
    [Serializable]
    [Description("Provides information about a hover snap.")]
    public class HoverFeedbackEventArgs : EventArgs
    {
        #region Public Member Functions
        /// <summary>
        /// Feedback about the hovered item.
        /// </summary>
        public SnapResult FeedbackSnap { get { return feedbackSnap; } }

        /// <summary>
        /// The graphical location of the hover snap to be drawn; might or might not be
        /// FeedbackSnap.Position.
        /// </summary>
        public Point FeedbackPoint { get { return feedbackPoint; } }

        /// <summary>
        /// Any plane normal to use when drawing graphic tool tips.
        /// </summary>
        public Vector FeedbackPlaneNormal { get { return feedbackPlaneNormal; } }

        /// <summary>
        /// The hover snap associated with this transient feedback.
        /// </summary>
        public SnapEventArgs HoverSnap { get { return hoverSnap; } }
        #endregion

        #region Private and Protected Members
        /// <summary>
        /// These fields are stored exactly as passed, with no null checks, and the properties
        /// return them unchanged.
        /// </summary>
        private SnapResult feedbackSnap;
        private Point feedbackPoint;
        private Vector feedbackPlaneNormal;
        private SnapEventArgs hoverSnap;
        #endregion

        /// <summary>
        /// Creates the event arguments for a hover snap.
        /// </summary>
        public HoverFeedbackEventArgs(SnapResult feedbackSnap, Point feedbackPoint,
            Vector feedbackPlaneNormal, SnapEventArgs hoverSnap)
            : base()
        {
            // FeedbackPoint is stored apart from FeedbackSnap, so the drawn location can differ
            // from the snap position.
            this.feedbackSnap = feedbackSnap;
            this.feedbackPoint = feedbackPoint;
            this.feedbackPlaneNormal = feedbackPlaneNormal;
            this.hoverSnap = hoverSnap;
        }
    }
}
