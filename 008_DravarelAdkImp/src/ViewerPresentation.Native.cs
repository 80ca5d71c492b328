/*
 * Holds a viewer's presentation settings. Colour, inclusion list, screen-only flag, style
 * overrides and colour-respect flags are managed fields. Status and fading live in a natively
 * allocated phase block that the constructor creates. releasePhase frees that block and clears the
 * pointer, and the finalizer goes through Dispose(false).
 */
using System;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    /// <summary>
    /// The presentation of a viewer's extra data: its status and fading live in the kernel's phase
    /// block, the rest here.
    /// </summary>
    public partial class ViewerPresentation
    {
        private ColorDefinition m_color = ColorDefinition.Unset;
        private string[] m_inclusionListLines = new string[0];
        private bool m_isScreenOnly;
        private string m_overrideCharstyleName;
        private string m_overrideLinestyleName;
        private string m_overrideMaterialName;
        /// <summary>
        /// Both colour-respect flags start on.
        /// </summary>
        private bool m_respectStyleColors = true;
        private bool m_respectPrimitiveColors = true;

        internal unsafe ViewerPresentation(IntPtr hWndViewer)
        {
            this.m_hWndViewer = (void*)hWndViewer;
            this.m_phPhase = (KRPhaseHandlable*)Module1.@new((ulong)sizeof(KRPhaseHandlable));
            // A new presentation starts Visible, with fading 1.0.
            this.m_phPhase->status = (int)PhaseStatus.Visible;
            this.m_phPhase->fading = 1.0;
        }

        ~ViewerPresentation()
        {
            this.Dispose(false);
        }

        private unsafe void releasePhase()
        {
            // The null check and reset let this run more than once while freeing the block only
            // once.
            if (this.m_phPhase != null)
            {
                Module1.delete(this.m_phPhase, (ulong)sizeof(KRPhaseHandlable));
                this.m_phPhase = null;
            }
        }

        public override ColorDefinition ColorDefinition { get { return m_color; } set { m_color = value; } }

        /// <summary>
        /// Fading and Status read and write the native block directly, so they need the block to be
        /// still allocated.
        /// </summary>
        public override unsafe double Fading { get { return m_phPhase->fading; } set { m_phPhase->fading = value; } }

        public override string[] InclusionListLines
        {
            // Copies are handed out and taken in, so a caller cannot change the stored lines
            // through an array it holds. Assigning null gives an empty list.
            get { return (string[])m_inclusionListLines.Clone(); }
            set { m_inclusionListLines = value == null ? new string[0] : (string[])value.Clone(); }
        }

        /// <summary>The inclusion list's lines as one text, a line each.</summary>
        public override string InclusionListText
        {
            get { return string.Join("\n", m_inclusionListLines); }
            // Setting turns CRLF into LF before splitting, and the getter joins with LF. So "a",
            // CRLF, "b" becomes two lines and reads back joined by LF. A trailing newline leaves
            // an empty last line, and null or empty text clears the list.
            set { m_inclusionListLines = string.IsNullOrEmpty(value) ? new string[0] : value.Replace("\r\n", "\n").Split('\n'); }
        }

        public override bool IsScreenOnly { get { return m_isScreenOnly; } set { m_isScreenOnly = value; } }

        public override string OverrideCharstyleName { get { return m_overrideCharstyleName; } set { m_overrideCharstyleName = value; } }

        public override string OverrideLinestyleName { get { return m_overrideLinestyleName; } set { m_overrideLinestyleName = value; } }

        public override string OverrideMaterialName { get { return m_overrideMaterialName; } set { m_overrideMaterialName = value; } }

        public override bool RespectStyleColors { get { return m_respectStyleColors; } set { m_respectStyleColors = value; } }

        public override bool RespectPrimitiveColors { get { return m_respectPrimitiveColors; } set { m_respectPrimitiveColors = value; } }

        public override unsafe PhaseStatus Status { get { return (PhaseStatus)m_phPhase->status; } }

        /// <summary>
        /// Status has no setter, so SetStatus writes the enum's integer value into the block.
        /// </summary>
        public override unsafe void SetStatus(PhaseStatus status) { m_phPhase->status = (int)status; }
    }
}
