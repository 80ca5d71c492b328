using System;
using System.Text;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Runtime.InteropServices;

namespace Dravarel.MGDS
{
  public partial class Cad
  {
    [Serializable]
    public partial struct Vector
    {
      /// <summary>
      /// Public fields keep the layout a plain sequence of three doubles, which the native calls
      /// below rely on when a Vector is passed by ref.
      /// </summary>
      public double x;
      public double y;
      public double z;
      public override string ToString()
      {
        // Uses the current culture's number format with "/" between components, e.g. (1.5, 2, -3)
        // gives "1.5/2/-3" on an invariant-style culture; the text is not meant to be parsed back.
        return String.Format("{0}/{1}/{2}", x, y, z);
      }
      /// <summary>
      /// Construct a new Vector with x, y, and z coordinates.
      /// </summary>
      /// <param name="xCoord">x coordinate</param>
      /// <param name="yCoord">y coordinate</param>
      /// <param name="zCoord">z coordinate</param>
      public Vector(double xCoord, double yCoord, double zCoord)
      {
        x = xCoord;
        y = yCoord;
        z = zCoord;
      }
      /// <summary>
      /// Return the Vector.
      /// </summary>
      /// <param name="r">the Vector</param>
      public static Vector operator +(Vector r)
      {
        // Unary plus builds a new Vector with the same components.
        return new Vector(r.x, r.y, r.z);
      }
      /// <summary>
      /// Returns the negation of the Vector.
      /// </summary>
      /// <param name="r">the Vector</param>
      public static Vector operator -(Vector r)
      {
        // Negates each component independently, so (1, -2, 0) becomes (-1, 2, -0).
        return new Vector(-r.x, -r.y, -r.z);
      }
      /// <summary>
      /// Subtracts the specified Vector from another Vector.
      /// </summary>
      /// <param name="l">the left Vector</param>
      /// <param name="r">the right Vector</param>
      public static Vector operator -(Vector l, Vector r)
      {
        // Component-wise difference, e.g. (5,3,1) - (2,3,4) = (3,0,-3).
        return new Vector(l.x - r.x, l.y - r.y, l.z - r.z);
      }
    }

    /// <summary>
    /// Exception class for CAD errors.
    /// This exception is thrown when an error is reported by Micro CADAM.
    /// </summary>
    public class CadException : ApiException
    {
      /// <summary>
      /// Internal so that only this wrapper raises it, always with the failing function name and
      /// error list.
      /// </summary>
      internal CadException(string msg, string fn, int[] elist)
        : base(msg, fn, elist)
      {
      }
    }

    internal class FN
    {
      /// <summary>
      /// Maps the native dialog codes -1..-7 onto WinForms results; any other value is treated as
      /// an API error.
      /// </summary>
      public static System.Windows.Forms.DialogResult DialogResult(int rv, string cadName)
      {
        switch (rv)
        {
          case -1: return System.Windows.Forms.DialogResult.OK;
          case -2: return System.Windows.Forms.DialogResult.Cancel;
          case -3: return System.Windows.Forms.DialogResult.Abort;
          case -4: return System.Windows.Forms.DialogResult.Retry;
          case -5: return System.Windows.Forms.DialogResult.Ignore;
          case -6: return System.Windows.Forms.DialogResult.Yes;
          case -7: return System.Windows.Forms.DialogResult.No;

          default:
            // Raises the error 215u, naming the CAD function that produced the code.
            ApiErrorException(cadName, 215u);
            // Keeps the compiler satisfied, because it cannot tell that the helper above throws;
            // callers should not rely on getting Ignore.
            return System.Windows.Forms.DialogResult.Ignore; // dummy
        }
      }
    }

    /// <summary>
    /// Set the View Nudging Mode.
    /// This function sets the view nudging mode that controls WndFitArea and WndMove.
    /// </summary>
    /// <param name="mode">View Nudging mode (Cad.Nudge.View)</param>
    public static void SetViewNudgeMode(ViewNudge mode)
    {
      // Every wrapper clears the native error list first, so a failure reports only errors from
      // this call and not stale ones from an earlier call.
      MCad.CadClearErrors();
      int rv = MCad.CadSetViewNudgeMode(mode);
      // The native routines report failure with a zero return; any other value counts as success.
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetViewNudgeMode");
      }
    }

    /// <summary>
    /// Set the WndAngle for the current window's orthogonal or perspective projection.
    /// </summary>
    /// <param name="viewAngle">The window angle (in degrees) for the window's projection, overriding the "default" value in the project file - see Cad.GetProj.</param>
    public static void SetWndAngle(double viewAngle)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndAngle(viewAngle);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndAngle");
      }
    }

    /// <summary>
    /// Set the current window's view to the specified default view.
    /// Changing a window's view from a named view (a specific view of the project) to one of the default views
    /// destroys the specific named view.
    /// Use before calling Cad.WndFitExtents/Area to isolate that positioning relative to a specific default view.
    /// </summary>
    /// <param name="viewName">The name of the default view.</param>
    public static void SetWndDefaultView(string viewName)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndDefaultViewW(viewName);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndDefaultView");
      }
    }

    /// <summary>
    /// Delete the specified named view from the current window.
    /// Use this routine to delete one of the current window's named views.
    /// </summary>
    /// <param name="viewName">The name of the view to delete</param>
    public static void SetWndDeleteNamedView(string viewName)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndDeleteNamedViewW(viewName);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndDeleteNamedView");
      }
    }

    /// <summary>
    /// Change the current window's dimensionality (3D shaded or 2D wireframe).
    /// Use this routine to make the current window 2D or 3D.
    /// When changing the current window from 2D to 3D, the new view is kept similar to the previous 2D view (i.e.
    /// the view is perpendicular to the screen plane).
    /// </summary>
    /// <param name="dimWnd">The dimensionality desired</param>
    public static void SetWndDimension(WndDimension dimWnd)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndDimension(dimWnd);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndDimension");
      }
    }

    /// <summary>
    /// Sets the current window extent without changing the view.
    /// Use this routine to modify the current window's extent.  It has three main uses.
    /// 
    /// 1) To give the current window priority tracing capabilities when a positioning registration is applied.
    /// By default, a window's highlight box is equal to its projection.
    /// Data/objects outside the highlight box (and inside the projection) are traceable at low priority.
    /// Calling Cad.WndSetExtent with a tighter window extent makes those entities traceable at higher priority by applying
    /// a positioning registration (see Cad.WndRegister).
    /// 
    /// 2) To give the current window a larger highlight than its projection.
    /// Cad.WndSetExtent can be used to make the extent larger than the projection, in which case entities inside the extent but
    /// outside of the projection are traceable at lower priority.
    /// By default, the extent is clipped to the projection because entities outside the projection can not be traced.
    /// 
    /// 3) To map a larger workspace into the same coordinate system as the physical digitizer.
    /// A good example of this is tiling a large map to digitize.
    /// See Also Cad.GetWndExtent, Cad.WndRegister, KnowledgeBase articles #261, #353, #916.
    /// </summary>
    /// <param name="xlo">x lower-left coordinate of desired window extent</param>
    /// <param name="ylo">y lower-left coordinate of desired window extent</param>
    /// <param name="xhi">x upper-right coordinate of desired window extent</param>
    /// <param name="yhi">y upper-right coordinate of desired window extent</param>
    public static void SetWndExtent(double xlo, double ylo, double xhi, double yhi)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndExtent(xlo, ylo, xhi, yhi);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndExtent");
      }
    }

    /// <summary>
    /// Set the current window's eye point.
    /// This routine moves the current window's eye to a specified position.
    /// </summary>
    /// <param name="eyePos">Position of the eye (in world coordinates)</param>
    public static void SetWndEye(Cad.Vector eyePos)
    {
      MCad.CadClearErrors();
      // Passed by ref because the native routine takes a pointer; eyePos is a local copy, so the
      // caller's Vector is not altered.
      int rv = MCad.CadSetWndEye(ref eyePos);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndEye");
      }
    }

    /// <summary>
    /// Recompute the current window's view based on its current projection data.
    /// Use this routine to reposition the current window after changing a projection setting such as the window angle.
    /// </summary>
    public static void SetWndFromCurProjection()
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndFromCurProjection();
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndFromCurProjection");
      }
    }

    /// <summary>
    /// Set an application's window handle.
    /// Use this routine to change Micro CADAM's application window handle.
    /// </summary>
    /// <param name="cadHwnd">The window handle (from the Win32 function GetActiveWindow)</param>
    public static void SetWndHandle(int cadHwnd)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndHandle(cadHwnd);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndHandle");
      }
    }

    /// <summary>
    /// Change the current window's hidden line mode.
    /// Use this routine to turn hidden line displaying and removal on or off for 3D windows.
    /// NOTE: Use Cad.SetWndQuality instead to control "Render" smooth-shading.
    /// </summary>
    /// <param name="hidden">Hidden line mode</param>
    public static void SetWndHide(HideMode hidden)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndHide(hidden);
      if (rv == 0)
      {
        ApiErrorException("Cad.SetWndHide");
      }
    }

    /// <summary>
    /// Change the current window's label.
    /// Use this routine to change a window's label.
    /// The default window label is the same as the window name.
    /// Changing the label of some default window may confuse the user.
    /// </summary>
    /// <param name="wndLabel">The replacement label</param>
    public static void SetWndLabel(string wndLabel)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndLabelW(wndLabel);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndLabel");
      }
    }

    /// <summary>
    /// Set current window's look-at point.
    /// This routine moves the current window's look-at point to a specified position.
    /// </summary>
    /// <param name="lookAt">A point in world coordinates</param>
    public static void SetWndLook(Cad.Vector lookAt)
    {
      MCad.CadClearErrors();
      // lookAt is a by-value copy, so any native write through the ref does not reach the caller.
      int rv = MCad.CadSetWndLook(ref lookAt);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndLook");
      }
    }

    /// <summary>
    /// Change the current window's name.
    /// This routine changes the name of the current window.
    /// Changing a default window's name can confuse the user.
    /// Changing a window's name does not change the window's label; use Cad.WndSetLabel to change labels.
    /// </summary>
    /// <param name="wndName">The new name for the window</param>
    public static void SetWndName(string wndName)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndNameW(wndName);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndName");
      }
    }

    /// <summary>
    /// Change the paper-space window's paper.
    /// Use this routine to change a paper-space window's paper.
    /// The current window must be a paper-space window.
    /// It is not sufficient to merely select a paper by changing the paper-space window's .mgds.wnd file.
    /// </summary>
    /// <param name="args">Paper specification (see above).</param>
    public static void SetWndPaper(string args)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndPaperW(args);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndPaper");
      }
    }

    /// <summary>
    /// Moves the current window to a new screen location.
    /// </summary>
    /// <param name="left">Left side of window in screen coordinates</param>
    /// <param name="top">Top side of window in screen coordinates</param>
    /// <param name="right">Right side of window in screen coordinates</param>
    /// <param name="bottom">Bottom side of window in screen coordinates</param>
    public static void SetWndPos(int left, int top, int right, int bottom)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndPos(left, top, right, bottom);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndPos");
      }
    }

    /// <summary>
    /// Enable or disable the current window's view retrace capabilities.
    /// Use this routine to turn back through a window's previous view stack or undo the previous U, Z, N, V function.
    /// While this routine may not increment the previous view enough to see a visible change, the view will update.
    /// </summary>
    /// <param name="prev">The desired previous view number, 0 .. 9, same as applying 'U' to current pane from CAD command line.</param>
    public static void SetWndPreviousView(int prev)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndPreviousView(prev);
      if (rv == 0)
      {
        ApiErrorException("Cad.SetWndPreviousView");
      }
    }

    /// <summary>
    /// Change the current window's projection type.
    /// Use this routine to change the current window's projection.
    /// </summary>
    /// <param name="prjWnd">The projection type.</param>
    public static void SetWndProjection(WndProjection prjWnd)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndProjection(prjWnd);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndProjection");
      }
    }

    /// <summary>
    /// Change the current window's rendering quality.
    /// Use this routine to change the current window's rendering quality.
    /// </summary>
    /// <param name="wndQual">Rendering quality (based on available hardware like 24-bit TrueColor)</param>
    public static void SetWndQuality(Quality wndQual)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndQuality(wndQual);
      if (rv == 0)
      {
        ApiErrorException("Cad.SetWndQuality");
      }
    }

    /// <summary>
    /// Rename a named view.
    /// Use this routine to rename a window's named view.
    /// Remember to use Cad.WndGetView if a named view is the current view.
    /// </summary>
    /// <param name="oldName">The current name of the view.</param>
    /// <param name="newName">The new name of the view.</param>
    public static void SetWndRenameView(string oldName, string newName)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndRenameViewW(oldName, newName);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndRenameView");
      }
    }

    /// <summary>
    /// Set the current window's view to a specified named view.
    /// Use this routine to restore one of the current window's named views.
    /// After restoring a named view, the view becomes the named view.
    /// 
    /// The "Top axes" (XY, YZ, ZX) are handled specially because they are single (not double) and ignore settings like the
    /// window’s Hide, Compressed and Shaded flags.
    /// Set the current window's view to a specified named view, which may be "Top axes" (XY, YZ, ZX).
    /// </summary>
    /// <param name="viewName">The name of the view.</param>
    public static void SetWndRestoreNamedView(string viewName)
    {
      MCad.CadClearErrors();
      int rv = MGDS.MCad.CadSetWndRestoreNamedViewW(viewName);
      if (rv == 0)
      {
        ApiErrorException("Cad.SetWndRestoreNamedView");
      }
    }

    /// <summary>
    /// Restore the window's view to axes.
    /// </summary>
    public static void SetWndRestoreAxes()
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndRestoreAxes();
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndRestoreAxes");
      }
    }

    /// <summary>
    /// Enable or disable the current window's intersection image.
    /// Use this routine to show or remove the intersection image.
    /// </summary>
    /// <param name="show">Show intersection on/off</param>
    public static void SetWndShowIntersect(bool show)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndShowIntersect(show);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndShowIntersect");
      }
    }

    /// <summary>
    /// Save the window's view to axes.
    /// </summary>
    public static void SetWndSaveAxes()
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndSaveAxes();
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndSaveAxes");
      }
    }

    /// <summary>
    /// Enable or disable the current window's junction comb.
    /// Use this routine to show/remove the junction comb.
    /// </summary>
    /// <param name="fade">Show smoothed package</param>
    public static void SetWndShowSmooth(SmoothFade fade)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndShowSmooth(fade);
      if (rv == 0)
      {
        ApiErrorException("Cad.SetWndShowSmooth");
      }
    }

    /// <summary>
    /// Sets current window's view to current projection.
    /// Use this routine to modify the current window's view (while preserving its eye point) to the one defined by its current projection.
    /// In a 3D window, the look-at point is "unresolved" because the view is defined by window angles not a realistic eye
    /// point with a true look direction.  To resolve the look-at point using the current window angles:
    /// 
    /// call Cad.SetWndLook(0.0, 0.0, 0.0);     // unresolved look-at point
    /// call Cad.SetWndViewFromCurProjection;   // so resolve using window angles
    /// 
    /// Remember to re-register the windows (see Cad.RegisterWindow).
    /// </summary>
    /// <param name="viewName">View to use, undocumented but the usual list of '2D' or '3D' works.</param>
    public static void SetWndViewFromCurProjection(string viewName)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetWndViewFromCurProjectionW(viewName);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SetWndViewFromCurProjection");
      }
    }

    /// <summary>
    /// Handles CAD errors based on the application's current operating mode.
    /// Sets the current window's view scan internal seek pointer to the beginning of the view list.
    /// </summary>
    /// <param name="wildcard">Wildcard filter for names.</param>
    /// <param name="viewName">The first view retrieved by scan, or NULL if no views.</param>
    /// <returns>TRUE while names are found in the list, otherwise T_ERROR (on error) or FALSE (no more data available).</returns>
    public static bool SetWndViewScanStart(string wildcard, out string viewName)
    {
      // Starts at 256 characters and doubles on each retry (256, 512, 1024, ...) until the
      // returned name fits.
      StringBuilder svn = new StringBuilder(256);
      int rv;
      bool check;
      do
      {
        check = true;
        MCad.CadClearErrors();
        // The capacity passed in tells the native side how many characters it may write, so it
        // must be re-read after each resize.
        rv = MCad.CadSetWndViewScanStartWF(wildcard, svn, svn.Capacity);
        if (rv == 0)//MGDS_ERROR
        {
          // A zero return also marks "no views", so the conditional helper is used here. A stop
          // with no recorded error comes back as false rather than throwing.
          ApiErrorExceptionIfAny("Cad.SetWndViewScanStart");
        }
        // A result that fills the buffer up to its terminator is taken as possibly truncated. For
        // example, a 255-character result in a 256 buffer also causes one retry with 512, even if
        // it was complete.
        if (svn.Length >= (svn.Capacity - 1))
        {
          svn.Capacity = svn.Capacity * 2;
          check = false;
        }
      }
      while (check == false);
      viewName = svn.ToString();
      // Zero maps to false (end of list); any non-zero return maps to true.
      return (rv == 0) ? false : true;
    }

    /// <summary>
    /// Handles CAD errors based on the application's current operating mode.
    /// Gets the next new view item in the current window's view list.
    /// </summary>
    /// <param name="viewName">The next view retrieved by scan, or NULL if no more views.</param>
    /// <returns>TRUE while names are found in the list, otherwise T_ERROR (on error) or FALSE (no more data available).</returns>
    public static bool SetWndViewNext(out string viewName)
    {
      StringBuilder svn = new StringBuilder(256);
      int rv;
      bool check;
      do
      {
        check = true;
        MCad.CadClearErrors();
        // Same grow-and-retry rule as SetWndViewScanStart: the call is repeated with double the
        // capacity while the result fills the buffer.
        rv = MCad.CadSetWndViewNextWF(svn, svn.Capacity);
        if (rv == 0)//MGDS_ERROR
        {
          // A zero return is also the normal end of the list, so an exception is left to the
          // conditional helper.
          ApiErrorExceptionIfAny("Cad.SetWndViewNext");
        }
        if (svn.Length >= (svn.Capacity - 1))
        {
          svn.Capacity = svn.Capacity * 2;
          check = false;
        }
      }
      while (check == false);
      viewName = svn.ToString();
      // Only a zero return gives false; the caller loops while this is true.
      return (rv == 0) ? false : true;
    }

    /// <summary>
    /// Change the current attribute style.
    /// Use this routine to change the current attribute style.
    /// The current attribute style applies when placing new primitives with the arbitrary placement option (References/Outer Private/Inner Private).
    /// </summary>
    /// <param name="defn">XML definition of the attribute style.</param>
    public static void SetXMLAttrstyle(string defn)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetXMLAttrstyleW(defn);
      if (rv == 0)
      {
        ApiErrorException("Cad.SetXMLAttrstyle");
      }
    }

    /// <summary>
    /// Change the current character style.
    /// Use this routine to change the last character style used by Micro CADAM.
    /// </summary>
    /// <param name="defn">XML definition of the character style.</param>
    public static void SetXMLCharstyle(string defn)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetXMLCharstyleW(defn);
      if (rv == 0)
      {
        ApiErrorException("Cad.SetXMLCharstyle");
      }
    }

    /// <summary>
    /// Change the current window's projection using an XML specification.
    /// Use this routine to change an entire window's projection.
    /// The window's name and the paper of a paper-space window cannot be changed by Cad.SetWndProjection.
    /// </summary>
    /// <param name="xml">XML projection definition</param>
    public static void SetXMLCurProjection(string xml)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetXMLCurProjectionW(xml);
      if (rv == 0)
      {
        ApiErrorException("Cad.SetXMLCurProjection");
      }
    }

    /// <summary>
    /// Change the current light style.
    /// This routine changes the last light style used by Micro CADAM.
    /// </summary>
    /// <param name="defn">XML definition of the light style.</param>
    public static void SetXMLLightstyle(string defn)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetXMLLightstyleW(defn);
      if (rv == 0)
      {
        ApiErrorException("Cad.SetXMLLightstyle");
      }
    }

    /// <summary>
    /// Change the current line style.
    /// Use this routine to change the current line style.
    /// The current line style applies when creating new primitives.
    /// </summary>
    /// <param name="defn">XML definition of the new line style.</param>
    public static void SetXMLLinestyle(string defn)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetXMLLinestyleW(defn);
      if (rv == 0)
      {
        ApiErrorException("Cad.SetXMLLinestyle");
      }
    }

    /// <summary>
    /// Change the current material style.
    /// This routine changes the last material style used by Micro CADAM.
    /// </summary>
    /// <param name="defn">XML definition of the material style.</param>
    public static void SetXMLMatstyle(string defn)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetXMLMatstyleW(defn);
      if (rv == 0)
      {
        ApiErrorException("Cad.SetXMLMatstyle");
      }
    }

    /// <summary>
    /// Change the current schema style.
    /// This routine changes the last schema style used by Micro CADAM.
    /// </summary>
    /// <param name="defn">XML definition of the schema style.</param>
    public static void SetXMLSchema(string defn)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSetXMLSchemaW(defn);
      if (rv == 0)
      {
        ApiErrorException("Cad.SetXMLSchema");
      }
    }

    /// <summary>
    /// Slice a primitive into two primitives.
    /// This routine cuts the currently selected polygon-fill, variable-edge, multiconic, surface, or symbol instance primitive
    /// into two or three primitives along a slice plane.  The slice plane is defined by the window in which it was created.
    /// </summary>
    /// <param name="delFlag">Optionally, leave either the negative or positive side (out of three) to be deleted.</param>
    public static void SliceSel(Slice delFlag)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSliceSel(delFlag);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SliceSel");
      }
    }

    /// <summary>
    /// Combine two primitives.
    /// This routine combines the lines of the selected primitive or object with the lines of the current pri- mitive or object.
    /// The resulting primitive (if it is a multi-component type) is current, if originally not.
    /// </summary>
    /// <param name="delFlag">Specifies what happens to the non-current selected object or primitive.</param>
    public static void SnipSel(Snip delFlag)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSnipSel(delFlag);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SnipSel");
      }
    }

    /// <summary>
    /// This API function is for use with XDAM only.
    /// Add a solid workpiece to the current object as a pocket.
    /// </summary>
    /// <param name="llink">Workpiece logical link.</param>
    /// <param name="olink">Workpiece object link.</param>
    /// <param name="plink">Workpiece primitive link.</param>
    public static void SolidAdd(int llink, int olink, int plink)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSolidAdd(llink, olink, plink);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SolidAdd");
      }
    }

    /// <summary>
    /// This API function is for use with XDAM only.
    /// Add a solid workpiece to the current object as a pocket.
    /// </summary>
    /// <param name="llink">Workpiece logical link.</param>
    /// <param name="olink">Workpiece object link.</param>
    /// <param name="plink">Workpiece primitive link.</param>
    /// <param name="copy">TRUE to keep the inserted workpiece, otherwise it is consumed during the operation.</param>
    public static void SolidAddWorkpiece(int llink, int olink, int plink, bool copy)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSolidAddWorkpiece(llink, olink, plink, copy);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SolidAddWorkpiece");
      }
    }

    /// <summary>
    /// This API function is for use with XDAM only.
    /// Find out if a point interferes with the current object (or its workpieces).
    /// </summary>
    /// <param name="llink">Point's logical link.</param>
    /// <param name="olink">Point's object link.</param>
    /// <param name="plink">Point's primitive link.</param>
    /// <returns>
    /// CLASH_INSIDE if interfering, CLASH_OUTSIDE if not, or T_ERROR if the point is off the solid or an error occurs.
    /// NOTE: CliCksldk may merely return TRUE so call Cad.GetErrorNumber and check for ER_ssldk_off_solid to determine the condition.
    /// </returns>
    public static Clash SolidCheckClash(int llink, int olink, int plink)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSolidCheckClash(llink, olink, plink);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SolidCheckClash");
      }
      // The zero case has already thrown, so only non-zero native values reach this cast into
      // Clash.
      return (Clash)rv;
    }

    /// <summary>
    /// This API function is for use with XDAM only.
    /// Intersect the current object with a workpiece.
    /// </summary>
    /// <param name="llink">Workpiece logical link.</param>
    /// <param name="olink">Workpiece object link.</param>
    /// <param name="plink">Workpiece's primitive link.</param>
    public static void SolidIntersect(int llink, int olink, int plink)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSolidIntersect(llink, olink, plink);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SolidIntersect");
      }
    }

    /// <summary>
    /// If the current object has a workpiece, then create a new object with a copy of the workpiece as the sole component.
    /// </summary>
    /// <param name="llink">Workpiece logical link (if returned as not T_NULL).</param>
    /// <param name="olink">Workpiece object link (if returned as not T_NULL).</param>
    /// <param name="plink">Workpiece primitive link (if returned as not T_NULL)</param>
    /// <param name="copy">TRUE to keep the inserted workpiece (default FALSE), otherwise it is consumed during the operation.</param>
    public static void SolidIntersectSelection(int llink, int olink, int plink, bool copy)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSolidIntersectSelection(llink, olink, plink, copy);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SolidIntersectSelection");
      }
    }

    /// <summary>
    /// This API function is for use with XDAM only.
    /// Subtract a workpiece from the current object.
    /// </summary>
    /// <param name="llink">Workpiece logical link.</param>
    /// <param name="olink">Workpiece object link.</param>
    /// <param name="plink">Workpiece's primitive link.</param>
    public static void SolidSubtract(int llink, int olink, int plink)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSolidSubtract(llink, olink, plink);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SolidSubtract");
      }
    }

    /// <summary>
    /// This API function is for use with XDAM only.
    /// Subtract the selected object from the current object.
    /// </summary>
    /// <param name="llink">Workpiece logical link (if returned as not T_NULL).</param>
    /// <param name="olink">Workpiece object link (if returned as not T_NULL).</param>
    /// <param name="plink">Workpiece primitive link (if returned as not T_NULL)</param>
    /// <param name="copy">TRUE to keep the inserted workpiece (default FALSE), otherwise it is consumed during the operation.</param>
    public static void SolidSubtractSelection(int llink, int olink, int plink, bool copy)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSolidSubtractSelection(llink, olink, plink, copy);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SolidSubtractSelection");
      }
    }

    /// <summary>
    /// This API function is for use with XDAM only.
    /// If the current object has a workpiece, then create a new object with a copy of the workpiece as the sole component.
    /// </summary>
    /// <param name="llink">Workpiece logical link (if returned as not T_NULL).</param>
    /// <param name="olink">Workpiece object link (if returned as not T_NULL).</param>
    /// <param name="plink">Workpiece primitive link (if returned as not T_NULL)</param>
    /// <param name="copy">TRUE to keep the inserted workpiece (default FALSE), otherwise it is consumed during the operation.</param>
    public static void SolidSubtractWorkpiece(int llink, int olink, int plink, bool copy)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadSolidSubtractWorkpiece(llink, olink, plink, copy);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SolidSubtractWorkpiece");
      }
    }

    /// <summary>
    /// Start a new application that is closely coupled with Micro CADAM.
    /// </summary>
    /// <param name="fileType">Source from which Micro CADAM takes its commands.</param>
    /// <param name="timeout">Not used.</param>
    /// <returns>The command file descriptor, or (if macro selected or screen menu) zero if error or no file opened.</returns>
    public static int StartMicroGDS(StartFileType fileType, int timeout)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadStartMicroGDS(fileType, timeout);
      // Zero is the failure value here, so a successful call always returns a non-zero descriptor.
      if (rv == 0)//T_NULL
      {
        ApiErrorException("Cad.StartMicroGDS");
      }
      // The raw native descriptor is returned unchanged.
      return rv;
    }

    /// <summary>
    /// Specify the current directory containing MGDS23 format style files.
    /// </summary>
    /// <param name="path">Path to MDS23 format style directory.</param>
    public static void StylePath(string path)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadStylePathW(path);
      if (rv == 0)
      {
        ApiErrorException("Cad.StylePath");
      }
    }

    /// <summary>
    /// Handles CAD errors based on the application's current operating mode.
    /// Gets style information from the style manager's internal list.
    /// </summary>
    /// <param name="styleType">Type of style to scan for.</param>
    /// <param name="sName">Name of the style found.</param>
    /// <returns>TRUE while names are found in the list, otherwise T_ERROR (on error) or FALSE (no more data available.</returns>
    public static bool StyleScan(Style styleType, out string sName)
    {
      // Same buffer growth as the other scans: 256 at first, doubled until the style name is
      // shorter than capacity minus one.
      StringBuilder svn = new StringBuilder(256);
      int rv;
      bool check;
      do
      {
        check = true;
        MCad.CadClearErrors();
        rv = MCad.CadStyleScanWF(styleType, svn, svn.Capacity);
        if (rv == 0)//MGDS_ERROR
        {
          // A zero return is also the end of the style list, so the conditional helper decides
          // whether to throw; otherwise false is returned.
          ApiErrorExceptionIfAny("Cad.StyleScan");
        }
        if (svn.Length >= (svn.Capacity - 1))
        {
          svn.Capacity = svn.Capacity * 2;
          check = false;
        }
      }
      while (check == false);
      sName = svn.ToString();
      // Non-zero means a name was delivered in sName.
      return (rv == 0) ? false : true;
    }

    /// <summary>
    /// Handles CAD errors based on the application's current operating mode.
    /// Gets the next new style item in the internal list.
    /// </summary>
    /// <param name="styleType">Type of style to scan for.</param>
    /// <param name="sName">Name of the style found.</param>
    /// <returns> TRUE while names are found in the list, otherwise T_ERROR (on error) or FALSE (no more data available).</returns>
    public static bool StyleScanNext(Style styleType, out string sName)
    {
      StringBuilder svn = new StringBuilder(256);
      int rv;
      bool check;
      do
      {
        check = true;
        MCad.CadClearErrors();
        // Each retry calls the native routine again with the larger buffer.
        rv = MCad.CadStyleScanNextWF(styleType, svn, svn.Capacity);
        if (rv == 0)//MGDS_ERROR
        {
          // End of the list also returns zero, so the conditional helper is used here rather than
          // the unconditional one.
          ApiErrorExceptionIfAny("Cad.StyleScanNext");
        }
        if (svn.Length >= (svn.Capacity - 1))
        {
          svn.Capacity = svn.Capacity * 2;
          check = false;
        }
      }
      while (check == false);
      sName = svn.ToString();
      return (rv == 0) ? false : true;
    }

    /// <summary>
    /// Handles CAD errors based on the application's current operating mode.
    /// Sweep the selected background vector primitive along X and Y coordinates.
    /// Only the current primitive among the selection is converted by Cad.SweepSel.
    /// </summary>
    /// <param name="pathStart">3D point on screen defining the base of the sweep. (world coordinates)</param>
    /// <param name="pathEnd">3D point on screen defining the vertex of the sweep. (world coordinates)</param>
    /// <param name="wholePri">
    /// If TRUE, sweep the complete background vector primitive.
    /// If SUCCESS, sweep only the currently selected part of the background vector primitive.
    /// </param>
    public static void SweepSel(Cad.Vector pathStart, Cad.Vector pathEnd, bool wholePri)
    {
      MCad.CadClearErrors();
      // Both points are local copies passed by ref to match the native pointer parameters; the
      // caller's Vectors stay unchanged.
      int rv = MCad.CadSweepSel(ref pathStart, ref pathEnd, wholePri);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.SweepSel");
      }
    }

    // Toolbar (tbar) ////////////////////////////////////////////////////

    /// <summary>
    /// Create a new (dockable) toolbar.
    /// </summary>
    /// <param name="tbName">The name of the toolbar.</param>
    /// <param name="dock">The dock location of a dockable toolbar.</param>
    /// <param name="tbNameBeside">When dock is specified, an optional adjacent toolbar.</param>
    /// <param name="xpos">When dock is FLOATING, the x/y coordinates (base 0) of the initial floating position.</param>
    /// <param name="ypos">When dock is FLOATING, the x/y coordinates (base 0) of the initial floating position.</param>
    public static void TBarCustomCreate(string tbName, Docking dock,
                                        string tbNameBeside, int xpos, int ypos)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTBarCustomCreateW(tbName, dock, tbNameBeside, xpos, ypos);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarCustomCreate");
      }
    }

    /// <summary>
    /// Delete an existing toolbar.
    /// </summary>
    /// <param name="tbName">The name of the toolbar.</param>
    public static void TBarDelete(string tbName)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTBarDeleteW(tbName);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarDelete");
      }
    }

    /// <summary>
    /// Enable a toolbar button.
    /// When a toolbar is first displayed, buttons are disabled by default.
    /// Call Cad.TBarEnableItem to make them available to the user.
    /// </summary>
    /// <param name="tbName">The name of the toolbar.</param>
    /// <param name="tagName">
    /// When a button is created the CommandLine includes a field that is used as the button's specific name.
    /// For standard toolbar buttons this field is the first letter of the button function.
    /// </param>
    /// <param name="enable">TRUE to enable, FALSE to disable.</param>
    public static void TBarEnableItem(string tbName, string tagName, bool enable)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTBarEnableItemW(tbName, tagName, enable);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarEnableItem");
      }
    }

    /// <summary>
    /// Retrieve the state of a toolbar button.
    /// </summary>
    /// <param name="check">TRUE (button is checked/pressed) or FALSE (button is unchecked/unpressed).</param>
    /// <param name="tbName">The name of the toolbar.</param>
    /// <param name="tagName">
    /// When a button is created the CommandLine includes a field that is used as the button's specific name.
    /// For standard toolbar buttons this field is the first letter of the button function.
    /// </param>
    public static void TBarGetCheckButton(out bool check, string tbName, string tagName)
    {
      MCad.CadClearErrors();
      // The native routine writes check directly; its value is only meaningful when no exception
      // was raised.
      int rv = MCad.CadTBarGetCheckButtonW(out check, tbName, tagName);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarGetCheckButton");
      }
    }

    /// <summary>
    /// Retrieve text from a toolbar edit control.
    /// </summary>
    /// <param name="editText">Text found in the specified edit control.</param>
    /// <param name="tbName">The name of the toolbar.</param>
    /// <param name="tagName">
    /// When a button is created the CommandLine includes a field that is used as the button's specific name.
    /// For standard toolbar buttons this field is the first letter of the button function.
    /// </param>
    public static void TBarGetEditItemText(out string editText, string tbName, string tagName)
    {
      // Edit text starts with a larger buffer, 1024, and doubles until it fits.
      StringBuilder svn = new StringBuilder(1024);
      int rv;
      bool check;
      do
      {
        check = true;
        MCad.CadClearErrors();
        rv = MCad.CadTBarGetEditItemTextWF(svn, svn.Capacity, tbName, tagName);
        if (rv == 0)//MGDS_ERROR
        {
          // Unlike the scan routines, zero here is always a failure, so the unconditional helper
          // is used.
          ApiErrorException("Cad.TBarGetEditItemText");
        }
        // Text that reaches capacity minus one is treated as possibly cut off and fetched again
        // with twice the room.
        if (svn.Length >= (svn.Capacity - 1))
        {
          svn.Capacity = svn.Capacity * 2;
          check = false;
        }
      }
      while (check == false);
      editText = svn.ToString();
    }

    /// <summary>
    /// Return the number of items in the specified toolbar.
    /// </summary>
    /// <param name="count">The number of toolbar items</param>
    /// <param name="tbName">The name of the toolbar</param>
    public static void TBarGetItemCount(out int count, string tbName)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTBarGetItemCountW(out count, tbName);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarGetItemCount");
      }
    }

    ///<summary>
    /// Retrieve options from the specified toolbar button
    /// </summary>
    public static void TBarGetItemInfo(out string cmdLine, out int index, out TBar controlType,
                                       out int menuItem, out int userData, string tbName, string tagName)
    {
      // The command line comes back through this buffer; it starts at 1024 and doubles while the
      // result fills it.
      StringBuilder svn = new StringBuilder(1024);
      int rv;
      bool check;
      do
      {
        check = true;
        MCad.CadClearErrors();
        // The out parameters are rewritten on every retry, so only the values from the final,
        // untruncated call reach the caller.
        rv = MCad.CadTBarGetItemInfoWF(svn, svn.Capacity, out index, out controlType,
                                      out menuItem, out userData, tbName, tagName);
        if (rv == 0)//MGDS_ERROR
        {
          // A zero return is a plain failure here, not an end-of-data signal.
          ApiErrorException("Cad.TBarGetItemInfo");
        }
        if (svn.Length >= (svn.Capacity - 1))
        {
          svn.Capacity = svn.Capacity * 2;
          check = false;
        }
      }
      while (check == false);
      cmdLine = svn.ToString();
    }

    /// <summary>
    /// Return the number of items in the specified toolbar drop-down list control.
    /// </summary>
    /// <param name="count">The number of items found in the specified drop-down list.</param>
    /// <param name="tbName">The name of the toolbar.</param>
    /// <param name="tagName">
    /// When a button is created the CommandLine includes a field that is used as the button's specific name.
    /// For standard toolbar buttons this field is the first letter of the button function.
    /// </param>
    public static void TBarGetListCount(out int count, string tbName, string tagName)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTBarGetListCountW(out count, tbName, tagName);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarGetListCount");
      }
    }

    /// <summary>
    /// Return the current selection of a toolbar drop-down list.
    /// </summary>
    /// <param name="selct">The current selection in the toolbar drop-down list.</param>
    /// <param name="tbName">The name of the toolbar.</param>
    /// <param name="tagName">
    /// When a button is created the CommandLine includes a field that is used as the button's specific name.
    /// For standard toolbar buttons this field is the first letter of the button function.
    /// </param>
    public static void TBarGetListCurSel(out int selct, string tbName, string tagName)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTBarGetListCurSelW(out selct, tbName, tagName);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarGetListCurSel");
      }
    }

    /// <summary>
    /// Insert a (re-purposed) standard button into the specified toolbar.
    /// </summary>
    /// <param name="tbName">The name of the toolbar to insert into.</param>
    /// <param name="insertBefore">Base 0 index before which the button is inserting (for example, 0 to insert in front of the first button).</param>
    /// <param name="tagName">A single letter used as the button's specific command name.</param>
    /// <param name="resourceId">Identifying resource the new button's contents are derived from.</param>
    public static void TBarInsertButton(string tbName, int insertBefore, string tagName, int resourceId)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTBarInsertButtonW(tbName, insertBefore, tagName, resourceId);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarInsertButton");
      }
    }

    /// <summary>
    /// Insert a button from a Windows bitmap file into the specified toolbar.
    /// </summary>
    /// <param name="tbName">The name of the toolbar to insert into.</param>
    /// <param name="insertBefore">Base 0 index before which the button is inserting (for example, 0 to insert in front of the first button).</param>
    /// <param name="tagName">A single letter used as the button's specific command name.</param>
    /// <param name="cmdLine">A CAD command line executed by the CAD command parser.</param>
    /// <param name="buttonType">Normal, pressable, radio button, button group radio button, drop-down list, or horizontal slider.</param>
    /// <param name="toolTip">Appears when the cursor is held over the button.</param>
    /// <param name="userData">Arbitrary data user may have associated with each button.</param>
    /// <param name="bitmapFilename">Path to the Windows bitmap file that will be displayed on the button face.</param>
    public static void TBarInsertButtonFromFile(string tbName, int insertBefore, string tagName,
                                                string cmdLine, TBarButton buttonType, string toolTip,
                                                int userData, string bitmapFilename)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTBarInsertButtonFromFileW(tbName, insertBefore, tagName, cmdLine, buttonType,
                                                 toolTip, userData, bitmapFilename);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarInsertButtonFromFile");
      }
    }

    /// <summary>
    /// Insert a button from a resource bitmap file into the specified toolbar.
    /// </summary>
    /// <param name="tbName">The name of the toolbar to insert into.</param>
    /// <param name="insertBefore">Base 0 index before which the button is inserting (for example, 0 to insert in front of the first button).</param>
    /// <param name="tagName">A single letter used as the button's specific command name.</param>
    /// <param name="cmdLine">A CAD command line executed by the CAD command parser.</param>
    /// <param name="buttonType">Normal, pressable, radio button, button group radio button, drop-down list, or horizontal slider.</param>
    /// <param name="toolTip">Appears when the cursor is held over the button.</param>
    /// <param name="userData">Arbitrary data user may have associated with each button.</param>
    /// <param name="exeFilename">Path to the resource's module (.exe, .dll).</param>
    /// <param name="resourceId">Bitmap resource tag.</param>
    /// <param name="buttonWidth">Width of the button (20, 23, 26, 29, or 32 pixels).</param>
    /// <param name="bitmapIndex">Bitmap index of a button image created in a Windows resource file</param>
    public static void TBarInsertButtonFromResource(string tbName, int insertBefore, string tagName,
                                                    string cmdLine, TBarButton buttonType, string toolTip,
                                                    int userData, string exeFilename, int resourceId,
                                                    int buttonWidth, int bitmapIndex)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTBarInsertButtonFromResourceW(tbName, insertBefore, tagName, cmdLine, buttonType, toolTip,
                                                     userData, exeFilename, resourceId, buttonWidth, bitmapIndex);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarInsertButtonFromResource");
      }
    }

    /// <summary>
    /// Insert a control into the specified toolbar.
    /// </summary>
    /// <param name="tbName">The name of the toolbar to insert into.</param>
    /// <param name="insertBefore">Base 0 index before which the button is inserting (for example, 0 to insert in front of the first button).</param>
    /// <param name="tagName">A single letter used as the button's specific command name.</param>
    /// <param name="controlType">The type of control (STATIC TEXT, STATIC BITMAP, or EDIT).</param>
    /// <param name="width">Width of the control.</param>
    /// <param name="height">Height of the control.</param>
    /// <param name="contents">A string or resource tag to be placed inside the static or editable control.</param>
    /// <param name="unusedZero">In Micro CADAM, must equal 0 always (fields are reserved for future use).</param>
    /// <param name="eventId">Defines which control-specific Windows messages the control process, yet Micro CADAM processes only CADAM_ENTER always.</param>
    /// <param name="toolTip">Appears when the cursor is held over the button.</param>
    /// <param name="userData">Arbitrary data user may have associated with each button.</param>
    public static void TBarInsertControl(string tbName, int insertBefore, string tagName, TBar controlType,
                                         int width, int height, string contents, int unusedZero,
                                         int eventId, string toolTip, int userData)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTBarInsertControlW(tbName, insertBefore, tagName, controlType, width, height,
                                          contents, unusedZero, eventId, toolTip, userData);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarInsertControl");
      }
    }

    /// <summary>
    /// Insert a flyout to the specified toolbar.
    /// Creates a button which, if pressed, displays another toolbar over the first one as a pop-up.
    /// </summary>
    /// <param name="tbName">The name of the toolbar to insert into.</param>
    /// <param name="insertBefore">Base 0 index before which the button is inserting (for example, 0 to insert in front of the first button).</param>
    /// <param name="tagName">A single letter used as the button's specific command name.</param>
    /// <param name="flyoutName">The name of the flyout toolbar that is displayed when the button is pressed.</param>
    public static void TBarInsertFlyout(string tbName, int insertBefore, string tagName, string flyoutName)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTBarInsertFlyoutW(tbName, insertBefore, tagName, flyoutName);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarInsertFlyout");
      }
    }

    /// <summary>
    /// Insert a status indicator to the specified toolbar.
    /// A status button displays text or a bitmap whose appearance toggles between two forms.
    /// </summary>
    /// <param name="tbName">The name of the toolbar to insert into.</param>
    /// <param name="insertBefore">Base 0 index before which the button is inserting (for example, 0 to insert in front of the first button).</param>
    /// <param name="tagName">A single letter used as the button's specific command name.</param>
    /// <param name="controlType">The type of control (STATIC TEXT or STATIC BITMAP).</param>
    /// <param name="width">The width of the control.</param>
    /// <param name="height">The height of the control.</param>
    public static void TBarInsertStatus(string tbName, int insertBefore, string tagName, TBar controlType, int width, int height)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTBarInsertStatusW(tbName, insertBefore, tagName, controlType, width, height);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarInsertStatus");
      }
    }

    /// <summary>
    /// Determine whether a toolbar is visible or hidden.
    /// </summary>
    /// <param name="tbName">Toolbar name</param>
    /// <param name="visibleFlag">TRUE if docked or floating (visible), FALSE if hidden</param>
    public static void TBarIsVisible(string tbName, out bool visibleFlag)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTBarIsVisibleW(tbName, out visibleFlag);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarIsVisible");
      }
    }

    /// <summary>
    /// Retrieve the next item name in the toolbar.
    /// </summary>
    /// <param name="tagName">The name of the item.</param>
    /// <returns>
    /// success: TRUE while names are found in the list
    /// failure: FALSE no more data available
    /// Other errors throw an exception.
    /// </returns>
    public static bool TBarItemNext(out string tagName)
    {
      // Item tags share the 1024-start, double-on-full buffer rule.
      StringBuilder svn = new StringBuilder(1024);
      int rv;
      bool check;
      do
      {
        check = true;
        MCad.CadClearErrors();
        rv = MCad.CadTBarItemNextWF(svn, svn.Capacity);
        if (rv == 0)//MGDS_ERROR
        {
          // A zero return is also the "no more items" result, so the conditional helper is used;
          // the method then returns false.
          ApiErrorExceptionIfAny("Cad.TBarItemNext");
        }
        if (svn.Length >= (svn.Capacity - 1))
        {
          svn.Capacity = svn.Capacity * 2;
          check = false;
        }
      }
      while (check == false);
      tagName = svn.ToString();
      return (rv == 0) ? false : true;
    }

    /// <summary>
    /// Return the name of the first item entry in the specified toolbar.
    /// </summary>
    /// <param name="tagName">The name of the item.</param>
    /// <param name="tbName">The name of the toolbar</param>
    /// <returns>
    /// success: TRUE if item found, FALSE if last name
    /// failure: throws an exception
    /// </returns>
    public static bool TBarItemScan(out string tagName, string tbName)
    {
      StringBuilder svn = new StringBuilder(1024);
      int rv;
      bool check;
      do
      {
        check = true;
        MCad.CadClearErrors();
        // tbName selects the toolbar whose item list is scanned; later calls to TBarItemNext
        // continue that scan.
        rv = MCad.CadTBarItemScanWF(svn, svn.Capacity, tbName);
        if (rv == 0)//MGDS_ERROR
        {
          // A zero return doubles as the end of the list, so the conditional helper is used.
          ApiErrorExceptionIfAny("Cad.TBarItemScan");
        }
        if (svn.Length >= (svn.Capacity - 1))
        {
          svn.Capacity = svn.Capacity * 2;
          check = false;
        }
      }
      while (check == false);
      tagName = svn.ToString();
      return (rv == 0) ? false : true;
    }

    /// <summary>
    /// Retrieve the next toolbar name in the internal list.
    /// </summary>
    /// <param name="tbName">The name of the toolbar.</param>
    /// <returns>
    /// success: TRUE while names are found in the list
    /// failure: FALSE no more data available
    /// Other errors throw an exception.
    /// </returns>
    public static bool TBarNext(out string tbName)
    {
      StringBuilder svn = new StringBuilder(1024);
      int rv;
      bool check;
      do
      {
        check = true;
        MCad.CadClearErrors();
        rv = MCad.CadTBarNextWF(svn, svn.Capacity);
        if (rv == 0)//MGDS_ERROR
        {
          // A zero return may simply mean the toolbar list is exhausted, so the conditional helper
          // is used.
          ApiErrorExceptionIfAny("Cad.TBarNext");
        }
        if (svn.Length >= (svn.Capacity - 1))
        {
          svn.Capacity = svn.Capacity * 2;
          check = false;
        }
      }
      while (check == false);
      tbName = svn.ToString();
      return (rv == 0) ? false : true;
    }

    /// <summary>
    /// Remove the specified item from the specified toolbar.
    /// </summary>
    /// <param name="tbName">The toolbar name.</param>
    /// <param name="tagName">The tag name of the toolbar item.</param>
    public static void TBarRemoveItem(string tbName, string tagName)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTBarRemoveItemW(tbName, tagName);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarRemoveItem");
      }
    }

    /// <summary>
    /// This routine looks through an internal list of toolbars, called a scan, retrieving them one at a time.
    /// Retrieve a name from the internal toolbar list.
    /// </summary>
    /// <param name="tbName">The name of the toolbar.</param>
    /// <returns>
    /// success: TRUE while names are found in the list
    /// failure: FALSE no more data available
    /// Other errors throw an exception.
    /// </returns>
    public static bool TBarScan(out string tbName)
    {
      StringBuilder svn = new StringBuilder(1024);
      int rv;
      bool check;
      do
      {
        check = true;
        MCad.CadClearErrors();
        rv = MCad.CadTBarScanWF(svn, svn.Capacity);
        if (rv == 0)//MGDS_ERROR
        {
          // As with TBarNext, zero may mean the list is empty, which gives false instead of an
          // exception.
          ApiErrorExceptionIfAny("Cad.TBarScan");
        }
        if (svn.Length >= (svn.Capacity - 1))
        {
          svn.Capacity = svn.Capacity * 2;
          check = false;
        }
      }
      while (check == false);
      tbName = svn.ToString();
      return (rv == 0) ? false : true;
    }

    /// <summary>
    /// Change the button state of a toolbar button (to pressed/unpressed).
    /// </summary>
    /// <param name="tbName">The toolbar containing the button control.</param>
    /// <param name="tagName">Specific name of the button</param>
    /// <param name="check">TRUE (button is checked/pressed) or FALSE (button is unchecked/unpressed).</param>
    public static void TBarSetCheckButton(string tbName, string tagName, bool check)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTBarSetCheckButtonW(tbName, tagName, check);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarSetCheckButton");
      }
    }

    /// <summary>
    /// Change the contents (text) of a toolbar's static or edit control.
    /// </summary>
    /// <param name="tbName">The name of the toolbar.</param>
    /// <param name="tagName">The name of the control.</param>
    /// <param name="contents">New text to be placed in the static or edit control.</param>
    public static void TBarSetItemText(string tbName, string tagName, string contents)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTBarSetItemTextW(tbName, tagName, contents);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarSetItemText");
      }
    }

    /// <summary>
    /// Select a specific list in the toolbar drop-down list control.
    /// </summary>
    /// <param name="tbName">The toolbar containing the button control.</param>
    /// <param name="tagName">Specific name of the button.</param>
    /// <param name="selct">Base 0 list number of the selected item or the label found (if any).</param>
    public static void TBarSetListCurSel(string tbName, string tagName, int selct)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTBarSetListCurSelW(tbName, tagName, selct);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarSetListCurSel");
      }
    }

    /// <summary>
    /// Toggle the visibility of the true/false state of a toolbar.
    /// When a toolbar is first displayed, buttons are disabled by default.
    /// </summary>
    /// <param name="tbName">The name of the toolbar (may be either clauses (party) or Micro CADAM toolbar).</param>
    /// <param name="visibleFlag">False to hide the toolbar, true to show it.</param>
    public static void TBarVisible(string tbName, bool visibleFlag)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTBarVisibleW(tbName, visibleFlag);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TBarVisible");
      }
    }

    /// <summary>
    /// Drag out a rectangle enclosing indexed areas of a raster image.
    /// </summary>
    /// <param name="pos">Point on background where the switch's upper-left corner is located in world coordinates.</param>
    /// <param name="offsets">The distance from the source switch (zero-based index, defined by the .ems file) to a destination entity, in world units.</param>
    /// <param name="timeout">Not used.</param>
    /// <param name="inc">Either XCOORDINATE or YCOORDINATE to specify which coordinate to fill in.</param>
    /// <param name="options">Fill mode.</param>
    public static void TraceArea(Cad.Vector pos, string offsets,
                                 int timeout, string inc, string options)
    {
      MCad.CadClearErrors();
      // pos is a by-value copy passed by ref for the native pointer parameter.
      int rv = MCad.CadTraceAreaW(ref pos, offsets, timeout, inc, options);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TraceArea");
      }
    }

    /// <summary>
    /// Transforms the currently selected entities using a rigid body transformation.
    /// A generalized replacement for Cad.MoveSelectedEntities.
    /// Transform the current object by specified points.
    /// </summary>
    /// <param name="copy">True to copy the entity, false to move the entity</param>
    /// <param name="from">Original co-ordinates to move from</param>
    /// <param name="moveTo">New co-ordinates to move too</param>
    public static void TransformCurObject(bool copy, ref Cad.Axes from, ref Cad.Axes moveTo)
    {
      MCad.CadClearErrors();
      // from and moveTo are the caller's own Axes passed by ref, so any native write to them is
      // visible to the caller.
      int rv = MCad.CadTransformCurObject(copy, ref from, ref moveTo);
      if (rv == 0)
      {
        ApiErrorException("Cad.TransformCurObject");
      }
    }

    /// <summary>
    /// Transforms the currently selected entities using a rigid body transformation.
    /// A generalized replacement for Cad.MoveSelectedEntities.
    /// Transform the current primitive by specified points.
    /// </summary>
    /// <param name="copy">True to copy the entity, false to move the entity</param>
    /// <param name="from">Original co-ordinates to move from</param>
    /// <param name="moveTo">New co-ordinates to move too</param>
    public static void TransformCurPrimitive(bool copy, ref Cad.Axes from, ref Cad.Axes moveTo)
    {
      MCad.CadClearErrors();
      // The fully qualified MGDS.MCad name refers to the same MCad used elsewhere in this file.
      int rv = MGDS.MCad.CadTransformCurPrimitive(copy, ref from, ref moveTo);
      if (rv == 0)
      {
        ApiErrorException("Cad.TransformCurPrimitive");
      }
    }

    /// <summary>
    /// Transforms the currently selected entities using a rigid body transformation.
    /// A generalized replacement for Cad.MoveSelectedEntities.
    /// Transform the current selection by specified points.
    /// </summary>
    /// <param name="copy">True to copy the entity, false to move the entity</param>
    /// <param name="from">Original co-ordinates to move from</param>
    /// <param name="moveTo">New co-ordinates to move too</param>
    public static void TransformSelection(bool copy, ref Cad.Axes from, ref Cad.Axes moveTo)
    {
      MCad.CadClearErrors();
      // The Axes arguments are the caller's variables passed by ref, not copies.
      int rv = MCad.CadTransformSelection(copy, ref from, ref moveTo);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.TransformSelection");
      }
    }

    /// <summary>
    /// Triangulate the selected entity.
    /// This routine triangulates the selected entity.  If an entity is not selected, the function returns an error.
    /// </summary>
    public static void Triangulate()
    {
      MCad.CadClearErrors();
      int rv = MCad.CadTriangulate();
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.Triangulate");
      }
    }

    /// <summary>
    /// Opens a selected clump by unclumping it into its component objects.
    /// The clump is selected but not current, however the clump's components are current if not
    /// previously selected and they are added to the selection as a result of unclumping.
    /// Note that unclumped complement-parent components cause a single new object to be made,
    /// consisting of the components clumps and objects unclumped into a single object.
    /// </summary>
    public static void UnclumpSelection()
    {
      MCad.CadClearErrors();
      int rv = MCad.CadUnclumpSelection();
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.UnclumpSelection");
      }
    }

    /// <summary>
    /// Undo the last command or command block.
    /// Note: Only the key functions are recorded/undone, a series of drag points, for example, is a single undo 
    /// while Cad.CurPosAbs/Cad.CurPosRel are not recorded for undo because they are not destructive functions.
    /// </summary>
    public static void Undo()
    {
      MCad.CadClearErrors();
      int rv = MCad.CadUndo();
      if (rv == 0)
      {
        ApiErrorException("Cad.Undo");
      }
    }

    /// <summary>
    /// Disable the undo capability.
    /// </summary>
    public static void UndoDisable()
    {
      MCad.CadClearErrors();
      int rv = MCad.CadUndoDisable();
      if (rv == 0)
      {
        ApiErrorException("Cad.UndoDisable");
      }
    }

    /// <summary>
    /// Enable the undo capability.
    /// </summary>
    public static void UndoEnable()
    {
      MCad.CadClearErrors();
      int rv = MCad.CadUndoEnable();
      if (rv == 0)
      {
        ApiErrorException("Cad.UndoEnable");
      }
    }

    /// <summary>
    /// Begin explicit undo block.
    /// </summary>
    public static void UndoSetMarker()
    {
      MCad.CadClearErrors();
      int rv = MCad.CadUndoSetMarker();
      if (rv == 0)
      {
        ApiErrorException("Cad.UndoSetMarker");
      }
    }

    /// <summary>
    /// Reserved for future use.
    /// </summary>
    [Obsolete()]
    public static void UnloadEntityTable()
    {
      MCad.CadClearErrors();
      int rv = MCad.CadUnloadEntityTable();
      if (rv == 0)
      {
        ApiErrorException("Cad.UnloadEntityTable");
      }
    }

    /// <summary>
    /// Reserved for future use.
    /// </summary>
    [Obsolete()]
    public static void UnloadStyleTable()
    {
      MCad.CadClearErrors();
      int rv = MCad.CadUnloadStyleTable();
      if (rv == 0)
      {
        ApiErrorException("Cad.UnloadStyleTable");
      }
    }

    /// <summary>
    /// Adds or inserts a vertex in the selected background vector primitive.
    /// </summary>
    /// <param name="whereAdd">Whether the vertex is inserted before/after the selected vertex.</param>
    /// <param name="pos">Point in world coordinates where the vertex is to be inserted.</param>
    /// <param name="redraw">Whether the select highlight object should be re-displayed or not During function execution.</param>
    public static void VertexAdd(int whereAdd, Cad.Vector pos, bool redraw)
    {
      MCad.CadClearErrors();
      // pos is a local copy, so the caller's Vector is not changed by the native call.
      int rv = MCad.CadVertexAdd(whereAdd, ref pos, redraw);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.VertexAdd");
      }
    }

    /// <summary>
    /// Deletes the currently selected vertex in the selected background vector primitive.
    /// </summary>
    /// <param name="vertex">Constant indicating whether a vertex is selected or not (zero-based count).</param>
    /// <param name="redraw">Whether the select highlight object should be re-displayed or not during function execution.</param>
    public static void VertexDelete(int vertex, bool redraw)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadVertexDelete(vertex, redraw);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.VertexDelete");
      }
    }

    /// <summary>
    /// Moves the currently selected vertex in the selected background vector primitive.
    /// </summary>
    /// <param name="vertex">Constant indicating whether a vertex is selected or not (zero-based count).</param>
    /// <param name="pos">Point in world coordinates where the vertex is to be inserted.</param>
    /// <param name="redraw">Whether the select highlight object should be redisplayed or not during function execution.</param>
    public static void VertexMove(int vertex, Cad.Vector pos, bool redraw)
    {
      MCad.CadClearErrors();
      // pos is passed by ref as a copy of the argument.
      int rv = MCad.CadVertexMove(vertex, ref pos, redraw);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.VertexMove");
      }
    }

    /// <summary>
    /// Tile or cascade all windows.
    /// This routine tiles or cascades the system's windows to the full space inside the application's client window (its extant).
    /// Minimized windows are left unchanged.
    /// </summary>
    /// <param name="arrangement">Specifies how the windows are arranged.</param>
    public static void WindowArrange(Arrange arrangement)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadWindowArrange(arrangement);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.WindowArrange");
      }
    }

    /// <summary>
    /// Enqueue a window redraw for the surface area in world coordinates.
    /// Adds the rectangle that circumscribes the specified indexed ellipse, in world coordinates, to the window's display queue.
    /// Any data found inside the rectangle is therefore replaced the next time the queue drains (see Cad.Redraw/Cad.RedrawOff).
    /// A call to this function with the current window and all four parameters as zero is effectively equivalent
    /// to a Cad.RedrawFillArea (full window) followed by a call to Cad.Redraw.
    /// </summary>
    /// <param name="left">Left coordinate of the rectangle in world coordinates.</param>
    /// <param name="top">Top coordinate of the rectangle in world coordinates.</param>
    /// <param name="right">Right coordinate of the rectangle in world coordinates.</param>
    /// <param name="bottom">Bottom coordinate of the rectangle in world coordinates.</param>
    public static void WindowRedraw(double left, double top, double right, double bottom)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadWindowRedraw(left, top, right, bottom);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.WindowRedraw");
      }
    }

    /// <summary>
    /// Get the name of the next window in the list.
    /// </summary>
    /// <param name="wndname">The name of the window.</param>
    /// <returns>
    /// success: if name is found
    /// failure: if the end of list
    /// Other errors throw an exception.
    /// </returns>
    public static bool WndNext(out string wndname)
    {
      // The first buffer is sized to WIN_MAX_PATH and doubled while a window name fills it.
      StringBuilder svn = new StringBuilder(WIN_MAX_PATH);
      int rv;
      bool check;
      do
      {
        check = true;
        MCad.CadClearErrors();
        rv = MCad.CadWndNextWF(svn, svn.Capacity);
        if (rv == 0)//MGDS_ERROR
        {
          // A zero return also marks the end of the window list, so the conditional helper is used
          // and false is returned when it does not throw.
          ApiErrorExceptionIfAny("Cad.WndNext");
        }
        if (svn.Length >= (svn.Capacity - 1))
        {
          svn.Capacity = svn.Capacity * 2;
          check = false;
        }
      }
      while (check == false);
      wndname = svn.ToString();
      return (rv == 0) ? false : true;
    }

    /// <summary>
    /// Return the name of the first window in the specified scan.
    /// </summary>
    /// <param name="wildName">Wildcard filter for names.</param>
    /// <param name="wndname">The name of the first window retrieved by scan</param>
    /// <returns>
    /// success: TRUE if a name found.
    /// failure: FALSE if an item is not found.
    /// Other errors throw an exception.
    /// </returns>
    public static bool WndScanStart(string wildName, out string wndname)
    {
      // The scan starts with a WIN_MAX_PATH buffer and grows by doubling until the first name
      // fits.
      StringBuilder svn = new StringBuilder(WIN_MAX_PATH);
      int rv;
      bool check;
      do
      {
        check = true;
        MCad.CadClearErrors();
        rv = MCad.CadWndScanStartWF(wildName, svn, svn.Capacity);
        if (rv == 0)//MGDS_ERROR
        {
          // No matching window also returns zero, so the conditional helper is used; that case
          // comes back as false.
          ApiErrorExceptionIfAny("Cad.WndScanStart");
        }
        if (svn.Length >= (svn.Capacity - 1))
        {
          svn.Capacity = svn.Capacity * 2;
          check = false;
        }
      }
      while (check == false);
      wndname = svn.ToString();
      // True means wndname holds a window name; false means the scan found nothing.
      return (rv == 0) ? false : true;
    }

    /// <summary>
    /// Enhance precision by changing the current window's projection and view.
    /// Use this routine to change the current window's dimensionality, view, and extent so the specified world coordinate areas
    /// will be isolated and as big as possible.
    /// This routine is often called after a Cad.ZoomFilter function, for example.
    /// Another common use for this routine is to compare everything within a limited range in one projection against something
    /// limited within another; because a true orthographic projection of a large enough window will contain almost any distant
    /// entity.
    /// </summary>
    /// <param name="left">Largest left coordinate you do not wish to lose.</param>
    /// <param name="top">Largest top coordinate you do not wish to lose.</param>
    /// <param name="right">Smallest right coordinate you do not wish to lose.</param>
    /// <param name="bottom">Smallest bottom coordinate you do not wish to lose.</param>
    /// <param name="padding">Distance in pixels to pad extent, always about twice as much in world coordinates.</param>
    public static void ZoomArea(double left, double top, double right, double bottom, int padding)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadZoomArea(left, top, right, bottom, padding);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.ZoomArea");
      }
    }

    /// <summary>
    /// Zoom to extent of all entities.
    /// </summary>
    public static void ZoomExtents()
    {
      MCad.CadClearErrors();
      int rv = MCad.CadZoomExtents();
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.ZoomExtents");
      }
    }

    /// <summary>
    /// Zoom to extent of selected entities.
    /// </summary>
    public static void ZoomSelection()
    {
      MCad.CadClearErrors();
      int rv = MCad.CadZoomSelection();
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.ZoomSelection");
      }
    }

    /// <summary>
    /// Update the current view's thumbnail if not already updated.
    /// </summary>
    public static void UpdateViewThumbnail()
    {
      MCad.CadClearErrors();
      int rv = MCad.CadUpdateViewThumbnail();
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.UpdateViewThumbnail");
      }
    }

    /// <summary>
    /// Set the way MGDS.NET refreshes the global screen menus.
    /// </summary>
    /// <param name="updateMode">Screen Updating mode.</param>
    public static void ScreenUpdateMode(ScreenUpdate updateMode)
    {
      MCad.CadClearErrors();
      int rv = MCad.CadScreenUpdateMode(updateMode);
      if (rv == 0)//MGDS_ERROR
      {
        ApiErrorException("Cad.ScreenUpdateMode");
      }
    }
  }
}
