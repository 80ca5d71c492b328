using System;
using System.Text;
using System.Windows.Forms;

namespace Dravarel.MGDS
{
    public partial class Cad
    {
        /// <summary>
        /// Opens a MacroCAD man file.
        /// </summary>
        /// <param name="manFile">The name of the man file to open.</param>
        /// <param name="isReadOnly"><c>True</c> to open the file read-only, <c>False</c> to open it read-write,</param>
        public static void OpenMANFile(string manFile, bool isReadOnly)
        {
            // Every wrapper in this class runs the same three steps in order. It clears the error
            // state, makes one native call, and treats a return of MG_FALSE as failure, reported
            // through ApiErrorException under the public method's name. Clearing first means the
            // error state read after a failure comes from this call, not from an earlier one.
            MCad.CadClearErrors();
            int ret = MCad.CadOpenMANFileW(manFile, isReadOnly);
            if (ret == MCad.MG_FALSE)
            {
                // The label names the public wrapper, Cad.OpenMANFile, not the native function, so
                // a report points the caller at the API they actually used.
                ApiErrorException("Cad.OpenMANFile");
            }
        }

        /// <summary>
        /// Opens a ManEx project.
        /// </summary>
        /// <param name="prjName">The name of the project file to open.</param>
        public static void OpenProject(string prjName)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadOpenProjectW(prjName);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.OpenProject");
            }
        }

        /// <summary>
        /// Opens a specified view within a wnd file.
        /// </summary>
        /// <param name="wndFile">The name of the wnd file to open.</param>
        /// <param name="isReadOnly"><c>True</c> to open the file read-only, <c>False</c> to open it read-write,</param>
        /// <param name="viewName">The display name of the view within the wnd file to open, not the filename of the view.</param>
        public static void OpenWndNamedView(string wndFile, bool isReadOnly, string viewName)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadOpenWndNamedViewW(wndFile, isReadOnly, viewName);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.OpenWndNamedView");
            }
        }

        /// <summary>
        /// Opens a new window and a view.
        /// </summary>
        /// <param name="wndFile">The name of the wnd file to open.</param>
        /// <param name="isReadOnly"><c>True</c> to open the file read-only, <c>False</c> to open it read-write,</param>
        public static void OpenWnd(string wndFile, bool isReadOnly)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadOpenWndW(wndFile, isReadOnly);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.OpenWnd");
            }
        }

        /// <summary>
        /// Writes the current status of the central window to a MacroCAD window file using the current working directory and filename. 
        /// </summary>
        /// <param name="wndFile">The name of the wnd file to open.</param>
        /// <param name="isReadOnly"><c>True</c> to open the file read-only, <c>False</c> to open it read-write,</param>
        public static void OpenWndFromCurProjection(string wndFile, bool isReadOnly)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadOpenWndFromCurProjectionW(wndFile, isReadOnly);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.OpenWndFromCurProjection");
            }
        }

        /// <summary>
        /// Configures certain aspects of the way a macro-driven window will appear on screen.
        /// </summary>
        /// <param name="options">A bitmask of options, one option valid for each type of status.</param>
        public static void OptWindowStatus(OptWindow options)
        {
            MCad.CadClearErrors();
            // options goes to the native call as the combined enum value, unchanged. Nothing here
            // checks that only one option is set for each status type.
            int ret = MCad.CadOptWindowStatus(options);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.OptWindowStatus");
            }
        }

        /// <summary>
        /// Opens ownership of the layer specified by the link, raising the layer's ownership counter by 1.
        /// </summary>
        /// <param name="llink">The link number of the layer to open.</param>
        public static void OwnLayer(int llink)
        {
            MCad.CadClearErrors();
            // Each successful call raises the layer's ownership counter by one. Calling twice for
            // the same llink leaves the counter two higher.
            int ret = MCad.CadOwnLayer(llink);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.OwnLayer");
            }
        }

        /// <summary>
        /// Pastes data from the ManEx clipboard file "clip.dg3" in the specified directory into the MacroCAD work file, or open window file.
        /// </summary>
        public static void Paste()
        {
            MCad.CadClearErrors();
            // No directory or file name is passed from here. Any location the paste uses comes
            // from the native side.
            int ret = MCad.CadPaste();
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.Paste");
            }
        }

        /// <summary>
        /// Converts objects in the ManEx clipboard into objects of a different format.
        /// </summary>
        /// <param name="desiredFormat"></param>
        public static void PasteSpecial(PasteFormat desiredFormat)
        {
            MCad.CadClearErrors();
            // desiredFormat is forwarded as the enum value, with no check here that the clipboard
            // holds data convertible to it.
            int ret = MCad.CadPasteSpecial(desiredFormat);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PasteSpecial");
            }
        }

        /// <summary>
        /// Overrides some plot options based on a bit field.  Other options that are not in the field will be ignored.
        /// </summary>
        /// <param name="plotBits"></param>
        /// <param name="plot_Orient"></param>
        /// <param name="plotLength"></param>
        /// <param name="plotWidth"></param>
        /// <param name="plotQuality"></param>
        /// <param name="plotColour"></param>
        public static void PlotOverrides(PrintFlag plotBits, PaperOrient plot_Orient, int plotLength, int plotWidth, int plotQuality, int plotColour)
        {
            MCad.CadClearErrors();
            // All five values are always passed. Per the summary, only the settings whose bits are
            // set in plotBits are applied, so the other arguments still need some value even
            // though they are ignored.
            int ret = MCad.CadPlotOverrides(plotBits, plot_Orient, plotLength, plotWidth, plotQuality, plotColour);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PlotOverrides");
            }
        }

        /// <summary>
        /// Resets all plot options to their default values.
        /// </summary>
        public static void PlotResetToDefault()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPlotResetToDefault();
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PlotResetToDefault");
            }
        }

        /// <summary>
        /// Displays the Windows printer setup dialogue allowing the user to select a plotter and paper size.
        /// </summary>
        /// <returns>The result of the <see cref="DialogResult"/>.<see cref="DialogResult"/>.<see cref="DialogResult.OK"/> button pressed.</returns>
        public static DialogResult PlotSetup()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPlotSetup();
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PlotSetup");
            }
            // One return value carries both the failure code and the dialog outcome. Only MG_FALSE
            // counts as failure here. Every other value goes to FN.DialogResult together with the
            // method name.
            return FN.DialogResult(ret, "Cad.PlotSetup");
        }

        /// <summary>
        /// Plots a set of objects to the specified output open in the current window using either the default plot settings, selected with <see cref="Cad.PlotSetup"/>, 
        /// or a customised setting.  The settings used, custom or default, amd the output can be changed using <see cref="Cad.Pref"/>.
        /// </summary>
        /// <param name="scaleFactor">The new factor to scale planar colours to.</param>
        public static void PlotView(double scaleFactor)
        {
            MCad.CadClearErrors();
            // scaleFactor is forwarded unchanged. Zero or negative factors are not rejected here,
            // so they fail only if the native call returns MG_FALSE.
            int ret = MCad.CadPlotView(scaleFactor);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PlotView");
            }
        }

        /// <summary>
        /// Plots directly to the defined plotter using user-specified output options rather than those used during <see cref="FileSystem.Wnd"/> plots.
        /// </summary>
        /// <param name="options">Specifies the output options.</param>
        public static void PlotViewEx(string options)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPlotViewExW(options);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PlotViewEx");
            }
        }

        /// <summary>
        /// Displays the current Windows Print Setup dialog box. Within this dialog, you can select a different printer before proceeding with the print activation. 
        /// When a printer is selected, all current print settings within the ManEx application are reset to their default values. 
        /// If a new printer is chosen and then the Print Setup dialog is exited by selecting ‘Cancel’, 
        /// all print settings are reset to their pre-opened values.
        /// </summary>
        /// <returns>The result of the <see cref="DialogResult"/>.<see cref="DialogResult"/>.<see cref="DialogResult.OK"/> button pressed.</returns>
        public static DialogResult PlotWnd()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPlotWnd();
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PlotWnd");
            }
            // As in PlotSetup, the same return value is both the failure flag and the source of
            // the DialogResult passed back to the caller.
            return FN.DialogResult(ret, "Cad.PlotWnd");
        }

        /// <summary>
        /// Tests if a particular point is currently inside a polygon or polyline.
        /// </summary>
        /// <param name="pos">The position to test.</param>
        /// <returns>Whether the point is in, on or not in the polygon.</returns>
        public static PolyTest PointInPoly(Vector pos)
        {
            MCad.CadClearErrors();
            // Vector must be an unmanaged struct, because the Polyline overloads pin Vector arrays
            // with fixed. So pos here is the caller's value copied in. Passing it by ref gives the
            // native call an address, but anything written there stays in this copy and never
            // reaches the caller.
            int ret = MCad.CadPointInPoly(ref pos);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PointInPoly");
            }
            // Any return other than MG_FALSE is cast straight to PolyTest with no range check. The
            // enum values must therefore match the native result codes one for one.
            return (PolyTest)ret;
        }

        /// <summary>
        /// Returns the similar result to <see cref="Cad.PointInPoly"/>, but for the currently hit polygon, rather than the currently hit primitive. 
        /// It should be used only for functions that cannot wait until the hit has been recorded, for example, testing instructions.
        /// </summary>
        /// <param name="pos">The position to test, in MacroCAD units.</param>
        /// <param name="llink">The link of the layer to test. Use zero (0) to test the current primitive.</param>
        /// <param name="olink">The link of the object to test. Use zero (0) to test the current primitive.</param>
        /// <param name="plink">The link of the primitive to test. Use zero (0) to test the current primitive.</param>
        /// <returns>Whether the point is in, on or not in the polygon.</returns>
        public static PolyTest PointInPrimPoly(Vector pos, int llink, int olink, int plink)
        {
            MCad.CadClearErrors();
            // This method follows the same rules as PointInPoly: pos is a local copy passed by
            // address, and any return other than MG_FALSE is cast unchecked to PolyTest. The three
            // links are forwarded exactly as given.
            int ret = MCad.CadPointInPrimPoly(ref pos, llink, olink, plink);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PointInPrimPoly");
            }
            return (PolyTest)ret;
        }

        /// <summary>
        /// Creates a polyline from the array of positions.
        /// </summary>
        /// <param name="nPoints">The number of points in the polyline</param>
        /// <param name="pointArray">The array of points that build up the polyline. This is a global array.</param>
        public static void Polyline(int nPoints, Vector[] pointArray)
        {
            // Only a shortfall is rejected. pointArray may be longer than nPoints, and an nPoints
            // of zero or less always passes. A null pointArray throws NullReferenceException here,
            // before the error state is cleared.
            if (pointArray.Length < nPoints)
            {
                ApiArraySizeError("Cad.Polyline", "pointArray");
            }

            MCad.CadClearErrors();
            int ret;
            unsafe
            {
                // fixed pins pointArray only for the duration of CadPolyline. For an empty array,
                // p0 is a null pointer.
                fixed (Vector* p0 = pointArray)
                {
                    // Null bulge and axis pointers are how this overload asks for a polyline with
                    // no arc data.
                    ret = MCad.CadPolyline(nPoints, p0, null, null);
                }
            }
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.Polyline");
            }
        }

        /// <summary>
        /// Create a polyline with arc segments.
        /// </summary>
        /// <param name="nPoints">The number of points in the polyline.</param>
        /// <param name="pointArray">The array points that build the polyline, this is a global array.</param>
        /// <param name="bulgeArray">An array containing the number of bulge factors between each point, this is a global array.  
        /// The bulge factor is defined as the sine of one-quarter of the included angle of the arc segment. This is always defined as a positive value to a maximum of 1 inclusive.</param>
        /// <param name="axisArray">An array of 3D points defining the data point for finding the arc direction and relative viewpoints.</param>
        public static void Polyline(int nPoints, Vector[] pointArray, double[] bulgeArray, Vector[] axisArray)
        {
            // Points are checked against nPoints, but bulges and axes are checked against nPoints
            // - 1, one entry per segment between neighbouring points. Example: 5 points make 4
            // segments, so bulgeArray and axisArray each need at least 4 entries.
            if (pointArray.Length < nPoints)
            {
                ApiArraySizeError("Cad.Polyline", "pointArray");
            }
            // When nPoints is 0 the limit is -1, so any length passes. A null array still throws
            // NullReferenceException on .Length before any native call is made.
            if (bulgeArray.Length < nPoints-1)
            {
                ApiArraySizeError("Cad.Polyline", "bulgeArray");
            }
            if (axisArray.Length < nPoints-1)
            {
                ApiArraySizeError("Cad.Polyline", "axisArray");
            }

            MCad.CadClearErrors();
            int ret;
            unsafe
            {
                // All three arrays stay pinned together for the single native call, so the garbage
                // collector cannot move them while CadPolyline reads them. When nPoints is 1, the
                // bulge and axis arrays may be empty, and then p1 and p2 are null pointers.
                fixed (Vector* p0 = pointArray)
                {
                    fixed (double* p1 = bulgeArray)
                    {
                        fixed (Vector* p2 = axisArray)
                        {
                            // The pointers are valid only inside the fixed blocks. Nothing may
                            // keep them after the blocks exit, because the arrays can be moved
                            // from then on.
                            ret = MCad.CadPolyline(nPoints, p0, p1, p2);
                        }
                    }
                }
            }
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.Polyline");
            }
        }

        /// <summary>
        /// PrefCmd or PrefWF can be used to configure a large number of settings that must otherwise be managed by access to a wide range of Cad functions. 
        /// Unlike other Cad functions, this is considered a basic command, meaning the settings restore on completion of the macro.
        /// The settings could be any <c>PrefX</c> command, for example <c>PrefCmd(BackupMode,1,1)</c>.
        /// Another example could be <c>PrefCmd(ArtworkDir,"C:\\Data")</c>.
        /// </summary>
        /// <param name="expressions">The text to configure the settings. Each new setting is to be separated by a semi-colon (;)</param>
        /// <param name="setback">The setting to prefcmd prompts set back. Any setting that results in a prompt will be added to the string to be returned to the macro.</param>
        public static void Pref(string expressions, out string setback)
        {
            // The length of the setback text is not known in advance, so the buffer starts at 1024
            // characters and doubles until a result fits with room to spare.
            StringBuilder buf = new StringBuilder(1024);
            int ret;
            bool success;
            do
            {
                // success is reset at the top of every pass, so only a pass whose setback fits
                // below Capacity - 1 ends the loop. A setback of exactly 1023 characters on the
                // first pass looks the same as a truncated one and also costs a retry.
                success = true;
                MCad.CadClearErrors();
                // The capacity is passed as the size limit, so the native side writes no more than
                // the buffer holds. A full buffer is the only sign of truncation this loop can
                // see.
                ret = MCad.CadPrefWF(expressions, buf, buf.Capacity);
                // A failed CadPrefWF is reported inside the loop, so the retry logic below runs
                // only after a call that did not return MG_FALSE.
                if (ret == MCad.MG_FALSE)
                {
                    ApiErrorException("Cad.Pref");
                }
                // If the setback string is greater than or equal to the buffer limit
                // increase the capacity of the buffer and try again, as setback string
                // is now truncated.
                if (buf.Length >= buf.Capacity - 1)
                {
                    // Each retry calls CadPrefWF again with the same expressions, not just a
                    // re-read of the setback. Example: a 3000-character setback is tried at 1024,
                    // 2048 and 4096, so three calls in all, each with errors cleared first.
                    buf.Capacity = buf.Capacity * 2;
                    success = false;
                }
            } while (!success);
                
            // Only the text from the last pass, the first one that was not full, is returned.
            // Earlier truncated results are overwritten and never reach the caller.
            setback = buf.ToString();
        }

        /// <summary>
        /// Adds a file and description to the existing list of standard template files.  This allows ad hoc prototyping of templates.
        /// </summary>
        /// <param name="name">The path an name of the file to add to the list of templates.</param>
        /// <param name="file">The description to add for the template.</param>
        public static void PrefAddTemplate(string name, string file)
        {
            MCad.CadClearErrors();
            // The two strings are passed in the order name, file, matching the parameter order of
            // the native call.
            int ret = MCad.CadPrefAddTemplateW(name, file);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefAddTemplate");
            }
        }

        /// <summary>
        /// Configures the colour used as the active working window background during the current MacroCAD session.
        /// </summary>
        /// <param name="colour">The index of the colour to be used as the background colour. This must be set to a value between 0 and 255.</param>
        public static void PrefBackgroundCol(int colour)
        {
            MCad.CadClearErrors();
            // The 0 to 255 range in the summary is not checked on this side. Values outside it
            // reach the native call and surface only as an MG_FALSE failure.
            int  ret = MCad.CadPrefBackgroundCol(colour);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefBackgroundCol");
            }
        }

        /// <summary>
        /// Configures the backup options as to how whether .bak files should be made by MacroCAD on save.
        /// </summary>
        /// <param name="setting"></param>
        public static void PrefBackup(Backup setting)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefBackup(setting);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefBackup");
            }
        }

        /// <summary>
        /// Selects how BIF is written out.
        /// </summary>
        [Obsolete]
        public static void PrefBIFFormat(BifFormat format)
        {
            // [Obsolete] only raises a compiler warning where callers use this method. The call
            // still reaches the native setting unchanged.
            MCad.CadClearErrors();
            int ret = MCad.CadPrefBIFFormat(format);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefBIFFormat");
            }
        }

        /// <summary>
        /// Sets whether there is a default preferred setting about whether it is prefered for BIF reads to delete objects already seen.
        /// </summary>
        [Obsolete]
        public static void PrefBIFRetainItems(bool retain)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefBIFRetainItems(retain);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefBIFRetainItems");
            }
        }

        /// <summary>
        /// Specifies the name of the standard blank file used when a new man file is created. This can be any valid artwork file readable by MacroCAD.
        /// </summary>
        /// <param name="path">The path and filename of the file to use.</param>
        public static void PrefBlankManFile(string path)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefBlankManFileW(path);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefBlankManFile");
            }
        }

        /// <summary>
        /// Specifies a non-standard file to view imported BMP or DIB raster files from within MacroCAD.
        /// </summary>
        /// <param name="fileName">The path and name of the file to use to view BMP files.</param>
        public static void PrefBmpDibEditor(string fileName)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefBmpDibEditorW(fileName);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefBmpDibEditor");
            }
        }

        /// <summary>
        /// Sets whether the MAN file should be checked for integrity every time it is opened, otherwise checking is disabled, 
        /// and only occurs if required, and if automatic checking is suspended during an open.
        /// </summary>
        /// <param name="check"><c>True</c> to enable checking, <c>False</c> to disable checking.</param>
        public static void PrefCheckOnOpen(bool check)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefCheckOnOpen(check);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefCheckOnOpen");
            }
        }

        /// <summary>
        /// Resets the RGB values of an artwork colour.
        /// </summary>
        /// <param name="colour">The index of the colour to reset.</param>
        /// <param name="red">The red value for the colour.</param>
        /// <param name="green">The green value for the colour.</param>
        /// <param name="blue">The blue value for the colour.</param>
        public static void PrefColour(int colour, int red, int green, int blue)
        {
            MCad.CadClearErrors();
            // The colour index and the red, green and blue values are passed as plain ints, with
            // no clamping or range check here.
            int ret = MCad.CadPrefColour(colour, red, green, blue);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefColour");
            }
        }

        /// <summary>
        /// An enhanced version of <see cref="Cad.PrefColour"/>.  This takes an extra parameter allowing the colour to be used on a layer by layer basis.
        /// </summary>
        /// <param name="colourIndex">The colour to be reassigned.</param>
        /// <param name="red">The desired red value for the colour.</param>
        /// <param name="green">The desired green value for the colour.</param>
        /// <param name="blue">The desired blue value for the colour.</param>
        /// <param name="index">The index must be set to 0, -1 or a layer link. 
        /// If the index is set to 0, the change is made to all layers, if it is set to -1 the change is made to the current colour, 
        /// otherwise the colour is changed for a specified layer.</param>
        public static void PrefColourEx(int colourIndex, int red, int green, int blue, int index)
        {
            MCad.CadClearErrors();
            // index keeps its special meanings of 0 and -1 all the way to the native call. Any
            // other value is taken as a layer link without checking that such a layer exists.
            int ret = MCad.CadPrefColourEx(colourIndex, red, green, blue, index);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefColourEx");
            }
        }

        /// <summary>
        /// Sets the colour table visible within the current man project to be the default colour table.
        /// </summary>
        /// <param name="toDefault"><c>True</c> to return the colour table to its default values, <c>False</c> to use the current custom colour.</param>
        public static void PrefCopyProjectColours(bool toDefault)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefCopyProjectColours(toDefault);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefCopyProjectColours");
            }
        }

        /// <summary>
        /// Sets the prefered directory to search for image files.
        /// </summary>
        /// <param name="directory">The path of the prefered directory.</param>
        public static void PrefCVFFiles(string directory)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefCVFFilesW(directory);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefCVFFiles");
            }
        }

        /// <summary>
        /// Configures the name used as the default layer for new objects, overriding the default layer link zero.
        /// </summary>
        /// <param name="layName">The name of the layer to use as the default layer.</param>
        public static void PrefDefLayName(string layName)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDefLayNameW(layName);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDefLayName");
            }
        }

        /// <summary>
        /// Configures the preferred light definition. This is used whenever the 3D artwork appears in shaded render mode.
        /// </summary>
        /// <param name="defLight">Non MacroCAD file.</param>
        [Obsolete("No longer a default light")]
        public static void PrefDefLight(bool defLight)
        {
            MCad.CadClearErrors();
            // The attribute message is the text callers see in the warning. The flag is still
            // forwarded and checked for MG_FALSE like any other setting.
            int ret = MCad.CadPrefDefLight(defLight);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDefLight");
            }
        }

        /// <summary>
        /// Set the default name to be given to new objects.
        /// </summary>
        /// <param name="objName">The new name of the current object.</param>
        public static void PrefDefObjName(string objName)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDefObjNameW(objName);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDefObjName");
            }
        }

        /// <summary>
        /// Sets the preferred character style to use for angular dimension character text strings.
        /// </summary>
        /// <param name="style">The name of the preferred character style.</param>
        public static void PrefDimAngleCstyle(string style)
        {
            MCad.CadClearErrors();
            // The style name is passed exactly as given. An empty or unknown name is left to the
            // native call to reject.
            int ret = MCad.CadPrefDimAngleCstyleW(style);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimAngleCstyle");
            }
        }

        /// <summary>
        /// Sets the preferred line style to use for angular dimension character lines.
        /// </summary>
        /// <param name="style">The name of the preferred line style.</param>
        public static void PrefDimAngleLstyle(string style)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDimAngleLstyleW(style);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimAngleLstyle");
            }
        }

        /// <summary>
        /// Sets the preferred character style to use for arc length dimension character text strings.
        /// </summary>
        /// <param name="style">The name of the preferred character style.</param>
        public static void PrefDimArcLenCstyle(string style)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDimArcLenCstyleW(style);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimArcLenCstyle");
            }
        }

        /// <summary>
        /// Sets the preferred line style to use for arc length dimension line objects.
        /// </summary>
        /// <param name="style">The name of the preferred character style.</param>
        public static void PrefDimArcLenLstyle(string style)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDimArcLenLstyleW(style);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimArcLenLstyle");
            }
        }

        /// <summary>
        /// Sets the current preferred character style to use for chain dimension character text strings.
        /// </summary>
        /// <param name="style">The name of the preferred character style.</param>
        public static void PrefDimChainCstyle(string style)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDimChainCstyleW(style);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimChainCstyle");
            }
        }

        /// <summary>
        /// Sets the preferred line style to use for chain dimension line objects.
        /// </summary>
        /// <param name="style">The name of the preferred line style.</param>
        public static void PrefDimChainLstyle(string style)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDimChainLstyleW(style);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimChainLstyle");
            }
        }

        /// <summary>
        /// Sets the preferred character style to use for datum dimension character text strings.
        /// </summary>
        /// <param name="style">The name of the preferred character style.</param>
        public static void PrefDimDatumCstyle(string style)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDimDatumCstyleW(style);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimDatumCstyle");
            }
        }

        /// <summary>
        /// Sets the preferred line style to use for datum dimension line objects.
        /// </summary>
        /// <param name="style">The name of the preferred line style.</param>
        public static void PrefDimDatumLstyle(string style)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDimDatumLstyleW(style);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimDatumLstyle");
            }
        }

        /// <summary>
        /// Sets the preferred character style to use for linear distance dimension character text strings.
        /// </summary>
        /// <param name="style">The name of the preferred character style.</param>
        public static void PrefDimDistCstyle(string style)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDimDistCstyleW(style);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimDistCstyle");
            }
        }

        /// <summary>
        /// Sets the preferred line style to use for linear distance dimension character lines.
        /// </summary>
        /// <param name="style">The name of the preferred line style.</param>
        public static void PrefDimDistLstyle(string style)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDimDistLstyleW(style);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimDistLstyle");
            }
        }

        /// <summary>
        /// Selects whether a fixed leader line length in dimensions is used.
        /// </summary>
        /// <param name="setting"><c>True</c> to use a fixed length leader line, <c>False</c> to use a flexible length leader line.</param>
        public static void PrefDimFixedLeaders(bool setting)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDimFixedLeaders(setting);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimFixedLeaders");
            }
        }

        /// <summary>
        /// Selects whether preference scale or object scale takes precedence when creating a dimension.
        /// </summary>
        /// <param name="setting"><c>True</c> to use the preference value, <c>False</c> to use the scale defined on the current dimension.</param>
        public static void PrefDimObjScale(bool setting)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDimObjScale(setting);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimObjScale");
            }
        }

        /// <summary>
        /// Sets the dimension overshoot preference setting.
        /// </summary>
        /// <param name="overshoot">The desired overshoot setting in drawing units.</param>
        public static void PrefDimOvershoot(double overshoot)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDimOvershoot(overshoot);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimOvershoot");
            }
        }

        /// <summary>
        /// Sets the preferred character style to use for radius dimension character text strings.
        /// </summary>
        /// <param name="style">The name of the preferred character style.</param>
        public static void PrefDimRadiusCstyle(string style)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDimRadiusCstyleW(style);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimRadiusCstyle");
            }
        }

        /// <summary>
        /// Sets the preferred line style to use for radius dimension character lines.
        /// </summary>
        /// <param name="style">The name of the preferred line style.</param>
        public static void PrefDimRadiusLstyle(string style)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDimRadiusLstyleW(style);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimRadiusLstyle");
            }
        }

        /// <summary>
        /// Sets the preferred character style to use for running dimension character text strings.
        /// </summary>
        /// <param name="style">The name of the preferred character style.</param>
        public static void PrefDimRunCstyle(string style)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDimRunCstyleW(style);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimRunCstyle");
            }
        }

        /// <summary>
        /// Sets the preferred line style to use for running dimension character text lines.
        /// </summary>
        /// <param name="style">The name of the preferred line style.</param>
        public static void PrefDimRunLstyle(string style)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDimRunLstyleW(style);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimRunLstyle");
            }
        }

        /// <summary>
        /// Sets the preferred thousands separator preference.
        /// </summary>
        /// <param name="useThousandSeparator"><c>True</c> to use the value stored in the preferences, <c>False</c> to use the value defined in the dimension settings.</param>
        public static void PrefDimThousands(bool useThousandSeparator)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDimThousands(useThousandSeparator);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimThousands");
            }
        }

        /// <summary>
        /// Sets the dimension undershoot preference setting.
        /// </summary>
        /// <param name="undershoot">The desired undershoot setting in drawing units.</param>
        public static void PrefDimUndershoot(double undershoot)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDimUndershoot(undershoot);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDimUndershoot");
            }
        }

        /// <summary>
        /// Selects whether to compress DWF output when writing DWF.
        /// </summary>
        /// <param name="compress"><c>True</c> to enable DWF compression, <c>False</c> to use the raw DWF.</param>
        [Obsolete("Setting removed")]
        public static void PrefDWFCompress(bool compress)
        {
            MCad.CadClearErrors();
            // This setting is marked obsolete but is still forwarded; a failure is reported the
            // same way as for a current setting.
            int ret = MCad.CadPrefDWFCompress(compress);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDWFCompress");
            }
        }

        /// <summary>
        /// Selects whether DXF files should be created as binary or ASCII.
        /// </summary>
        /// <param name="binary"><c>True</c> to create binary DXF, <c>False</c> to create ASCII DXF.</param>
        [Obsolete]
        public static void PrefDXFBinary(bool binary)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDXFBinary(binary);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDXFBinary");
            }
        }

        /// <summary>
        /// Sets the filenames or wildcards to use when determining whether to explode incoming DXF objects.
        /// </summary>
        /// <param name="wildcard">The filenames to use.</param>
        [Obsolete]
        public static void PrefDXFExplode(string wildcard)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDXFExplodeW(wildcard);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDXFExplode");
            }
        }

        /// <summary>
        /// Sets the name of the standard DXF LineType file to use instead of the built-in default.
        /// </summary>
        /// <param name="fileName">The name of the file to use.</param>
        [Obsolete]
        public static void PrefDXFLineTypeFile(string fileName)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDXFLineTypeFileW(fileName);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDXFLineTypeFile");
            }
        }

        /// <summary>
        /// Sets the number of decimal places to use when writing floating point numbers as text based DXF files.
        /// </summary>
        /// <param name="places">The number of places.</param>
        [Obsolete]
        public static void PrefDXFPlaces(int places)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDXFPlaces(places);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDXFPlaces");
            }
        }

        /// <summary>
        /// Sets the name of a non-standard DXF text style file to use instead of the built-in default.
        /// </summary>
        /// <param name="fileName">The name of the file to use.</param>
        [Obsolete]
        public static void PrefDXFTextStyleFile(string fileName)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDXFTextStyleFileW(fileName);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDXFTextStyleFile");
            }
        }

        /// <summary>
        /// Sets the default version of DXF to use when writing DXF files.
        /// </summary>
        /// <param name="version">The version to use.</param>
        [Obsolete]
        public static void PrefDXFVersion(DXFVersion version)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDXFVersion(version);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDXFVersion");
            }
        }

        /// <summary>
        /// Controls the location of the pointer used when dimensioning.
        /// </summary>
        /// <param name="dynamic"><c>True</c> for a dynamic pointer position, 
        /// <c>False</c> to be at the hit location (static).</param>
        public static void PrefDynamicPointerPos(bool dynamic)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefDynamicPointerPos(dynamic);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefDynamicPointerPos");
            }
        }

        /// <summary>
        /// Sets the name of a file to use when ‘Editing’ a BMP or JPEG image with the I command using a non-standard image editor.
        /// </summary>
        /// <param name="fileName">The name of the file to use.</param>
        public static void PrefEpixEditor(string fileName)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefEpixEditorW(fileName);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefEpixEditor");
            }
        }

        /// <summary>
        /// Ascertains whether the pop-up command prompt is to float or is fixed to one part of screen.
        /// </summary>
        /// <param name="floating"><c>True</c> means that the window is to be floating, <c>False</c> fixed to the part of screen defined by the application.</param>
        public static void PrefFloatingPromptBar(bool floating)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefFloatingPromptBar(floating);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefFloatingPromptBar");
            }
        }

        /// <summary>
        /// Sets the factor at which to stop displaying objects when redrawing.
        /// </summary>
        /// <param name="greeking">The greeking factor in pixels.</param>
        public static void PrefGreeking(int greeking)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefGreeking(greeking);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefGreeking");
            }
        }

        /// <summary>
        /// Sets the line style, width and colour that guide lines will be written with.
        /// </summary>
        /// <param name="pattern">The pattern to use.</param>
        /// <param name="width">The width in pixels to be used for the guide lines.</param>
        /// <param name="colourIndex">The index of the colour to use for the guide lines.</param>
        /// <param name="red">The red value of the colour.</param>
        /// <param name="green">The green value of the colour.</param>
        /// <param name="blue">The blue value of the colour.</param>
        /// <param name="alpha">The alpha value of the colour.</param>
        public static void PrefGuideStyle(GuideStyle pattern, int width, int colourIndex, int red, int green, int blue, int alpha)
        {
            MCad.CadClearErrors();
            // The pattern, width, colour index and all four RGBA parts go in one call. Changing
            // one part of the guide style means passing the current values of the others as well.
            int ret = MCad.CadPrefGuideStyle(pattern, width, colourIndex, red, green, blue, alpha);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefGuideStyle");
            }
        }

        /// <summary>
        /// Sets the angles of all radial lines that are to be displayed when operating in snap/guides mode.
        /// </summary>
        /// <param name="numberOfAngles">The number of angles to be set, typically in the range 0-360.</param>
        /// <param name="angles">An array of angles relative to the centre of the window.</param>
        public static void PrefGuides(int numberOfAngles, Vector[] angles)
        {
            // Only numberOfAngles entries have to exist. A longer array passes, a shorter one is
            // reported through ApiArraySizeError, and a null array throws on .Length.
            if (angles.Length < numberOfAngles)
            {
                ApiArraySizeError("Cad.PrefGuides", "angles");
            }

            MCad.CadClearErrors();
            int ret;
            unsafe
            {
                // The array is pinned only while CadPrefGuides runs. An empty array pins to a null
                // pointer, which happens when numberOfAngles is zero or less.
                fixed (Vector* p0 = angles)
                {
                    ret = MCad.CadPrefGuides(numberOfAngles, p0);
                }
            }
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefGuides");
            }
        }

        /// <summary>
        /// Use this command to alter the way in which MacroCAD decides whether a pick or command hits an object, text string or snap point.
        /// </summary>
        /// <param name="method"></param>
        /// <param name="normalHitRadius"></param>
        /// <param name="bHitGeneral"></param>
        /// <param name="bHitTextOnly"></param>
        public static void PrefHitRadius(HitRadius method, int normalHitRadius, int bHitGeneral, int bHitTextOnly)
        {
            MCad.CadClearErrors();
            // All four values are forwarded as given. The two trailing ints are not converted or
            // validated here.
            int ret = MCad.CadPrefHitRadius(method, normalHitRadius, bHitGeneral, bHitTextOnly);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefHitRadius");
            }
        }

        /// <summary>
        /// Sets the name of the directory in which images will be found.
        /// </summary>
        /// <param name="imgDir">The name of the directory.</param>
        public static void PrefImagesDir(string imgDir)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefImagesDirW(imgDir);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefImagesDir");
            }
        }

        /// <summary>
        /// Sets the name of a file to use when ‘Editing’ a BMP or JPEG image with the I command using a non-standard image editor.
        /// </summary>
        /// <param name="fileName">The name of the file to use.</param>
        public static void PrefJpegEditor(string fileName)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefJpegEditorW(fileName);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefJpegEditor");
            }
        }

        /// <summary>
        /// Sets when to automatically name layers in the layer assistant.
        /// </summary>
        /// <param name="applic">The applic to use.</param>
        public static void PrefLayAssistApplic(NameAssist applic)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefLayAssistApplic(applic);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefLayAssistApplic");
            }
        }

        /// <summary>
        /// Sets the named configuration file used within the layer assistant.
        /// </summary>
        /// <param name="fileName">The path of the configuration file.</param>
        public static void PrefLayAssistCfg(string fileName)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefLayAssistCfgW(fileName);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefLayAssistCfg");
            }
        }

        /// <summary>
        /// Sets whether MacroCAD should use unique layer names or allow duplicate layer names.
        /// </summary>
        /// <param name="setting">The new setting.</param>
        public static void PrefLayNamesUnique(NameAssist setting)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefLayNamesUnique(setting);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefLayNamesUnique");
            }
        }

        /// <summary>
        /// Selects whether MacroCAD uses the floating or a fixed prompt line below the top menu bar.
        /// </summary>
        /// <param name="dialogue"><c>True</c> to float the command line, <c>False</c> to have a fixed position for the command line below the menu bar.</param>
        public static void PrefMeasureDialogues(bool dialogue)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefMeasureDialogues(dialogue);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefMeasureDialogues");
            }
        }

        /// <summary>
        /// Sets the named configuration file used when configuring the menu system.
        /// </summary>
        /// <param name="fileName">The path of the configuration file.</param>
        public static void PrefMenuCfg(string fileName)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefMenuCfgW(fileName);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefMenuCfg");
            }
        }

        /// <summary>
        /// Sets the amount of movement to apply when objects are nudged horizontally or vertically.
        /// </summary>
        /// <param name="move">The distance to move by in drawing units.</param>
        /// <param name="shiftMove">The distance when the shift key is held in drawing units.</param>
        public static void PrefNudgeMoveBy(double move, double shiftMove)
        {
            MCad.CadClearErrors();
            // Both distances are set by one call, so changing only the normal step still needs the
            // current shift-key value passed alongside it.
            int ret = MCad.CadPrefNudgeMoveBy(move, shiftMove);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefNudgeMoveBy");
            }
        }

        /// <summary>
        /// Selects whether the mode when nudging is absolute or relative.
        /// </summary>
        /// <param name="mode">Whether the nudge is absolute or relative.</param>
        public static void PrefNudgeMoveMode(NudgeParam mode)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefNudgeMoveMode(mode);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefNudgeMoveMode");
            }
        }

        /// <summary>
        /// Sets the amount of movement to apply when objects are nudged horizontally or vertically, setting the amount of movement as a percentage of the view.
        /// </summary>
        /// <param name="move">The percentage of the view to move by.</param>
        /// <param name="shiftMove">The percentage of the view to move by, moved when the shift key is held.</param>
        public static void PrefNudgeMovePercent(double move, double shiftMove)
        {
            MCad.CadClearErrors();
            // As with PrefNudgeMoveBy, both percentages travel together. Neither is checked
            // against a 0 to 100 range here.
            int ret = MCad.CadPrefNudgeMovePercent(move, shiftMove);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefNudgeMovePercent");
            }
        }

        /// <summary>
        /// Sets the amount of rotation to apply when objects are nudged clockwise or anti-clockwise.
        /// </summary>
        /// <param name="ang">The rotation amount in degrees.</param>
        /// <param name="shiftAng">The rotation by when the shift key is held in degrees.</param>
        public static void PrefNudgeSwing(double ang, double shiftAng)
        {
            MCad.CadClearErrors();
            // Both angles are in degrees and are set together. Values beyond 360 or below zero are
            // not normalised here.
            int ret = MCad.CadPrefNudgeSwing(ang, shiftAng);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefNudgeSwing");
            }
        }

        /// <summary>
        /// Sets the amount of zoom to apply when objects are nudged in and out.
        /// </summary>
        /// <param name="zoom">The amount of zoom to apply.</param>
        /// <param name="shiftZoom">The amount of zoom to apply when the shift key is held.</param>
        public static void PrefNudgeZoom(double zoom, double shiftZoom)
        {
            MCad.CadClearErrors();
            // The normal and shift-key zoom amounts are set together and forwarded unchanged.
            int ret = MCad.CadPrefNudgeZoom(zoom, shiftZoom);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefNudgeZoom");
            }
        }

        /// <summary>
        /// Sets when to automatically name objects in the object assistant.
        /// </summary>
        /// <param name="applic">The new application setting.</param>
        public static void PrefObjAssistApplic(NameAssist applic)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefObjAssistApplic(applic);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefObjAssistApplic");
            }
        }

        /// <summary>
        /// Sets the configuration file to use when the object assistant generates object names.
        /// </summary>
        /// <param name="fileName">The new configuration file.</param>
        public static void PrefObjAssistCfg(string fileName)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefObjAssistCfgW(fileName);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefObjAssistCfg");
            }
        }

        /// <summary>
        /// Sets the preference whether to open wnd files as custom views, icons or to use custom views as defined in the file.
        /// </summary>
        /// <param name="openAsIcons"><c>True</c> to open custom views as icons, <c>False</c> to use the options previously defined when creating the custom views.</param>
        public static void PrefOpenAs(bool openAsIcons)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefOpenAs(openAsIcons);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefOpenAs");
            }
        }

        /// <summary>
        /// Obsolete.
        /// </summary>
        [Obsolete]
        public static void PrefPLOHatchSpacing(double spacing)
        {
            MCad.CadClearErrors();
            // Obsolete methods such as this one keep the same clear, call and check sequence, so
            // existing callers still get error reports.
            int ret = MCad.CadPrefPLOHatchSpacing(spacing);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefPLOHatchSpacing");
            }
        }

        /// <summary>
        /// Obsolete.
        /// </summary>
        [Obsolete]
        public static void PrefPLOPens(int nPens)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefPLOPens(nPens);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefPLOPens");
            }
        }

        /// <summary>
        /// Obsolete.
        /// </summary>
        [Obsolete]
        public static void PrefPLOSize(double width, double height)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefPLOSize(width, height);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefPLOSize");
            }
        }

        /// <summary>
        /// Sets the default project folder.
        /// </summary>
        /// <param name="directory">The project directory to set.</param>
        public static void PrefProjectDefault(string directory)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefProjectDefaultW(directory);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefProjectDefault");
            }
        }

        /// <summary>
        /// Sets the maximum memory available for caching raster images as a percentage of physical RAM.
        /// </summary>
        /// <param name="percentage">The percentage of physical RAM memory to use.</param>
        public static void PrefRasterCache(int percentage)
        {
            MCad.CadClearErrors();
            // percentage is not limited to 0 to 100 on this side. Whatever is passed reaches the
            // native call.
            int ret = MCad.CadPrefRasterCache(percentage);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefRasterCache");
            }
        }

        /// <summary>
        /// Selects whether image files should be optimised to best fit for colour.
        /// </summary>
        /// <param name="useOpt"><c>True</c> to optimise colours, <c>False</c> to not. This provides a faster system display but does not allow editing.</param>
        public static void PrefRasterOpt1(bool useOpt)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefRasterOpt1(useOpt);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefRasterOpt1");
            }
        }

        /// <summary>
        /// Selects whether image files should have the pan optimisation performed when enhancing the file.
        /// </summary>
        /// <param name="useOpt"><c>True</c> to enable panning optimisation, <c>False</c> to disable.</param>
        public static void PrefRasterOpt2(bool useOpt)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefRasterOpt2(useOpt);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefRasterOpt2");
            }
        }

        /// <summary>
        /// Removes a template from the list of templates when creating a new view.
        /// </summary>
        /// <param name="name">The name of the template to remove.</param>
        public static void PrefRemoveTemplate(string name)
        {
            MCad.CadClearErrors();
            // The name is passed as given. Removing a template that is not in the list is left to
            // the native call to report.
            int ret = MCad.CadPrefRemoveTemplateW(name);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefRemoveTemplate");
            }
        }
        /// <summary>
        /// Sets the conversion to perform when exporting a view.
        /// </summary>
        /// <param name="conversion">The type of conversion to perform.</param>
        public static void PrefRenderConversion(RenderConversion conversion)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefRenderConversion(conversion);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefRenderConversion");
            }
        }

        /// <summary>
        /// Sets the required size of the output when converting a view to a raster image.
        /// </summary>
        /// <param name="imgSize">The size of the final image.</param>
        /// <param name="fixAspect"><c>True</c> to fix the aspect ratio of the final image to that calculated based on the size, <c>False</c> to use the width and height you specify.</param>
        /// <param name="imgW">The desired width of the final image.</param>
        /// <param name="imgH">The desired height of the final image.</param>
        public static void PrefRenderImageSize(RenderSize imgSize, bool fixAspect, int imgW, int imgH)
        {
            MCad.CadClearErrors();
            // imgW and imgH are always passed, even when fixAspect is true, so callers must still
            // supply values for both.
            int ret = MCad.CadPrefRenderImageSize(imgSize, fixAspect, imgW, imgH);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefRenderImageSize");
            }
        }

        /// <summary>
        /// Sets the action of the right mouse button.
        /// </summary>
        /// <param name="rightBtn"></param>
        public static void PrefRightBtn(RightButton rightBtn)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefRightBtn(rightBtn);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefRightBtn");
            }
        }

        /// <summary>
        /// Sets the current colour used for highlighting.
        /// </summary>
        /// <param name="colour">The index of the colour to use.</param>
        public static void PrefSelectCol(int colour)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefSelectCol(colour);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefSelectCol");
            }
        }

        /// <summary>
        /// Configures the method used by MacroCAD for sensing the presence of a repeating name when creating or renaming a layer or object.
        /// </summary>
        /// <param name="sn_type">The type of object to set a prefernce for.</param>
        /// <param name="sn_value">The preference.</param>
        public static void PrefSetName(SetNameType sn_type, SetNameFacet sn_value)
        {
            MCad.CadClearErrors();
            // sn_type and sn_value are forwarded as a pair, so each call sets the duplicate-name
            // handling for one kind of item only.
            int ret = MCad.CadPrefSetName(sn_type, sn_value);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefSetName");
            }
        }
        
        /// <summary>
        /// Whether to show snap errors.
        /// </summary>
        /// <param name="show">Whether to show snap errors.</param>
        public static void PrefShowSnapErrors(bool show)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefShowSnapErrors(show);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefShowSnapErrors");
            }
        }

        /// <summary>
        /// Set whether text should display what is in the string as plain text, or as a string formula.
        /// </summary>
        /// <param name="show">Whether to show text as text or as string formula equivilents.</param>
        public static void PrefShowTextFormulas(bool show)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefShowTextFormulas(show);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefShowTextFormulas");
            }
        }

        /// <summary>
        /// Sets the display mode for inches when the view is in scale mode.
        /// </summary>
        /// <param name="show">The new display mode.</param>
        public static void PrefShowZeroInches(bool show)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefShowZeroInches(show);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefShowZeroInches");
            }
        }

        /// <summary>
        /// Sets the snap cycle key.
        /// </summary>
        /// <param name="key">The key to set as the snap cycle key.</param>
        public static void PrefSnapCycle(SnapCycle key)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefSnapCycle(key);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefSnapCycle");
            }
        }

        /// <summary>
        /// Configures whether MacroCAD should react to hidden line objects, and any snaps, nudges or pointers they have.
        /// </summary>
        /// <param name="respect"><c>True</c> to respect hidden line objects, <c>False</c> to ignore them.</param>
        public static void PrefSnapHiddenLine(bool respect)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefSnapHiddenLine(respect);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefSnapHiddenLine");
            }
        }

        /// <summary>
        /// Sets whether MacroCAD treats all objects as identical when hit, or provides a list of objects that have been hit.
        /// </summary>
        /// <param name="snapAsWord"><c>True</c> to treat all objects as identical, <c>False</c> to provide a list of hit objects.</param>
        public static void PrefSnapsAsWords(bool snapAsWord)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefSnapsAsWords(snapAsWord);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefSnapsAsWords");
            }
        }

        /// <summary>
        /// Sets whether attributes attached to primitives  are to be shown in a star pattern, or to be arrayed from the bottom left corner.
        /// </summary>
        /// <param name="showStarAttrib"><c>True</c> to show the attribute in a star pattern, <c>False</c> to show them arrayed from the bottom left corner.</param>
        public static void PrefStarAttrib(bool showStarAttrib)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefStarAttrib(showStarAttrib);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefStarAttrib");
            }
        }

        /// <summary>
        /// Sets the name of the prefered directory to search for *.man template files for new file generation.
        /// </summary>
        /// <param name="directory">The path and name of the directory containing the *.man template files.</param>
        public static void PrefTemplates(string directory)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefTemplatesW(directory);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefTemplates");
            }
        }

        /// <summary>
        /// Sets the prefered directory to search for .mgt and .dwt font files.
        /// </summary>
        /// <param name="txtDir">The path and name of the directory containing the .mgt and .dwt files.</param>
        public static void PrefTextDir(string txtDir)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefTextDirW(txtDir);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefTextDir");
            }
        }

        /// <summary>
        /// Sets the name of a non-standard file to view imported Tiff raster files from within MacroCAD.
        /// </summary>
        /// <param name="fileName">The path and name of the file to use to view Tiff files.</param>
        public static void PrefTiffEditor(string fileName)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefTiffEditorW(fileName);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefTiffEditor");
            }
        }

        /// <summary>
        /// Configures whether the ability to toggle between 2D and 3D within the view control bar is enabled.
        /// This allows the user to change the  visibility of the button that toggles between 2D and 3D.
        /// Display is available from the View   Options dialog box by selecting Toolbars and Screen Displays.
        /// </summary>
        public static void PrefViewC2D3D(bool setting)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefViewC2D3D(setting);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefViewC2D3D");
            }
        }

        /// <summary>
        /// Configures whether the ability to toggle between horizontal and vertical orientation within the view control panel is enabled.  
        /// This allows the user to change the visibility of the button that toggles between horizontal and vertical scrollbar orientation.
        /// Display is available from the View Options dialog box by selecting Toolbars and Screen Displays.
        /// </summary>
        public static void PrefViewC3dHoriz(bool setting)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefViewC3dHoriz(setting);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefViewC3dHoriz");
            }
        }

        /// <summary>
        /// Configures whether the toolbar shows the button to toggle between horizontal and vertical orientation.  
        /// To mimic the Screen Display command, vertical display indicates 3D is selected and horizontal indicates 2D is selected.  
        /// By default this setting is enabled. Pressing this button with a macro provides the functionality to toggle the view orientation.
        /// </summary>
        public static void PrefViewC3dVert(bool setting)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefViewC3dVert(setting);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefViewC3dVert");
            }
        }

        /// <summary>
        /// Configures whether the ‘view centre changed’ display option is available within the View Control Panel. 
        /// This allows the user to change the visibility of the Change View Centre display mode.
        /// Display is available from the View  Options dialog box by selecting Toolbars and Screen Displays.
        /// </summary>
        public static void PrefViewCChgCentre(bool setting)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefViewCChgCentre(setting);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefViewCChgCentre");
            }
        }

        /// <summary>
        /// Configures whether the ‘view expanded display’ option is available within the View Control panel. 
        /// This allows the user to change the visibility of the Expand Drawing Area button.
        /// Display is available from the View Options dialog box by selecting Toolbars and Screen Displays.
        /// </summary>
        public static void PrefViewCExpanded(bool setting)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefViewCExpanded(setting);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefViewCExpanded");
            }
        }

        /// <summary>
        /// Configures whether the ‘make new view’ display option is available within the View Control Panel.  
        /// This allows the user to change the visibility of the Create New Window button.
        /// Display is available from the View Options dialog box by selecting Toolbars and Screen Displays.        
        /// </summary>
        public static void PrefViewCNew(bool setting)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefViewCNew(setting);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefViewCNew");
            }
        }

        /// <summary>
        /// Configures whether certain view control buttons are present, or not, within the view control bar.
        /// Display is available from the View Options dialog box by selecting Toolbars and Screen Displays.
        /// </summary>
        /// <param name="buttonID">The button to show / hide.</param>
        /// <param name="buttonVisib">Whether the button will be visible or not.</param>
        public static void PrefViewControl(PrefViewControl buttonID, ButtonVis buttonVisib)
        {
            MCad.CadClearErrors();
            // Both the button and its visibility are enum values, forwarded unchanged. One call
            // changes one button only.
            int ret = MCad.CadPrefViewControl(buttonID, buttonVisib);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefViewControl");
            }
        }

        /// <summary>
        /// Configures the orientation of the view control buttons.  
        /// This allows the user to select horizontal or vertical orientation of buttons. 
        /// The Vertical setting only applies if the window is docked on either the left or right side of the application window.
        /// Display is available from the View Options dialog box by selecting Toolbars and Screen Displays.
        /// </summary>
        public static void PrefViewCOrient(ViewControlOrient setting)
        {
            MCad.CadClearErrors();
            // The orientation is stored as given. Per the summary, the vertical setting only takes
            // effect while the panel is docked on the left or right.
            int ret = MCad.CadPrefViewCOrient(setting);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefViewCOrient");
            }
        }

        /// <summary>
        /// Configures whether the ‘view previous’ display option is visible within the view control panel.  
        /// This allows the user to change the visibility of the Return to Previous View button.  
        /// Display is available from the View Options dialog box by selecting Toolbars and Screen Displays.
        /// </summary>
        public static void PrefViewCPrevious(bool setting)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefViewCPrevious(setting);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefViewCPrevious");
            }
        }

        /// <summary>
        /// Configures whether the ‘put view to back’ display option is visible within the view control panel.  
        /// This allows the user to change the visibility of the Put View to Back button.  
        /// Display is available from the View Options dialog box by selecting Toolbars and Screen Displays.
        /// </summary>
        public static void PrefViewCToBack(bool setting)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefViewCToBack(setting);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefViewCToBack");
            }
        }

        /// <summary>
        /// Configures whether the current zoom factor of the control panel is visible as a zoom percentage.  
        /// This allows the user to change the visibility of the Show View Zoom Level button.  
        /// Display is available from the View Options dialog box by selecting Toolbars and Screen Displays.
        /// </summary>
        public static void PrefViewCZoomBar(bool setting)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadPrefViewCZoomBar(setting);
            if (ret == MCad.MG_FALSE)
            {
                ApiErrorException("Cad.PrefViewCZoomBar");
            }
        }
    }
}
