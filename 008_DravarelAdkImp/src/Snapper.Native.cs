/*
 * Finds snap candidates for a point in a window and either returns them or delivers them later as
 * a hover answer. ThreeDSnap asks the kernel for vertex and edge hits within the radius and
 * filters each one by the hit geometry the caller allows. When free positions are allowed, it then
 * adds points on the caller's guides and a final free or grid-rounded point. QueueHover runs that
 * snap at once, stores the hits, tags them with a hover number shared across snappers and posts
 * the answer to the current synchronization context. onHoverSnap delivers the hits only while that
 * number is still the latest, and Cancel resets it so a pending answer is dropped.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using Dravarel.Adk;
using Dravarel.Adk.UI;
using AdkKernel;

namespace Dravarel.AdkImp
{
    /// <summary>A snap's hit with what is shown for it: the guides that took part, the snap made and the point to mark.</summary>
    public class HitWithFeedback
    {
        public Hit m_hit;
        /// <summary>
        /// This starts empty, so hits built without guides carry an empty array rather than null.
        /// </summary>
        public Guide[] m_guides = new Guide[0];
        public SnapResult m_snapCode;
        public Point m_feedbackPoint;
    }

    /// <summary>
    /// Snaps over the kernel stand-in: vertices and edges of the window's primitives near the
    /// point (nearest vertices first), each with the segments through it as guides, then where the
    /// hit geometry allows a free position, the points of the guides given and the free position. A
    /// queued hover is answered on the UI thread through the application's HoverSnap event.
    /// </summary>
    public partial class Snapper
    {
        /// <summary>
        /// This counter is shared by every snapper and incremented atomically, so each queued hover
        /// gets a distinct number. The first number is 1, which leaves 0 to mean no hover.
        /// </summary>
        private static int s_hovers;
        /// <summary>
        /// These are the hits of the latest queued hover. They are held until that hover is
        /// answered once or cancelled.
        /// </summary>
        private HitWithFeedback[] m_hoverHits;

        public Snapper()
        {
        }

        internal static unsafe HitWithFeedback[] ThreeDSnap(Point point, SnapCode snapCode, Window window, ViewerPresentation presentation,
            double radius, HitGeometry hitGeometry, SnapEditable hitOnlyEditable, string hitInclusionList, bool allowAxesSnap,
            TNSnap allowTangentSnap, TNSnap allowNormalSnap, bool gridOn, double gridSpacingX, double gridSpacingY,
            bool observeHiddenLine, Axes referenceAxes, Point referencePoint, ICollection<Guide> guides)
        {
            AdkWindow w = (AdkWindow)window;
            var hits = new List<HitWithFeedback>();
            // Vertices are sought for every snap code except Line, Dot and Grid, and edges only
            // for Neutral, Normal and Line. So Neutral and Normal seek both, Line seeks only
            // edges, and Dot or Grid seeks neither.
            bool vertices = snapCode != SnapCode.Line && snapCode != SnapCode.Dot && snapCode != SnapCode.Grid;
            bool edges = snapCode == SnapCode.Neutral || snapCode == SnapCode.Normal || snapCode == SnapCode.Line;
            // Modifiable asks for records at the Editable phase status, and any other setting
            // accepts Hittable ones.
            int minStatus = (int)(hitOnlyEditable == SnapEditable.Modifiable ? PhaseStatus.Editable : PhaseStatus.Hittable);
            List<SnapHit> found;
            using (DocInterlock l = new DocInterlock(w.m_document, false, false))
                found = AdkNative.Snap(l.adkDoc(), w.m_rec, minStatus, point.X, point.Y, Math.Max(radius, 1e-9), vertices, edges);
            foreach (SnapHit s in found)
            {
                string type = w.m_document.GetText(s.prim, "type");
                // The kinds of hit a primitive can give depend on its type text. A clump gives a
                // vertex number or an edge position. A line, or a primitive with no type, gives a
                // vertex number or a segment position. Any other type gives just the primitive and
                // a position.
                HitGeometry available = type == "clump" ? (s.vertex ? HitGeometry.ClumpVertexNumber : HitGeometry.ClumpEdgePosition)
                    : type == null || type == "line" ? (s.vertex ? HitGeometry.LineVertexNumber : HitGeometry.LineSegmentPosition)
                    : HitGeometry.Primitive | HitGeometry.Position;
                HitGeometry geometry = hitGeometry & available;
                // Intersecting with the caller's mask keeps only the allowed kinds, and a hit left
                // with neither Position nor Layer is skipped.
                if ((geometry & (HitGeometry.Position | HitGeometry.Layer)) == 0)
                    continue;
                // The hit is packed in a fixed order for HitOf: geometry, snap type, x, y, z,
                // layer, object, primitive, index, along, and a trailing zero.
                double[] link = { (int)geometry, (int)SnapType.Fixed, s.x, s.y, s.z, s.layer, s.obj, s.prim, s.index, s.along, 0 };
                Hit hit = w.m_document.HitOf(link);
                Point at = new Point(s.x, s.y, s.z);
                // Each segment through the hit becomes a Snapper guide: a one-arc polyline from
                // the segment's first three coordinates to its last three, anchored at the hit
                // point.
                hits.Add(new HitWithFeedback { m_hit = hit, m_snapCode = s.vertex ? SnapResult.Vertex : SnapResult.Line, m_feedbackPoint = at,
                    m_guides = s.segments.ConvertAll(g => new Guide(GuideSource.Snapper, new Polyline(new Arc(new Point(g[0], g[1], g[2]), new Point(g[3], g[4], g[5]))), at)).ToArray() });
            }
            // Guide points and the free point are added only when the mask holds every Position
            // bit and the point is finite.
            if ((hitGeometry & HitGeometry.Position) == HitGeometry.Position && point.IsFinite)
            {
                // the points of the guides, each with the guides it lies on
                Guide[] given = guides == null ? new Guide[0] : new List<Guide>(guides).ToArray();
                // Each guide is reduced to its first arc's start and end, plus 1 if it has ends
                // and 0 otherwise. The list keeps the order of given, so indices returned by the
                // kernel map straight back into it.
                List<double[]> lines = new List<Guide>(given).ConvertAll(g => new[] { g.Polyline.Arcs[0].Start.X, g.Polyline.Arcs[0].Start.Y,
                    g.Polyline.Arcs[0].Start.Z, g.Polyline.Arcs[0].End.X, g.Polyline.Arcs[0].End.Y, g.Polyline.Arcs[0].End.Z, g.HasEnds ? 1 : 0 });
                foreach (SnapHit s in AdkNative.SnapGuides(lines, point.X, point.Y, Math.Max(radius, 1e-9)))
                {
                    Point on = new Point(s.x, s.y, s.z);
                    hits.Add(new HitWithFeedback
                    {
                        m_hit = new Hit(w.Document, HitGeometry.Free, SnapType.Fixed, on, default(Arc), null, null, null, 0, 0, default(Justification)),
                        m_guides = Array.ConvertAll(s.guides, i => given[i]),
                        m_snapCode = s.guides.Length > 1 ? SnapResult.Xintersection : SnapResult.Line,
                        m_feedbackPoint = on
                    });
                }
                // Grid rounding needs the Grid code, the grid switched on and both spacings
                // positive, so a zero spacing is never divided by. With spacing 10 by 5, point
                // (23, 12) becomes (20, 10) and keeps its Z. Math.Round rounds halves to even, so
                // 25 with spacing 10 gives 20.
                bool grid = snapCode == SnapCode.Grid && gridOn && gridSpacingX > 0 && gridSpacingY > 0;
                Point at = grid ? new Point(Math.Round(point.X / gridSpacingX) * gridSpacingX, Math.Round(point.Y / gridSpacingY) * gridSpacingY, point.Z) : point;
                // The free or grid point is appended after every kernel and guide hit.
                hits.Add(new HitWithFeedback
                {
                    m_hit = new Hit(w.Document, HitGeometry.Free, SnapType.Fixed, at, default(Arc), null, null, null, 0, 0, default(Justification)),
                    m_snapCode = grid ? SnapResult.Grid : SnapResult.Dot,
                    m_feedbackPoint = at
                });
            }
            return hits.ToArray();
        }

        /// <summary>
        /// Snaps now and answers after this returns, on the UI thread, through the application's
        /// HoverSnap event (directly when the document has no application); a later hover or
        /// Cancel drops the answer.
        /// </summary>
        internal unsafe void QueueHover(Point point, SnapCode snapCode, Window window, ViewerPresentation presentation,
            double radius, HitGeometry hitGeometry, SnapEditable hitOnlyEditable, string hitInclusionList, bool allowAxesSnap,
            TNSnap allowTangentSnap, TNSnap allowNormalSnap, bool gridOn, double gridSpacingX, double gridSpacingY,
            bool observeHiddenLine, Axes referenceAxes, Point referencePoint, ICollection<Guide> guides, HitsHandler handler)
        {
            // The snap runs synchronously on the calling thread, and only the answer is deferred.
            HitWithFeedback[] hits = ThreeDSnap(point, snapCode, window, presentation, radius, hitGeometry, hitOnlyEditable,
                hitInclusionList, allowAxesSnap, allowTangentSnap, allowNormalSnap, gridOn, gridSpacingX, gridSpacingY,
                observeHiddenLine, referenceAxes, referencePoint, guides);
            AdkDocument document = ((AdkWindow)window).m_document;
            SadkDocument session = document as SadkDocument;
            AdkApplication application = session == null ? null : session.m_application;
            // The snapper follows the application of the latest hovered document. It unsubscribes
            // from the old application's HoverSnap before subscribing to the new one.
            if (application != m_application)
            {
                if (m_application != null)
                    m_application.HoverSnap -= new AdkApplication.HoverSnapHandler(this.onHoverSnap);
                m_application = application;
                if (m_application != null)
                    m_application.HoverSnap += new AdkApplication.HoverSnapHandler(this.onHoverSnap);
            }
            // The native hover block is allocated once and reused by later hovers until
            // DisposeUnmanaged frees it.
            if (m_hover == null)
                m_hover = (HoverSnapThread*)Module1.@new((ulong)sizeof(HoverSnapThread));
            // The new number replaces the latest-hover mark, so any answer still pending for an
            // earlier hover fails the check in onHoverSnap and is dropped.
            int hover = Interlocked.Increment(ref s_hovers);
            m_hover->queued = hover;
            m_lastHoverSnapper = hover;
            m_snapDocument = document;
            m_snapHandler = handler;
            m_hoverHits = hits;
            SNAP snap = new SNAP();
            // The native snap carries only the first hit's point and code. With no hits it keeps
            // its default values.
            if (hits.Length > 0)
            {
                snap.x = hits[0].m_feedbackPoint.X;
                snap.y = hits[0].m_feedbackPoint.Y;
                snap.z = hits[0].m_feedbackPoint.Z;
                snap.code = (int)hits[0].m_snapCode;
            }
            SendOrPostCallback answer = delegate
            {
                // The captured struct is copied to a local so its address can be taken for the
                // pointer parameter.
                SNAP answered = snap;
                // With an application, the answer goes out through RaiseHoverSnap. Without one,
                // this snapper's handler is called directly.
                if (m_application != null)
                    m_application.RaiseHoverSnap(&answered, hover);
                else
                    onHoverSnap(&answered, hover);
            };
            // Posting to the current context defers the answer until after QueueHover returns.
            // With no context, the answer is given synchronously before QueueHover returns.
            SynchronizationContext context = SynchronizationContext.Current;
            if (context != null)
                context.Post(answer, null);
            else
                answer(null);
        }

        /// <summary>Answers the latest hover of this snapper; others are not its own or were dropped.</summary>
        private unsafe void onHoverSnap(SNAP* nativeSnap, int hoverSnapper)
        {
            // Hits are handed out at most once. They are cleared before the handler runs, so a
            // repeated raise with the same number finds none.
            if (hoverSnapper != m_lastHoverSnapper || m_snapHandler == null || m_hoverHits == null)
                return;
            HitWithFeedback[] hits = m_hoverHits;
            m_hoverHits = null;
            // The handler always receives the +Z unit vector as its second argument.
            m_snapHandler(hits, new Vector(0, 0, 1));
        }

        public unsafe void Cancel()
        {
            // Zero is below the first number the counter gives, so any answer still queued fails
            // the check in onHoverSnap.
            m_lastHoverSnapper = 0;
            m_hoverHits = null;
            if (m_hover != null)
                m_hover->queued = 0;
        }

        private unsafe void DisposeUnmanaged()
        {
            Module1.delete(m_hover, (ulong)sizeof(HoverSnapThread));
            // Clearing the pointer lets a later hover allocate a fresh block.
            m_hover = null;
        }
    }
}
