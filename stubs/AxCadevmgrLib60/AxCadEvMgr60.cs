// Stand-in for the CAD program's event-manager ActiveX control (AxCadevmgrLib60.AxCadEvMgr60).
// No COM here: a plain control that, once Initialize is set, watches the CAD session SessionID
// through MGDSNet and raises MgdsClose (when EV_MgdsClose is set) once that session is gone.
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Dravarel.MGDS;

namespace AxCadevmgrLib60
{
    public class AxCadEvMgr60 : Control, ISupportInitialize
    {
        private readonly Timer watch = new Timer { Interval = 500 };

        public AxCadEvMgr60() { watch.Tick += (s, e) => Check(); }

        /// <summary>The control's saved state (the designer's resource); nothing is read from it.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public AxHost.State OcxState { get; set; }
        /// <summary>Raise MgdsClose when the CAD session ends.</summary>
        public bool EV_MgdsClose { get; set; }
        /// <summary>The CAD session watched.</summary>
        public int SessionID { get; set; }
        /// <summary>True starts watching the session, False stops.</summary>
        public bool Initialize { get => watch.Enabled; set => watch.Enabled = value; }

        public event EventHandler MgdsClose;

        public void BeginInit() { }
        public void EndInit() { }

        private void Check()
        {
            bool alive;
            try
            {
                int[] ids = new int[Math.Max(Cad.GetSessionCount(), 1)];
                alive = Array.IndexOf(ids, SessionID, 0, Cad.GetSessionIDs(ids, ids.Length)) >= 0;
            }
            catch (Exception) { alive = false; }
            if (alive) return;
            watch.Enabled = false;
            if (EV_MgdsClose) MgdsClose?.Invoke(this, EventArgs.Empty);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) watch.Dispose();
            base.Dispose(disposing);
        }
    }
}
