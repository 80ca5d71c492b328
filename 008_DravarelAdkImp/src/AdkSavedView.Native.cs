/*
 * Exposes a saved view stored as a record, keeping its name as text and its View as a packed
 * number array plus two text fields. WriteView and ReadView are static and take any document and
 * record, and they must agree on one layout: 19 numbers in a fixed order, with the seven booleans
 * folded into one bit-flag number at index 16.
 */
using System;
using AdkKernel;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    /// <summary>A saved view record under its window: its name and the view's settings ("view", "viewText").</summary>
    internal partial class AdkSavedView
    {
        public override Document Document { get { return m_document.Document; } }

        public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }

        public override string Name
        {
            get { return m_document.GetText(m_rec, "name") ?? ""; }
            set { m_document.SetText(m_rec, "name", value); }
        }

        public override View View
        {
            get { return ReadView(m_document, m_rec); }
            set { WriteView(m_document, m_rec, value); }
        }

        public override void Delete() { m_document.DeleteRecord(m_rec); }

        /// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
        internal void release() { }

        public override bool Equals(object obj)
        {
            AdkSavedView other = obj as AdkSavedView;
            return other != null && other.m_document == m_document && other.m_rec == m_rec;
        }

        internal static void WriteView(AdkDocument doc, ulong rec, View v)
        {
            // One bit per option, from 1 to 64. Example: ShowText and ExpandView alone give 2 | 32
            // = 34.
            int flags = (v.ShowLinestyles ? 1 : 0) | (v.ShowText ? 2 : 0) | (v.ShowHighlight ? 4 : 0) | (v.ShowPhoto ? 8 : 0)
                | (v.IntersectionLines ? 16 : 0) | (v.ExpandView ? 32 : 0) | (v.SimplifyLights ? 64 : 0);
            // This order is what ReadView decodes: 0 type, 1 mirrored, 2–4 look, 5–10 round
            // through 3D rotation, 11–12 centre, 13–14 size, 15 colour mode, 16 flags, 17 lines,
            // 18 fade.
            doc.SetNumbers(rec, "view", (double)v.ViewType, v.Mirrored ? 1 : 0, v.Look.X, v.Look.Y, v.Look.Z, v.Round, v.Wheel,
                v.Distance, v.Angle, v.Rotation2D, v.Rotation3D, v.Center.X, v.Center.Y, v.Width, v.Height,
                (double)v.ColorMode, flags, (double)v.Lines, (double)v.SmoothFade);
            doc.SetText(rec, "viewInclusion", v.InclusionListText);
            doc.SetText(rec, "viewStyle", v.DrawingStyle);
        }

        /// <summary>The stored view; a record without one gives the default view.</summary>
        internal static View ReadView(AdkDocument doc, ulong rec)
        {
            double[] n = doc.GetNumbers(rec, "view");
            var v = new View();
            // Fewer than 19 numbers, none included, gives a default View, and its text fields are
            // not read.
            if (n.Length < 19)
                return v;
            v.ViewType = (View.ProjectionType)(byte)n[0];
            v.Mirrored = n[1] != 0;
            v.Look = new Point(n[2], n[3], n[4]);
            v.Round = n[5];
            v.Wheel = n[6];
            v.Distance = n[7];
            v.Angle = n[8];
            v.Rotation2D = n[9];
            v.Rotation3D = n[10];
            // The centre's z is not stored and comes back as 0.
            v.Center = new Point(n[11], n[12], 0);
            v.Width = n[13];
            v.Height = n[14];
            v.ColorMode = (ColorMode)(byte)n[15];
            int flags = (int)n[16];
            v.ShowLinestyles = (flags & 1) != 0;
            v.ShowText = (flags & 2) != 0;
            v.ShowHighlight = (flags & 4) != 0;
            v.ShowPhoto = (flags & 8) != 0;
            v.IntersectionLines = (flags & 16) != 0;
            v.ExpandView = (flags & 32) != 0;
            v.SimplifyLights = (flags & 64) != 0;
            v.Lines = (View.Hide)(byte)n[17];
            v.SmoothFade = (View.Fade)(byte)n[18];
            v.InclusionListText = doc.GetText(rec, "viewInclusion");
            v.DrawingStyle = doc.GetText(rec, "viewStyle");
            return v;
        }
    }
}
