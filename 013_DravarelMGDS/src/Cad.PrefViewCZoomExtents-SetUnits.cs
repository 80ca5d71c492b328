/*
 * Thin static wrappers over Cad-prefixed functions for zoom preferences, primitive scanning,
 * rendering, saving, selection, interactive rubber-band input and drawing-state setters. Each
 * method clears the error state with MCad.CadClearErrors just before its call, then calls the
 * matching function, which is on MCad in all but Print. A zero return counts as failure and the
 * qualified name, such as "Cad.SetUnits", is passed to ApiErrorException, or to
 * ApiErrorExceptionIfAny where zero also means a plain false. Nonzero results are discarded,
 * turned into true, or cast to Snapped or FenceStatus. The rubber-band methods that return text
 * enlarge their buffer and repeat the call until the text fits, and the point-array setters pin
 * the array for the length of the call.
 */
using System;
using System.Text;					// for StringBuilder
using System.Runtime.InteropServices;		// for DllImport

namespace Dravarel.MGDS
{
public partial class Cad
{
	public static void PrefViewCZoomExtents(bool setting)
	{
		// Clearing just before the call means any error state present after a zero return comes
		// from this call and not from an earlier one.
		MCad.CadClearErrors();
		int retVal = MCad.CadPrefViewCZoomExtents(setting);
		if(retVal == 0)
			ApiErrorException ("Cad.PrefViewCZoomExtents");
	}
	/// <summary>
	/// Same pattern as PrefViewCZoomExtents: setting is passed through unchanged, and the wrapper
	/// adds nothing beyond the zero check.
	/// </summary>
	public static void PrefViewCZoomIn(bool setting)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadPrefViewCZoomIn(setting);
		if(retVal == 0)
			ApiErrorException ("Cad.PrefViewCZoomIn");
	}
	public static void PrefViewCZoomOut(bool setting)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadPrefViewCZoomOut(setting);
		if(retVal == 0)
			ApiErrorException ("Cad.PrefViewCZoomOut");
	}
	public static void PrefViewCZoomPopup(bool setting)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadPrefViewCZoomPopup(setting);
		if(retVal == 0)
			ApiErrorException ("Cad.PrefViewCZoomPopup");
	}
	public static void PrefViewCZoomRect(bool setting)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadPrefViewCZoomRect(setting);
		if(retVal == 0)
			ApiErrorException ("Cad.PrefViewCZoomRect");
	}
	public static void PrefViewCZoomSel(bool setting)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadPrefViewCZoomSel(setting);
		if(retVal == 0)
			ApiErrorException ("Cad.PrefViewCZoomSel");
	}
	/// <summary>
	/// The three link values and the copy flag are passed on as given, with no range check here, so
	/// a bad link shows up only as a zero return from CadPrimitiveGet.
	/// </summary>
	public static void PrimitiveGet(int llink, int olink, int plink, bool copy)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadPrimitiveGet(llink, olink, plink, copy);
		if(retVal == 0)
			ApiErrorException ("Cad.PrimitiveGet");
	}
	/// <summary>
	/// Unlike the void wrappers, zero maps to false here and goes to ApiErrorExceptionIfAny rather
	/// than ApiErrorException; if that call returns, the caller gets false instead of a failure.
	/// </summary>
	public static bool PrimNext()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadPrimNext();
		if(retVal == 0)
			ApiErrorExceptionIfAny ("Cad.PrimNext");
		return (retVal != 0);
	}
	/// <summary>
	/// A nonzero native result becomes true. scanEH is passed through unchanged and is not checked
	/// here.
	/// </summary>
	public static bool PrimScan(string scanEH)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadPrimScanW(scanEH);
		if (retVal == 0)
			ApiErrorExceptionIfAny("Cad.PrimScan");
		return (retVal != 0);
	}
	/// <summary>
	/// The four coordinates are sent in left, top, right, bottom order with no check that left is
	/// below right or that top and bottom differ, so their ordering is left to CadPrimScanAreaW.
	/// </summary>
	public static bool PrimScanArea(string scanEH, double left, double top, double right, double bottom)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadPrimScanAreaW(scanEH, left, top, right, bottom);
		if (retVal == 0)
			ApiErrorExceptionIfAny("Cad.PrimScanArea");
		return (retVal != 0);
	}
	/// <summary>
	/// scan and scanEH are passed straight through, and the same zero-to-false rule as PrimScan
	/// applies.
	/// </summary>
	public static bool PrimScanPoly(ScanPoly scan, string scanEH)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadPrimScanPolyW(scan, scanEH);
		if (retVal == 0)
			ApiErrorExceptionIfAny("Cad.PrimScanPoly");
		return (retVal != 0);
	}
	/// <summary>
	/// Scans against a ScanPoly together with the primitive addressed by llink, olink and plink. A
	/// zero result goes through ApiErrorExceptionIfAny and comes back as false, as in PrimScanPoly.
	/// </summary>
	public static bool PrimScanPrimPoly(ScanPoly scan, string scanEH, int llink, int olink, int plink)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadPrimScanPrimPolyW(scan, scanEH, llink, olink, plink);
		if (retVal == 0)
			ApiErrorExceptionIfAny("Cad.PrimScanPrimPoly");
		return (retVal != 0);
	}
	public static bool PrimScanVolume(Snap typeCode, Cad.Vector pt1, Cad.Vector pt2)
	{
		MCad.CadClearErrors();
		// pt1 and pt2 are this method's own copies, because Cad.Vector is a struct, as the fixed
		// statements further down that take Cad.Vector pointers show. Passing them by ref gives
		// the native function their addresses, but any change it makes never reaches the caller.
		int retVal = MCad.CadPrimScanVolume(typeCode, ref pt1, ref pt2);
		if (retVal == 0)
			ApiErrorExceptionIfAny("Cad.PrimScanVolume");
		return (retVal != 0);
	}
	public static void PrincipalWndName(string windowName)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadPrincipalWndNameW(windowName);
		if(retVal == 0)
			ApiErrorException ("Cad.PrincipalWndName");
	}
	/// <summary>
	/// Returns the text written into message by CadPrintWF for the given formatOptions.
	/// </summary>
	public static string Print(string formatOptions)
	{
		MCad.CadClearErrors();
		// The buffer has a single fixed size, LONG_BUFSIZE. Unlike the rubber-band methods, it is
		// never enlarged and the call is never retried.
		StringBuilder message = new StringBuilder(LONG_BUFSIZE);

		// CadPrintWF is called without the MCad prefix, unlike every other call in this file.
		// message.Capacity tells it how many characters the buffer can hold.
		int retVal = CadPrintWF(formatOptions, message, message.Capacity);
		if(retVal == 0)
			ApiErrorException ("Cad.Print");

		return message.ToString();
	}
	public static void PrinterSetup(string printOption, string value)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadPrinterSetupW(printOption, value);
		if(retVal == 0)
			ApiErrorException ("Cad.PrinterSetup");
	}
	public static void Prompt(string promptStr)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadPromptW(promptStr);
		if(retVal == 0)
			ApiErrorException ("Cad.Prompt");
	}
	public static void QuadFaces()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadQuadFaces();
		if(retVal == 0)
			ApiErrorException ("Cad.QuadFaces");
	}
	public static void RecallProfile(string fileName)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRecallProfileW(fileName);
		if(retVal == 0)
			ApiErrorException ("Cad.RecallProfile");
	}
	public static void RecallView()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRecallView();
		if(retVal == 0)
			ApiErrorException ("Cad.RecallView");
	}
	public static void Redo()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRedo();
		if(retVal == 0)
			ApiErrorException ("Cad.Redo");
	}
	public static void RefreshInstances()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRefreshInstances();
		if(retVal == 0)
			ApiErrorException ("Cad.RefreshInstances");
	}
	public static void RegenText()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRegenText();
		if(retVal == 0)
			ApiErrorException ("Cad.RegenText");
	}
	public static void RemoveHoles()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRemoveHoles();
		if(retVal == 0)
			ApiErrorException ("Cad.RemoveHoles");
	}
	public static void RemoveMenuCommand(string menuName)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRemoveMenuCommandW(menuName);
		if(retVal == 0)
			ApiErrorException ("Cad.RemoveMenuCommand");
	}
	public static void RenderFileSize(int imageWidth, int imageHeight)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRenderFileSize(imageWidth, imageHeight);
		if(retVal == 0)
			ApiErrorException ("Cad.RenderFileSize");
	}
	public static void RenderOrientation(RenderOrient orient)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRenderOrientation(orient);
		if(retVal == 0)
			ApiErrorException ("Cad.RenderOrientation");
	}
	public static void RenderQuality(RenderQuality quality)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRenderQuality(quality);
		if(retVal == 0)
			ApiErrorException ("Cad.RenderQuality");
	}
	public static void RenderRefresh()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRenderRefresh();
		if(retVal == 0)
			ApiErrorException ("Cad.RenderRefresh");
	}
	public static void RenderToFile(string filename, int width, int height, int depth)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRenderToFileW(filename, width, height, depth);
		if (retVal == 0)
			ApiErrorException("Cad.RenderToFile");
	}
	public static void RenderUpdateAll()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRenderUpdateAll();
		if(retVal == 0)
			ApiErrorException ("Cad.RenderUpdateAll");
	}
	public static void RenderUpdateEnv()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRenderUpdateEnv();
		if(retVal == 0)
			ApiErrorException ("Cad.RenderUpdateEnv");
	}
	public static void RenderUpdateGeometry()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRenderUpdateGeometry();
		if(retVal == 0)
			ApiErrorException ("Cad.RenderUpdateGeometry");
	}
	public static void RenderUpdateLights()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRenderUpdateLights();
		if(retVal == 0)
			ApiErrorException ("Cad.RenderUpdateLights");
	}
	public static void RenderUpdateView()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRenderUpdateView();
		if(retVal == 0)
			ApiErrorException ("Cad.RenderUpdateView");
	}
	public static void RenderViewSave(string filename, int depth)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRenderViewSaveW(filename, depth);
		if(retVal == 0)
			ApiErrorException ("Cad.RenderViewSave");
	}
	public static void RenSelection(string objName)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRenSelectionW(objName);
		if(retVal == 0)
			ApiErrorException ("Cad.RenSelection");
	}
	public static void ResetAlias(AliasName aliasType)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadResetAlias(aliasType);
		if(retVal == 0)
			ApiErrorException ("Cad.ResetAlias");
	}
	public static void ResetLayer()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadResetLayer();
		if(retVal == 0)
			ApiErrorException ("Cad.ResetLayer");
	}
	public static void ResetObject()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadResetObject();
		if(retVal == 0)
			ApiErrorException ("Cad.ResetObject");
	}
	public static void ResetPrim()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadResetPrim();
		if(retVal == 0)
			ApiErrorException ("Cad.ResetPrim");
	}
	public static void RestoreMenuState()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRestoreMenuState();
		if(retVal == 0)
			ApiErrorException ("Cad.RestoreMenuState");
	}
	public static void ReverseSel()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadReverseSel();
		if(retVal == 0)
			ApiErrorException ("Cad.ReverseSel");
	}
	public static void RevolveSel()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRevolveSel();
		if(retVal == 0)
			ApiErrorException ("Cad.RevolveSel");
	}
	public static void RevolveSelAngle(double startAngle, double endAngle)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRevolveSelAngle(startAngle, endAngle);
		if(retVal == 0)
			ApiErrorException ("Cad.RevolveSelAngle");
	}
	public static void RevolveSelPos(Cad.Vector pos, double angle)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRevolveSelPos(ref pos, angle);
		if(retVal == 0)
			ApiErrorException ("Cad.RevolveSelPos");
	}
	/// <summary>
	/// Fills argPos through out and replaces snap with the text left in the buffer by the last
	/// pass, then returns the native result cast to Snapped. snap works both ways: its incoming
	/// text seeds the buffer. startPt and extraPt are local struct copies passed by ref.
	/// </summary>
	public static Snapped RubberBandArc(out Cad.Vector argPos, ref string snap, string prompt, Snap snapType, Cad.Vector startPt, RBandArc arcMode, Cad.Vector extraPt, double bulge)
	{
		// The size of the buffer passed to MGDS is increased if its too small.
		// Optimally the buffer will be big enough the first time around.

		StringBuilder unmanagedBuffer = new StringBuilder(snap, TINY_BUFSIZE);

		// The buffer starts as a copy of snap with a capacity of TINY_BUFSIZE, or snap's length if
		// that is longer, because StringBuilder never takes a capacity below the length of its
		// initial text.
		bool quit;
		int retVal;
		do
		{
			// One pass is assumed to be enough. Only the full-buffer check below sets quit back to
			// false.
			quit = true;

			MCad.CadClearErrors();
			// Each retry repeats the whole native call, not only a copy of the text. argPos is
			// rewritten on every pass, so after a retry it holds the value from the last call.
			retVal = MCad.CadRubberBandArcWF(out argPos, unmanagedBuffer, unmanagedBuffer.Capacity, prompt, snapType, ref startPt, arcMode, ref extraPt, bulge);
			if(retVal == 0)
				ApiErrorException ("Cad.RubberBandArc");

			// A result of Capacity-1 characters or more is treated as possibly cut off. With a
			// capacity of, say, 64, a 63-character result doubles the capacity to 128 and repeats
			// the call, even if those 63 characters were the whole text.
			if (unmanagedBuffer.Length >= unmanagedBuffer.Capacity-1)
			{
				// Doubling keeps the number of passes small. A result that needs 300 characters,
				// starting from 64, is met on the fourth pass: 64, 128, 256, then 512.
				unmanagedBuffer.Capacity = unmanagedBuffer.Capacity * 2;
				quit = false;
			}
		}
		while (quit == false);  

		// Only the last pass's text is copied back into snap, replacing what the caller passed in.
		snap = unmanagedBuffer.ToString();

		// The nonzero native code is cast straight to Snapped, so the enum's values have to line
		// up with the codes CadRubberBandArcWF returns.
		return (Snapped)retVal;
	}
	/// <summary>
	/// Uses the same grow-and-retry scheme as RubberBandArc, with centre as the only reference
	/// point. centre is a local copy, so any change the native call makes to it stays inside this
	/// method.
	/// </summary>
	public static Snapped RubberBandCircle(out Cad.Vector argPos, ref string snap, string prompt, Snap snapType, Cad.Vector centre)
	{
		// The size of the buffer passed to MGDS is increased if its too small.
		// Optimally the buffer will be big enough the first time around.

		StringBuilder unmanagedBuffer = new StringBuilder(snap, TINY_BUFSIZE);

		bool quit;
		int retVal;
		do
		{
			quit = true;

			MCad.CadClearErrors();
			retVal = MCad.CadRubberBandCircleWF(out argPos, unmanagedBuffer, unmanagedBuffer.Capacity, prompt, snapType, ref centre);
			if(retVal == 0)
				ApiErrorException ("Cad.RubberBandCircle");

			if (unmanagedBuffer.Length >= unmanagedBuffer.Capacity-1)
			{
				unmanagedBuffer.Capacity = unmanagedBuffer.Capacity * 2;
				quit = false;
			}
		}
		while (quit == false);  

		snap = unmanagedBuffer.ToString();

		return (Snapped)retVal;
	}
	/// <summary>
	/// lineOptions is an ordinary input string and is not part of the resizable buffer. Only the
	/// buffer seeded from snap is enlarged between passes.
	/// </summary>
	public static Snapped RubberBandLine(out Cad.Vector argPos, ref string snap, string prompt, Snap snapType, Cad.Vector startPt, string lineOptions)
	{
		// The size of the buffer passed to MGDS is increased if its too small.
		// Optimally the buffer will be big enough the first time around.

		StringBuilder unmanagedBuffer = new StringBuilder(snap, TINY_BUFSIZE);

		bool quit;
		int retVal;
		do
		{
			quit = true;

			MCad.CadClearErrors();
			retVal = MCad.CadRubberBandLineWF(out argPos, unmanagedBuffer, unmanagedBuffer.Capacity, prompt, snapType, ref startPt, lineOptions);
			if(retVal == 0)
				ApiErrorException ("Cad.RubberBandLine");

			// The check compares against the buffer's current Capacity, which an earlier pass may
			// already have doubled, so each pass is measured against the size actually sent on
			// that pass.
			if (unmanagedBuffer.Length >= unmanagedBuffer.Capacity-1)
			{
				unmanagedBuffer.Capacity = unmanagedBuffer.Capacity * 2;
				quit = false;
			}
		}
		while (quit == false);  

		snap = unmanagedBuffer.ToString();

		return (Snapped)retVal;
	}
	/// <summary>
	/// nPoints and startPtGiven are sent unchecked, and startPt is sent whatever startPtGiven
	/// holds. A nonzero result is cast directly to FenceStatus, so its values have to match the
	/// native codes.
	/// </summary>
	public static FenceStatus RubberBandNP(int nPoints, bool startPtGiven, Cad.Vector startPt)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRubberBandNP(nPoints, startPtGiven, ref startPt);
		if(retVal == 0)
			ApiErrorException ("Cad.RubberBandNP");
		return (FenceStatus)retVal;
	}
	/// <summary>
	/// Takes no arguments. A zero result goes to ApiErrorException, and any other result is cast to
	/// FenceStatus as in RubberBandNP.
	/// </summary>
	public static FenceStatus RubberBandRect()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRubberBandRect();
		if(retVal == 0)
			ApiErrorException ("Cad.RubberBandRect");
		return (FenceStatus)retVal;
	}
	/// <summary>
	/// Uses the same grow-and-retry buffer loop as RubberBandLine. rectOptions plays the part of
	/// lineOptions and is never resized.
	/// </summary>
	public static Snapped RubberBandRectangle(out Cad.Vector argPos, ref string snap, string prompt, Snap snapType, Cad.Vector startPt, string rectOptions)
	{
		// The size of the buffer passed to MGDS is increased if its too small.
		// Optimally the buffer will be big enough the first time around.

		StringBuilder unmanagedBuffer = new StringBuilder(snap, TINY_BUFSIZE);

		bool quit;
		int retVal;
		do
		{
			quit = true;
			
			MCad.CadClearErrors();
			retVal = MCad.CadRubberBandRectangleWF(out argPos, unmanagedBuffer, unmanagedBuffer.Capacity, prompt, snapType, ref startPt, rectOptions);
			if(retVal == 0)
				ApiErrorException ("Cad.RubberBandRectangle");

			if (unmanagedBuffer.Length >= unmanagedBuffer.Capacity-1)
			{
				unmanagedBuffer.Capacity = unmanagedBuffer.Capacity * 2;
				quit = false;
			}
		}
		while (quit == false); 

		snap = unmanagedBuffer.ToString();

		return (Snapped)retVal;
	}
	/// <summary>
	/// Same zero check and FenceStatus cast as RubberBandRect.
	/// </summary>
	public static FenceStatus RubberFence()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadRubberFence();
		if(retVal == 0)
			ApiErrorException ("Cad.RubberFence");
		return (FenceStatus)retVal;
	}
	public static void SaveAs(string fileName)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSaveAsW(fileName);
		if(retVal == 0)
			ApiErrorException ("Cad.SaveAs");
	}
	public static void SaveAsBmp(string fileName, int width, int height)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSaveAsBmpW(fileName, width, height);
		if(retVal == 0)
			ApiErrorException ("Cad.SaveAsBmp");
	}
	/// <summary>
	/// The Obsolete message steers callers to RenderToFile. Without the error flag, calls still
	/// compile and only raise a warning.
	/// </summary>
	[Obsolete ("use Cad.RenderToFile()")]
	public static void SaveAsEpix(string fileName, int width, int height)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSaveAsEpixW(fileName, width, height);
		if(retVal == 0)
			ApiErrorException ("Cad.SaveAsEpix");
	}
	/// <summary>
	/// Marked Obsolete with no message or replacement named. Calls still compile with a warning.
	/// </summary>
	[Obsolete]
	public static void SaveAsWRL(string fileName, bool selectionOnlyFlag)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSaveAsWRLW(fileName, selectionOnlyFlag);
		if(retVal == 0)
			ApiErrorException ("Cad.SaveAsWRL");
	}
	public static void SaveLayer(int llink)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSaveLayer(llink);
		if(retVal == 0)
			ApiErrorException ("Cad.SaveLayer");
	}
	public static void SavePreferences()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSavePreferences();
		if(retVal == 0)
			ApiErrorException ("Cad.SavePreferences");
	}
	public static void SaveProfile(string fileName)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSaveProfileW(fileName);
		if(retVal == 0)
			ApiErrorException ("Cad.SaveProfile");
	}
	public static void SaveSetWndLayers()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSaveSetWndLayers();
		if(retVal == 0)
			ApiErrorException ("Cad.SaveSetWndLayers");
	}
	public static void SaveSetWndOnly()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSaveSetWndOnly();
		if(retVal == 0)
			ApiErrorException ("Cad.SaveSetWndOnly");
	}
	public static void SaveView()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSaveView();
		if(retVal == 0)
			ApiErrorException ("Cad.SaveView");
	}
	public static void Schedule(Schedule selectOption)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSchedule(selectOption);
		if(retVal == 0)
			ApiErrorException ("Cad.Schedule");
	}
	public static void SelectAdd()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSelectAdd();
		if(retVal == 0)
			ApiErrorException ("Cad.SelectAdd");
	}
	public static void SelectAll()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSelectAll();
		if(retVal == 0)
			ApiErrorException ("Cad.SelectAll");
	}
	/// <summary>
	/// copy is handed to CadSelectionGet as is, in the same way PrimitiveGet passes its own copy
	/// flag.
	/// </summary>
	public static void SelectionGet(bool copy)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSelectionGet(copy);
		if(retVal == 0)
			ApiErrorException ("Cad.SelectionGet");
	}
	public static void SelectObject()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSelectObject();
		if(retVal == 0)
			ApiErrorException ("Cad.SelectObject");
	}
	public static void SelectPoly(SelectionPoly selMode)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSelectPoly(selMode);
		if(retVal == 0)
			ApiErrorException ("Cad.SelectPoly");
	}
	public static void SelectPrim()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSelectPrim();
		if(retVal == 0)
			ApiErrorException ("Cad.SelectPrim");
	}
	public static void SelectPrimPoly(SelectionPoly selMode, int llink, int olink, int plink)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSelectPrimPoly(selMode, llink, olink, plink);
		if(retVal == 0)
			ApiErrorException ("Cad.SelectPrimPoly");
	}
	public static void SelectRemove()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSelectRemove();
		if(retVal == 0)
			ApiErrorException ("Cad.SelectRemove");
	}
	public static void SendToBack()
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSendToBack();
		if(retVal == 0)
			ApiErrorException ("Cad.SendToBack");
	}
	public static void SetAlias(AliasName aliasType, string nameOfAlias)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetAliasW(aliasType, nameOfAlias);
		if(retVal == 0)
			ApiErrorException ("Cad.SetAlias");
	}
	/// <summary>
	/// units and dp go across unchecked, so a negative dp or an unknown units string is reported
	/// only through a zero return.
	/// </summary>
	public static void SetAngle(string units, int dp)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetAngleW(units, dp);
		if(retVal == 0)
			ApiErrorException ("Cad.SetAngle");
	}
	/// <summary>
	/// axes is passed by ref all the way to CadSetAxes, so unlike the Vector setters, any change
	/// made there is visible in the caller's variable.
	/// </summary>
	public static void SetAxes(ref Cad.Axes axes, AxesRelative wrt)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetAxes(ref axes, wrt);
		if(retVal == 0)
			ApiErrorException ("Cad.SetAxes");
	}
	/// <summary>
	/// orient is a local struct copy, so the ref passed to CadSetAxesAngle cannot change the
	/// caller's vector.
	/// </summary>
	public static void SetAxesAngle(Cad.Vector orient)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetAxesAngle(ref orient);
		if(retVal == 0)
			ApiErrorException ("Cad.SetAxesAngle");
	}
	public static void SetAxesOrg(Cad.Vector org)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetAxesOrg(ref org);
		if(retVal == 0)
			ApiErrorException ("Cad.SetAxesOrg");
	}
	public static void SetAxesScale(double axesScale)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetAxesScale(axesScale);
		if(retVal == 0)
			ApiErrorException ("Cad.SetAxesScale");
	}
	public static void SetAxesShow(bool show)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetAxesShow(show);
		if(retVal == 0)
			ApiErrorException ("Cad.SetAxesShow");
	}
	public static void SetCharStyle(string cstyle)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetCharStyleW(cstyle);
		if(retVal == 0)
			ApiErrorException ("Cad.SetCharStyle");
	}
	public static void SetCheckMenuCommand(string menuName, bool check)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetCheckMenuCommandW(menuName, check);
		if(retVal == 0)
			ApiErrorException ("Cad.SetCheckMenuCommand");
	}
	public static void SetClumpFaceMaterial(string material)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetClumpFaceMaterialW(material);
		if(retVal == 0)
			ApiErrorException ("Cad.SetClumpFaceMaterial");
	}
	public static void SetClumpMaterial(string material)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetClumpMaterialW(material);
		if(retVal == 0)
			ApiErrorException ("Cad.SetClumpMaterial");
	}
	public static void SetClumpPt(int i, Cad.Vector pos)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetClumpPt(i, ref pos);
		if(retVal == 0)
			ApiErrorException ("Cad.SetClumpPt");
	}
	/// <summary>
	/// Passes nPoints and a pointer to the first element. The array is pinned only for the duration
	/// of the native call.
	/// </summary>
	public unsafe static void SetClumpPts(int nPoints, Cad.Vector[] pointArray)
	{
		// The size check runs before the errors are cleared. For example, nPoints of 5 with a
		// 3-element array goes to ApiArraySizeError, while a longer array is accepted and only its
		// start is described by nPoints. A null array throws NullReferenceException at .Length.
		if ( pointArray.Length < nPoints )
			ApiArraySizeError ("Cad.SetClumpPts", "pointArray");
		MCad.CadClearErrors();
		int retVal;
		// fixed stops the garbage collector from moving the array while the native side reads
		// through the pointer. For an empty array, the pointer is null.
		fixed (Cad.Vector* pointArrayPtr = pointArray)
		{
			retVal = MCad.CadSetClumpPts(nPoints, pointArrayPtr);
		}
		// retVal is checked only after the fixed block ends, because the pointer is valid only
		// inside that block.
		if(retVal == 0)
			ApiErrorException ("Cad.SetClumpPts");
	}
	public static void SetColour(int colour)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetColour(colour);
		if(retVal == 0)
			ApiErrorException ("Cad.SetColour");
	}
	/// <summary>
	/// The index and the four channel values are passed as given. No clamping or range check
	/// happens in this wrapper.
	/// </summary>
	public static void SetColourEx(int colourIndex, int red, int green, int blue, int alpha)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetColourEx(colourIndex, red, green, blue, alpha);
		if(retVal == 0)
			ApiErrorException ("Cad.SetColourEx");
	}
	/// <summary>
	/// Both names and link numbers are passed together, and the wrapper does not check that they
	/// refer to the same layer or object.
	/// </summary>
	public static void SetCurInstance(string filename, string lname, int llink, string oname, int olink)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetCurInstanceW(filename, lname, llink, oname, olink);
		if(retVal == 0)
			ApiErrorException ("Cad.SetCurInstance");
	}
	public static void SetCursorFromFile(string filename)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetCursorFromFileW(filename);
		if(retVal == 0)
			ApiErrorException ("Cad.SetCursorFromFile");
	}
	public static void SetEditLineStyle(string lstyle)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetEditLineStyleW(lstyle);
		if(retVal == 0)
			ApiErrorException ("Cad.SetEditLineStyle");
	}
	public static void SetEditMaterial(string material)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetEditMaterialW(material);
		if(retVal == 0)
			ApiErrorException ("Cad.SetEditMaterial");
	}
	public static void SetEditColour(string colour)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetEditColourW(colour);
		if(retVal == 0)
			ApiErrorException ("Cad.SetEditColour");
	}
	public static void SetEditObj(string objName)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetEditObjW(objName);
		if(retVal == 0)
			ApiErrorException ("Cad.SetEditObj");
	}
	public static void SetEditText(string cstyle)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetEditTextW(cstyle);
		if(retVal == 0)
			ApiErrorException ("Cad.SetEditText");
	}
	public static void SetFaceMaterial(string material)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetFaceMaterialW(material);
		if(retVal == 0)
			ApiErrorException ("Cad.SetFaceMaterial");
	}
	public static void SetFacet(int n)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetFacet(n);
		if(retVal == 0)
			ApiErrorException ("Cad.SetFacet");
	}
	public static void SetGrid(GridStatus gridState, double xgrid, double ygrid)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetGrid(gridState, xgrid, ygrid);
		if(retVal == 0)
			ApiErrorException ("Cad.SetGrid");
	}
	public static void SetGridEx(double xgrid, double ygrid, string options)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetGridExW(xgrid, ygrid, options);
		if(retVal == 0)
			ApiErrorException ("Cad.SetGridEx");
	}
	public static void SetJust(string just)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetJustW(just);
		if(retVal == 0)
			ApiErrorException ("Cad.SetJust");
	}
	public static void SetLayer(int llink)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetLayer(llink);
		if(retVal == 0)
			ApiErrorException ("Cad.SetLayer");
	}
	public static void SetLight(string light)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetLightW(light);
		if(retVal == 0)
			ApiErrorException ("Cad.SetLight");
	}
	public static void SetLineStyle(string lstyle)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetLineStyleW(lstyle);
		if(retVal == 0)
			ApiErrorException ("Cad.SetLineStyle");
	}
	/// <summary>
	/// pos is a local copy passed by ref, so the caller's vector stays unchanged whatever
	/// CadSetMousePos does.
	/// </summary>
	public static void SetMousePos(Cad.Vector pos)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetMousePos(ref pos);
		if(retVal == 0)
			ApiErrorException ("Cad.SetMousePos");
	}
	public static void SetObject(int llink, int olink)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetObject(llink, olink);
		if(retVal == 0)
			ApiErrorException ("Cad.SetObject");
	}
	/// <summary>
	/// No count is passed to CadSetPhotoCorners, only a pointer. The length check ensures that at
	/// least four vectors lie behind it.
	/// </summary>
	public unsafe static void SetPhotoCorners(Cad.Vector[] pointArray4)
	{
		// An array of three or fewer elements goes to ApiArraySizeError before anything is pinned.
		// Extra elements beyond four are allowed.
		if ( pointArray4.Length < 4 )
			ApiArraySizeError ("Cad.SetPhotoCorners", "pointArray4");
		MCad.CadClearErrors();
		int retVal;
		fixed (Cad.Vector* pointArrayPtr = pointArray4)
		{
			retVal = MCad.CadSetPhotoCorners(pointArrayPtr);
		}
		if(retVal == 0)
			ApiErrorException ("Cad.SetPhotoCorners");
	}
	/// <summary>
	/// The corners are sent as low x, low y, high x, high y, with no check that each low is below
	/// its high.
	/// </summary>
	public static void SetPhotoExtent(double xlo, double ylo, double xhi, double yhi)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetPhotoExtent(xlo, ylo, xhi, yhi);
		if(retVal == 0)
			ApiErrorException ("Cad.SetPhotoExtent");
	}
	/// <summary>
	/// eyePos is passed by ref from a local copy, as is lookPos in SetPhotoLook below.
	/// </summary>
	public static void SetPhotoEye(Cad.Vector eyePos)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetPhotoEye(ref eyePos);
		if(retVal == 0)
			ApiErrorException ("Cad.SetPhotoEye");
	}
	public static void SetPhotoFromCurProjection(PhotoKeep constrain)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetPhotoFromCurProjection(constrain);
		if(retVal == 0)
			ApiErrorException ("Cad.SetPhotoFromCurProjection");
	}
	public static void SetPhotoLook(Cad.Vector lookPos)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetPhotoLook(ref lookPos);
		if(retVal == 0)
			ApiErrorException ("Cad.SetPhotoLook");
	}
	public static void SetPhotoQuality(Quality quality, double angle, double rotation)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetPhotoQuality(quality, angle, rotation);
		if(retVal == 0)
			ApiErrorException ("Cad.SetPhotoQuality");
	}
	public static void SetPhotoSource(string photoSource)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetPhotoSourceW(photoSource);
		if(retVal == 0)
			ApiErrorException ("Cad.SetPhotoSource");
	}
	public static void SetPrimitive(int llink, int olink, int plink)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetPrimitive(llink, olink, plink);
		if(retVal == 0)
			ApiErrorException ("Cad.SetPrimitive");
	}
	public static void SetProfile(string name)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetProfileW(name);
		if(retVal == 0)
			ApiErrorException ("Cad.SetProfile");
	}
	/// <summary>
	/// Same size check and pinning as SetClumpPts. The points go to CadSetScanPoly, which is
	/// separate from the ScanPoly value that PrimScanPoly takes.
	/// </summary>
	public unsafe static void SetScanPoly(int nPoints, Cad.Vector[] pointArray)
	{
		if ( pointArray.Length < nPoints )
			ApiArraySizeError ("Cad.SetScanPoly", "pointArray");
		MCad.CadClearErrors();
		int retVal;
		fixed (Cad.Vector* pointArrayPtr = pointArray)
		{
			retVal = MCad.CadSetScanPoly(nPoints, pointArrayPtr);
		}
		if(retVal == 0)
			ApiErrorException ("Cad.SetScanPoly");
	}
	/// <summary>
	/// Same size check and pinning as SetScanPoly, but the points go to CadSetSelPoly.
	/// </summary>
	public unsafe static void SetSelPoly(int nPoints, Cad.Vector[] pointArray)
	{
		if ( pointArray.Length < nPoints )
			ApiArraySizeError ("Cad.SetSelPoly", "pointArray");
		MCad.CadClearErrors();
		int retVal;
		fixed (Cad.Vector* pointArrayPtr = pointArray)
		{
			retVal = MCad.CadSetSelPoly(nPoints, pointArrayPtr);
		}
		if(retVal == 0)
			ApiErrorException ("Cad.SetSelPoly");
	}
	public static void SetSnapBitmap(string options)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetSnapBitmapW(options);
		if(retVal == 0)
			ApiErrorException ("Cad.SetSnapBitmap");
	}
	/// <summary>
	/// pos is a local copy passed by ref, so the caller's vector is not altered.
	/// </summary>
	public static void SetSnapPos(Cad.Vector pos)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetSnapPos(ref pos);
		if(retVal == 0)
			ApiErrorException ("Cad.SetSnapPos");
	}
	public static void SetSolidMaterial(string material)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetSolidMaterialW(material);
		if(retVal == 0)
			ApiErrorException ("Cad.SetSolidMaterial");
	}
	/// <summary>
	/// units and dp are passed unchecked, as in SetAngle, so an invalid value is reported only by a
	/// zero return from CadSetUnitsW.
	/// </summary>
	public static void SetUnits(string units, int dp)
	{
		MCad.CadClearErrors();
		int retVal = MCad.CadSetUnitsW(units, dp);
		if(retVal == 0)
			ApiErrorException ("Cad.SetUnits");
	}
}
}
