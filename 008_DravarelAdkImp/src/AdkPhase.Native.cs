/*
 * Exposes a phase that is stored as a kernel document record, reading and writing each setting as
 * a named field of that record through the owning AdkDocument. The phase names the layer it draws
 * only by link number, which the document resolves on each call to Layer, so Extent follows that
 * layer or is empty when none matches. Missing fields read as defaults: Visible status, fading
 * 1.0, an unset colour, an empty label and inclusion list, and both colour-respect flags true.
 */
using System;
using AdkKernel;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    /// <summary>
    /// A phase record under its window: the link number of the layer it draws ("layer"), its
    /// status and label, and its presentation (colour, fading, inclusion list, overrides).
    /// </summary>
    internal partial class AdkPhase
    {
        public override Document Document { get { return m_document.Document; } }

        public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }

        public override string Label
        {
            get { return m_document.GetText(m_rec, "label") ?? ""; }
            set { m_document.SetText(m_rec, "label", value); }
        }

        /// <summary>The extent of the layer drawn; nothing when the layer is missing.</summary>
        public override Extent Extent
        {
            get
            {
                // The layer is looked up on each read, so a new link number takes effect at once.
                Layer layer = Layer();
                return layer == null ? Extent.Nothing() : layer.Extent;
            }
        }

        public override int LayerLinkNumber { get { return (int)m_document.GetNumber(m_rec, "layer", 0); } }

        public override void SetLayerLinkNumber(int layerLinkNumber) { m_document.SetNumber(m_rec, "layer", layerLinkNumber); }

        /// <summary>The document's layer with the phase's link number, or null.</summary>
        public override Layer Layer() { return m_document.layerOfLink(LayerLinkNumber); }

        public override void Delete() { m_document.DeleteRecord(m_rec); }

        public override PhaseStatus Status { get { return (PhaseStatus)(int)m_document.GetNumber(m_rec, "status", (int)PhaseStatus.Visible); } }

        public override void SetStatus(PhaseStatus status) { m_document.SetNumber(m_rec, "status", (int)status); }

        /// <summary>Stored as "i:index" or "a:argb"; no value is an unset colour.</summary>
        public override ColorDefinition ColorDefinition
        {
            get
            {
                string c = m_document.GetText(m_rec, "color");
                if (c == null)
                    return ColorDefinition.Unset;
                // The two-character prefix is skipped and its first letter picks the kind. For
                // example, "i:12" gives index 12, and "a:-16777216" gives an ARGB value stored as
                // a signed int.
                int n = int.Parse(c.Substring(2));
                return c[0] == 'i' ? ColorDefinition.FromIndex(n) : ColorDefinition.FromArgb(n);
            }
            set
            {
                // An unset colour writes null, which the getter reads back as Unset.
                m_document.SetText(m_rec, "color", value.IsUnset ? null : value.IsIndex ? "i:" + value.Index : "a:" + value.Argb);
            }
        }

        public override double Fading
        {
            get { return m_document.GetNumber(m_rec, "fading", 1.0); }
            set { m_document.SetNumber(m_rec, "fading", value); }
        }

        public override string InclusionListText
        {
            get { return m_document.GetText(m_rec, "inclusion") ?? ""; }
            set { m_document.SetText(m_rec, "inclusion", value); }
        }

        /// <summary>The inclusion list's lines, as its text holds them one a line.</summary>
        public override string[] InclusionListLines
        {
            get
            {
                string text = InclusionListText;
                // Empty text gives an empty array rather than one empty line; setting null stores
                // empty text.
                return text.Length == 0 ? new string[0] : text.Split('\n');
            }
            set { InclusionListText = value == null ? "" : string.Join("\n", value); }
        }

        public override bool IsScreenOnly
        {
            get { return m_document.GetFlag(m_rec, "screenOnly", false); }
            set { m_document.SetFlag(m_rec, "screenOnly", value); }
        }

        public override string OverrideCharstyleName
        {
            // The override names have no default and can read as null.
            get { return m_document.GetText(m_rec, "overrideCharstyle"); }
            set { m_document.SetText(m_rec, "overrideCharstyle", value); }
        }

        public override string OverrideLinestyleName
        {
            get { return m_document.GetText(m_rec, "overrideLinestyle"); }
            set { m_document.SetText(m_rec, "overrideLinestyle", value); }
        }

        public override string OverrideMaterialName
        {
            get { return m_document.GetText(m_rec, "overrideMaterial"); }
            set { m_document.SetText(m_rec, "overrideMaterial", value); }
        }

        public override bool RespectStyleColors
        {
            get { return m_document.GetFlag(m_rec, "styleColors", true); }
            set { m_document.SetFlag(m_rec, "styleColors", value); }
        }

        public override bool RespectPrimitiveColors
        {
            get { return m_document.GetFlag(m_rec, "primitiveColors", true); }
            set { m_document.SetFlag(m_rec, "primitiveColors", value); }
        }

        /// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
        internal void release() { }

        public override bool Equals(object obj)
        {
            AdkPhase other = obj as AdkPhase;
            return other != null && other.m_document == m_document && other.m_rec == m_rec;
        }
    }
}
