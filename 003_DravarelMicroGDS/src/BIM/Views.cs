/*
 * Defines a base view plus five camera presets. OnEdit reacts only to a change of drawing style: a
 * cleared style empties the inclusion list. Otherwise a single-character *IVIRepresentation
 * filters primitives by their *IOIRepresentations tag, and the subclass's OnInitCamera sets up the
 * camera. OnSelectionChanged highlights, in orange, the "M"-tagged primitives of one selected,
 * non-deleted object. The presets share adjustViewExtent and setSectionView for fitting and
 * section clipping.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Dravarel.MicroGDS.BIM
{
    using System;
    using System.Linq;
    using Dravarel.Adk;
    using Dravarel.Adk.UI;

    public abstract class SimpleView : IIntelligentView
    {
        protected abstract void OnInitCamera(Dravarel.Adk.Window w, ref View v);

        public void OnEdit(Dravarel.Adk.Window w, View vOld, ref View v)
        {
            if (vOld.DrawingStyle != v.DrawingStyle)
            {
                if (null == v.DrawingStyle)
                {
                    v.InclusionListText = null;
                }
                else
                {
                    // If the attribute is missing, is not text, or is not exactly one character
                    // long, the existing inclusion list is kept.
                    if (w.FindAttribute(v, "W", "*IVIRepresentation") is TextAttributeDatum tad)
                    {
                        string rep = tad.Text;
                        if (rep.Length == 1)
                        {
                            // The double negative keeps only primitives whose tag contains rep.
                            // For example, rep "D" would keep the Window clump tagged "DEP" and
                            // drop its lines tagged "G".
                            v.InclusionListText =
                                $"NOT (not(p.[*IOIRepresentations] contains \"{rep}\")){Environment.NewLine}**";
                        }
                    }

                    // The camera is reset only when a non-null style is applied, after the
                    // inclusion list has been set.
                    OnInitCamera(w, ref v);
                }
            }
        }

        /// <summary>
        /// Returns the single element, or null when the sequence is empty or has more than one. It
        /// reads at most two items.
        /// </summary>
        private static T soleMember<T>(IEnumerable<T> list) where T : class
        {
            using (IEnumerator<T> it = list.GetEnumerator())
            {
                if (!it.MoveNext())
                    return null;
                T first = it.Current;
                return it.MoveNext() ? null : first;
            }
        }

        /// <summary>
        /// Extra data is rebuilt from scratch on every call, so deselecting or selecting several
        /// objects leaves no highlight.
        /// </summary>
        public void OnSelectionChanged(IViewer viewer, Selection selection)
        {
            // Clear the extra data
            viewer.ExtraData.Clear();

            // Define how the extra data appears in this viewer
            viewer.ExtraDataPresentation.ColorDefinition = ColorDefinition.FromArgb(System.Drawing.Color.Orange.ToArgb());
            viewer.ExtraDataPresentation.SetStatus(PhaseStatus.MARKED);
            viewer.ExtraDataPresentation.InclusionListText = "**";
            viewer.ExtraDataPresentation.OverrideLinestyleName = "DEFAULT";
            Obj obj = soleMember(selection.GetObjs<Obj>());
            if ((null != obj) && (obj.Layer.FileState != FileState.DELETED))
            {
                foreach (Primitive prim in obj.GetPrimitives<Primitive>())
                {
                    // A primitive qualifies when its tag contains "M". Window's "DEP" and "G" tags
                    // do not qualify.
                    if (prim.AttributeData["*IOIRepresentations"] is TextAttributeDatum tad
                        && tad.Text.Contains("M")
                        )
                    {
                        viewer.ExtraData.Add(prim);
                    }
                }
            }
        }

        /// <summary>
        /// A degenerate extent falls back to a cube spanning ±5000. Otherwise each side grows by 2%
        /// of the diagonal: an extent from (0,0,0) to (3000,4000,0) has diagonal 5000, so the
        /// margin is 100, giving (-100,-100,-100) to (3100,4100,100).
        /// </summary>
        protected static void adjustViewExtent(Dravarel.Adk.Window w, ref View v)
        {
            Extent extent = w.Extent;
            if (extent.IsDegenerate)
            {
                extent = new Extent(new Point(-5000, -5000, -5000), new Point(5000, 5000, 5000));
            }
            else
            {
                double boundaryPercentMargin = 2;
                double margin = (extent.Hi - extent.Lo).Length * boundaryPercentMargin / 100.0;

                Vector marginVector = new Vector(margin, margin, margin);
                extent = new Extent(extent.Lo - marginVector, extent.Hi + marginVector);
            }

            v.SetExtentToFit(extent);
        }

        protected static void setSectionView(Dravarel.Adk.Window w, ref View v, string hMnem, int upDown)
        {
            v.ViewType = View.ProjectionType.PARALLEL;
            ViewClipPlanes vcp = new ViewClipPlanes();
            Axes baseAx = w.Axes;
            LengthAttributeDatum lad = w.FindAttribute(v, "W", hMnem) as LengthAttributeDatum;
            // Uses the first value of the hMnem length attribute, or 1500 when that attribute is
            // absent or empty.
            double height = lad == null || lad.Count == 0 ? 1500 : lad[0];
            // A single clip plane lies at the section height above the window origin. Its normal
            // is the Z axis scaled by upDown: Detail passes -1 and Ceiling passes +1.
            vcp.Planes.Add(new Plane(baseAx.ZAxis * upDown, w.Axes.Origin + (height * w.Axes.ZAxis)));

            vcp.CutLinestyleName = null;
            vcp.CutMaterialName = null;
            // Cut faces get no linestyle or material override, and cut solids are closed.
            vcp.CloseCutSolids = true;
            v.SetClip(vcp);
            v.Lines = View.Hide.VISIBLE | View.Hide.LINES;
            adjustViewExtent(w, ref v);
        }
    }

    public class GAView : SimpleView
    {
        protected override void OnInitCamera(Dravarel.Adk.Window w, ref View v)
        {
            v.ViewType = View.ProjectionType.PLAN;
            v.Mirrored = false;
            // Clearing the clip removes any section plane left by a section preset.
            v.SetClip(null);

            adjustViewExtent(w, ref v);
        }
    }

    public class DetailView : SimpleView
    {
        protected override void OnInitCamera(Dravarel.Adk.Window w, ref View v)
        {
            v.Wheel = Math.PI / 2;
            v.Round = Math.PI;
            v.Mirrored = false;
            // Sets the orientation first. setSectionView then switches to a parallel projection
            // and adds the clip plane.
            setSectionView(w, ref v, "IVISectionHeight", -1);
        }
    }

    public class CeilingView : SimpleView
    {
        protected override void OnInitCamera(Dravarel.Adk.Window w, ref View v)
        {
            v.Wheel = -Math.PI / 2;
            v.Round = 0;
            // Mirrored, with the plane normal along +Z at the ceiling section height.
            v.Mirrored = true;
            setSectionView(w, ref v, "IVICeilingSectionHeight", 1);
        }
    }

    public class ElevationView : SimpleView
    {
        protected override void OnInitCamera(Dravarel.Adk.Window w, ref View v)
        {
            v.ViewType = View.ProjectionType.PARALLEL;
            v.Wheel = 0;
            v.Round = Math.PI;
            v.Mirrored = false;
            // A parallel view with no clip plane, hidden lines removed and a padded extent.
            v.SetClip(null);
            v.Lines = View.Hide.VISIBLE | View.Hide.LINES;

            adjustViewExtent(w, ref v);
        }
    }

    public class PerspectiveView : SimpleView
    {
        protected override void OnInitCamera(Dravarel.Adk.Window w, ref View v)
        {
            v.ViewType = View.ProjectionType.PERSPECTIVE;
            v.Mirrored = false;
            v.SetClip(null);
            v.Lines = View.Hide.VISIBLE | View.Hide.LINES;

            // Uses the same ±5000 fallback as adjustViewExtent but no margin. The eye sits at a
            // fixed offset from the extent centre, and SetDistanceToFit then adjusts the distance.
            Extent extent = w.Extent;
            if (extent.IsDegenerate)
                extent = new Extent(new Point(-5000, -5000, -5000), new Point(5000, 5000, 5000));
            v.Look = extent.Lo.Interp(extent.Hi, 0.5);
            v.SetEye(v.Look + new Vector(800, -100, 900));
            v.SetDistanceToFit(extent);
        }
    }
}
