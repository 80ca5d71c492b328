/*
 * Wraps native MicroGDS entry points, mostly reached through MCad, as static Cad methods. Every
 * method first calls MCad.CadClearErrors, then makes one native call or a loop of calls, compares
 * the result with a failure value, and converts what comes back into .NET types. Text results come
 * back in a StringBuilder whose Capacity is passed as its size; most text getters repeat the call
 * with a doubled buffer while the text reaches Capacity - 1 characters, but Import and Open make
 * one call with a fixed buffer. Some calls fail on 0 and others on -1, and the link, scan and
 * system-type calls send failure to ApiErrorExceptionIfAny instead of ApiErrorException. Integer
 * results are cast directly to enums such as GridStatus or HideMode, or turned into bools.
 */
using System;
using System.Text;

namespace Dravarel.MGDS
{
    /// <summary>
    /// Static methods on the Cad class are 100% equivalent to the methods on the MicroGDS macro language.
    /// </summary>
    public partial class Cad
    {
        /// <summary>
        /// Gets the warnings from the last opened file and clears the warning buffer.  
        /// </summary>
        public static string GetWarnings()
        {
            // CadClearErrors runs once, before the loop, unlike the other retrying methods here,
            // which call it at the start of every pass. A retried CadGetWarningsWF call therefore
            // runs without a second clear.
            MCad.CadClearErrors();
	        // The starting capacity is 1024 characters. The capacity, not the current length, is
	        // what the native call is told it may fill.
	        StringBuilder result_sb = new StringBuilder(1024);
	        int valid;
	        bool retry = false;
	        do
	        {
		        retry = false;
		        // CadGetWarningsWF is called unqualified rather than through MCad, so it is
		        // resolved as a member reachable from Cad. A zero result counts as failure.
		        valid = CadGetWarningsWF(result_sb, result_sb.Capacity);
		        if (valid == 0) 
			        ApiErrorException("Cad.GetWarnings");
		        // Text that fills the buffer to Capacity - 1 characters may have been cut short,
		        // so the capacity doubles and the call repeats. With 1024, a 1023-character result
		        // gives 1023 >= 1023, the capacity becomes 2048 and the next pass reads the whole
		        // text. A 400-character result ends the loop at once.
		        if (result_sb.Length >= (result_sb.Capacity - 1)) 
		        {
			        result_sb.Capacity *= 2;
			        retry = true;
		        }
	        } while (retry);
	        return result_sb.ToString();
        }


        public static string Import(string fileName, string formatOptions)
        {
            MCad.CadClearErrors();
            // A single fixed 65536-character buffer is used with no grow-and-retry loop, so a
            // longer result is never requested again with more room.
            StringBuilder result_sb = new StringBuilder(65536);
            // fileName and formatOptions go to the native call unchanged, and 0 is the only
            // failure value checked.
            int valid = CadImportWF(fileName, formatOptions, result_sb, result_sb.Capacity);
            if (valid == 0)
                ApiErrorException("Cad.Import");
            return result_sb.ToString();
        }


        public static string Open(string fileName, string formatOptions)
        {
            MCad.CadClearErrors();
	        // The buffer is sized by LONG_BUFSIZE. As in Import, there is one call and no retry,
	        // so the returned text is whatever fit in that capacity.
	        StringBuilder result_sb = new StringBuilder(LONG_BUFSIZE);
	        int valid = CadOpenWF(fileName, formatOptions, result_sb, result_sb.Capacity);
	        if (valid == 0) 
		        ApiErrorException("Cad.Open");
	        return result_sb.ToString();
        }
        
        public static int GetSetFacet()
        {
            MCad.CadClearErrors();
            int nFacets = MCad.CadGetSetFacet();
            // -1 is the failure value here, so 0 comes back to the caller as an ordinary facet
            // count.
            if (nFacets == -1)
                ApiErrorException("Cad.GetSetFacet");
            return nFacets;
        }


        public static GridStatus GetSetGrid(out double xgrid, out double ygrid)
        {
            MCad.CadClearErrors();
            // xgrid and ygrid are written by the native call. The status alone decides between
            // failure and success.
            int status = MCad.CadGetSetGrid(out xgrid, out ygrid);
            // Any status other than -1 is cast to GridStatus without checking that it names a
            // defined member.
            if (status == -1)
                ApiErrorException("Cad.GetSetGrid");
            return (GridStatus)status;
        }


        public static void GetSetGridEx(out double xgrid, out double ygrid, out string options)
        {
            // The options text starts with 1024 characters and grows by doubling.
            StringBuilder sb = new StringBuilder(1024);
            int valid;
            bool retry;
            do 
            {   
                // This flag works the opposite way to the one in GetWarnings. It is set true at
                // the start of each pass and set false only when the buffer filled, and the loop
                // repeats while it is false.
                retry = true;
                // The clear runs inside the loop, so every retry starts from a cleared error
                // state.
                MCad.CadClearErrors();
                // xgrid and ygrid are rewritten on every pass. After a retry they hold the values
                // from the last call, which is the one whose options text is returned.
                valid = MCad.CadGetSetGridExWF(out xgrid, out ygrid, sb, sb.Capacity);
                if (valid == 0)
                    ApiErrorException("Cad.GetSetGridEx");
                // With 1024 characters, a 1023-character options text doubles the buffer to 2048
                // and calls again. A shorter text leaves the flag true and ends the loop.
                if (sb.Length >= (sb.Capacity - 1))
                {
                    sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            options = sb.ToString();
        }


        public static void GetSetJust(out string just)
        {
            // The buffer starts at 128 characters. A justification text of 127 characters or more
            // doubles it to 256 and repeats the call.
            StringBuilder result_sb = new StringBuilder(128);
            int valid;
            bool retry;
            do
            {
                retry = true;
                MCad.CadClearErrors();
                valid = MCad.CadGetSetJustWF(result_sb, result_sb.Capacity);
                if (valid == 0)
                    ApiErrorException("Cad.GetSetJust");
                if (result_sb.Length >= (result_sb.Capacity - 1))
                {
                    result_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            just = result_sb.ToString();
        }


        /// <summary>
        /// Gets the current layer link, sets the current layer
        /// </summary>
        public static int GetSetLayLink()
        {
			MCad.CadClearErrors();
            // Unlike most getters here, the value is itself the result: a layer link, with -1 as
            // the failure value.
            int val = MCad.CadGetSetLayLink();
			// -1 goes to ApiErrorExceptionIfAny rather than ApiErrorException. If control comes
			// back, the -1 itself is returned, so a caller can receive it.
			if (val == -1)
                ApiErrorExceptionIfAny("Cad.GetSetLayLink");
			return val;
        }


        public static void GetSetLight(out string light)
        {
            // The buffer starts at 256 characters and doubles through the same inverted-flag loop
            // as GetSetGridEx.
            StringBuilder result_sb = new StringBuilder(256);
            int valid;
            bool retry; 
            do 
            {
                retry = true;
                MCad.CadClearErrors();
                valid = MCad.CadGetSetLightWF(result_sb, result_sb.Capacity);
                if (valid == 0)
                    ApiErrorException("Cad.GetSetLight");
                // At 256, a 255-character light text triggers another pass with 512. Anything
                // shorter ends the loop.
                if (result_sb.Length >= (result_sb.Capacity - 1))
                {
                    result_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            light = result_sb.ToString();
        }


        /// <summary>
        /// Gets the name of the current Line style, sets the current Line style
        /// </summary>
        public static void GetSetLineStyle(out string lstyle)
        {
            // The line style name starts with room for 256 characters.
            StringBuilder lstyle_sb = new StringBuilder(256);
            int valid;
            bool retry; 
            do 
            {
                retry = true;
                MCad.CadClearErrors();
                valid = MCad.CadGetSetLineStyleWF(lstyle_sb, lstyle_sb.Capacity);
                if (valid == 0)
                    ApiErrorException("Cad.GetSetLineStyle");
                // A name reaching 255 characters doubles the buffer to 512 and calls again, so
                // long names are not returned cut short.
                if (lstyle_sb.Length >= (lstyle_sb.Capacity - 1))
                {
                    lstyle_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            lstyle = lstyle_sb.ToString();
        }


        /// <summary>
        /// Gets the current material name, sets the current material
        /// </summary>
        public static void GetSetMaterial(out string material)
        {
            // The material name uses the same 256-character start and doubling retry as the line
            // style getter.
            StringBuilder matname_sb = new StringBuilder(256);
            int valid;
            bool retry;
            do 
            {
                retry = true;
                MCad.CadClearErrors();
                valid = MCad.CadGetSetMaterialWF(matname_sb, matname_sb.Capacity);
                if (valid == 0)
                    ApiErrorException("Cad.GetSetMaterial");
                // The loop ends only on a pass whose text is shorter than Capacity - 1.
                if (matname_sb.Length >= (matname_sb.Capacity - 1))
                {
                    matname_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            material = matname_sb.ToString();
        }


        /// <summary>
        /// Get the current object link, sets the current object
        /// </summary>
        public static int GetSetObjLink()
        {
			MCad.CadClearErrors();
            // The object link is the returned value, with -1 as the failure value.
            int val = MCad.CadGetSetObjLink();
			// -1 is handed to ApiErrorExceptionIfAny. If control returns, the -1 is passed back to
			// the caller unchanged.
			if (val == -1)
                ApiErrorExceptionIfAny("Cad.GetSetObjLink");
			return val;
        }


        public static int GetSetUnits(out string units)
        {
            StringBuilder result_sb = new StringBuilder(128);
            int valid;
            bool retry;
            do
            {
                retry = true;
                MCad.CadClearErrors();
                // The native result here is kept as a value, not used only as a success flag,
                // because the method returns it alongside the units text.
                valid = MCad.CadGetSetUnitsWF(result_sb, result_sb.Capacity);
                // Unlike the other text getters in this file, failure is -1 rather than 0, so a 0
                // result is treated as success. The numeric result of the final pass is what gets
                // returned.
                if (valid == -1)
                    ApiErrorException("Cad.GetSetUnits");
                // A units text of 127 characters or more at capacity 128 doubles the buffer. The
                // next pass also replaces valid, so the earlier number is dropped.
                if (result_sb.Length >= (result_sb.Capacity - 1))
                {
                    result_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            units = result_sb.ToString();
            return valid;
        }


    
        public static void GetSetWndAngle(out double wndAngle)
        {
            MCad.CadClearErrors();
            // 0 counts as failure. wndAngle holds whatever the native call wrote.
            int valid = MCad.CadGetSetWndAngle(out wndAngle);
            if (valid == 0)
                ApiErrorException("Cad.GetSetWndAngle");
        }


        public static void GetSetWndDefaultViewName(out string viewName)
        {
            // The default view name starts with room for 256 characters.
            StringBuilder result_sb = new StringBuilder(256);
            int valid;
            bool retry;
            do
            {
                retry = true;
                MCad.CadClearErrors();
                // Errors are cleared before each pass, so a failure on a retry is checked on its
                // own.
                valid = MCad.CadGetSetWndDefaultViewNameWF(result_sb, result_sb.Capacity);
                if (valid == 0)
                    ApiErrorException("Cad.GetSetWndDefaultViewName");
                if (result_sb.Length >= (result_sb.Capacity - 1))
                {
                    result_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            viewName = result_sb.ToString();
        }


        public static WndDimension GetSetWndDimension()
        {
            MCad.CadClearErrors();
            // -1 is the failure value. Other values are cast to WndDimension without a range
            // check.
            int dimension = MCad.CadGetSetWndDimension();
            if (dimension == -1)
                ApiErrorException("Cad.GetSetWndDimension");
            return (WndDimension)dimension;
        }


        /// <summary>
        /// Gets the window extent
        /// </summary>
        public static void GetSetWndExtent(out double xlo, out double ylo, out double xhi, out double yhi)
        {
            MCad.CadClearErrors();
            // All four extent values come from one native call, and 0 marks failure.
            int status = MCad.CadGetSetWndExtent(out xlo, out ylo, out xhi, out yhi);
            if (status == 0)
                ApiErrorException("Cad.GetSetWndExtent");
        }


        public static void GetSetWndEye(out Vector eyePos)
        {
            MCad.CadClearErrors();
            // A zero return is the only failure signal. eyePos is whatever the native call wrote.
            int valid = MCad.CadGetSetWndEye(out eyePos);
            if (valid == 0)
                ApiErrorException("Cad.GetSetWndEye");
        }


        public static int GetSetWndHandle()
        {
            MCad.CadClearErrors();
            // The handle comes back as an int. 0 counts as failure and any other value is returned
            // as the handle.
            int hwnd = MCad.CadGetSetWndHandle();
            if (hwnd == 0)
                ApiErrorException("Cad.GetSetWndHandle");
            return hwnd;
        }


        public static HideMode GetSetWndHide()
        {
            MCad.CadClearErrors();
            // -1 is the failure value. Every other result is cast straight to HideMode.
            int hideMode = MCad.CadGetSetWndHide();
            if (hideMode == -1)
                ApiErrorException("Cad.GetSetWndHide");
            return (HideMode)hideMode;
        }


        public static void GetSetWndLabel(out string wndLabel)
        {
            // The window label starts at 128 characters. A 127-character label forces one pass at
            // 256.
            StringBuilder result_sb = new StringBuilder(128);
            int valid;
            bool retry; 
            do 
            {
                retry = true;
                MCad.CadClearErrors();
                valid = MCad.CadGetSetWndLabelWF(result_sb, result_sb.Capacity);
                if (valid == 0)
                    ApiErrorException("Cad.GetSetWndLabel");
                if (result_sb.Length >= (result_sb.Capacity - 1))
                {
                    result_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            wndLabel = result_sb.ToString();
        }


        public static void GetSetWndLook(out Vector lookAt)
        {
            MCad.CadClearErrors();
            // A zero return marks failure. lookAt carries the vector written by the native call.
            int valid = MCad.CadGetSetWndLook(out lookAt);
            if (valid == 0)
                ApiErrorException("Cad.GetSetWndLook");
        }


        public static void GetSetWndName(out string wndName)
        {
            // The window name buffer starts at WIN_MAX_PATH characters and still doubles if the
            // name fills it.
            StringBuilder wndname_sb = new StringBuilder(WIN_MAX_PATH);
	        int valid;
            bool retry;
            do 
            {
                retry = true;
                MCad.CadClearErrors();
                valid = MCad.CadGetSetWndNameWF(wndname_sb, wndname_sb.Capacity);
                if (valid == 0)
                    ApiErrorException("Cad.GetSetWndName");
                if (wndname_sb.Length >= (wndname_sb.Capacity - 1))
                {
                    wndname_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            wndName = wndname_sb.ToString();
        }


        public static void GetSetWndPaper(string arg, out string value)
        {
            StringBuilder value_sb = new StringBuilder(1024);
            int valid;
            bool retry;
            do
            {
                retry = true;
                MCad.CadClearErrors();
                // arg is passed unchanged on every pass, so a retry asks for the same paper value
                // again with a larger buffer.
                valid = MCad.CadGetSetWndPaperWF(arg, value_sb, value_sb.Capacity);
                if (valid == 0)
                    ApiErrorException("Cad.GetSetWndPaper");
                if (value_sb.Length >= (value_sb.Capacity - 1))
                {
                    value_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            value = value_sb.ToString();
        }


        /// <summary>
        /// Gets the window's screen position
        /// </summary>
        public static void GetSetWndPos(out int left, out int top, out int right, out int bottom)
        {
            MCad.CadClearErrors();
            // The four screen coordinates come from one call, and a zero status marks failure.
            int status = MCad.CadGetSetWndPos(out left, out top, out right, out bottom);
            if (status == 0)
                ApiErrorException("Cad.GetSetWndPos");
        }


        /// <summary>
        /// Gets the number of previous views in the undo buffer
        /// </summary>
	    public static void GetSetWndPreviousViews(out int nViews, out int iPrev)
        {
            MCad.CadClearErrors();
            // Both counts are written by the same call. A zero return is the only failure tested.
            int valid = MCad.CadGetSetWndPreviousViews(out nViews, out iPrev);
            if (valid == 0)
                ApiErrorException("Cad.GetSetWndPreviousViews");
        }


        public static WndProjection GetSetWndProjection()
        {
            MCad.CadClearErrors();
            // -1 is the failure value. Other results are cast to WndProjection unchecked.
            int projection = MCad.CadGetSetWndProjection();
            if (projection == -1)
                ApiErrorException("Cad.GetSetWndProjection");
            return (WndProjection)projection;
        }


        public static Quality GetSetWndQuality()
        {
            MCad.CadClearErrors();
            // A -1 result is failure. Any other number becomes a Quality value through a direct
            // cast.
            int quality = MCad.CadGetSetWndQuality();
            if (quality == -1)
                ApiErrorException("Cad.GetSetWndQuality");
            return (Quality)quality;
        }


        public static bool GetSetWndShowIntersect()
        {
            MCad.CadClearErrors();
            int showIntersect = MCad.CadGetSetWndShowIntersect();
            // -1 is failure. After that, 0 becomes false and any other value, not only 1, becomes
            // true.
            if (showIntersect == -1)
                ApiErrorException("Cad.GetSetWndShowIntersect");
            return (showIntersect == 0 ? false : true);
        }
        
        
        public static SmoothFade GetSetWndShowSmooth()
        {
            MCad.CadClearErrors();
            // -1 is failure. The rest is cast to SmoothFade without validation.
            int showSmooth = MCad.CadGetSetWndShowSmooth();
            if (showSmooth == -1)
                ApiErrorException("Cad.GetSetWndShowSmooth");
            return (SmoothFade)showSmooth;
        }


        public static void GetSnapHit(int hitNumber, out Hit hit)
        {
            MCad.CadClearErrors();
            // hitNumber selects which snap hit the native call fills into hit, and 0 marks
            // failure.
            int valid = MCad.CadGetSnapHit(hitNumber, out hit);
            if (valid == 0)
                ApiErrorException("Cad.GetSnapHit");
        }


        public static void GetSnapPos(out Vector pos)
        {
            MCad.CadClearErrors();
            // A zero result is failure. pos receives the snap position from the native call.
            int valid = MCad.CadGetSnapPos(out pos);
            if (valid == 0)
                ApiErrorException("Cad.GetSnapPos");
        }


        [Obsolete]
        public static void GetStyleMapName(out string filename)
        {
            // The file name starts with room for WIN_MAX_PATH characters and grows by doubling if
            // it fills the buffer.
            StringBuilder filename_sb = new StringBuilder(WIN_MAX_PATH);
            int valid;
            bool retry;
            do 
            {
                retry = true;
                MCad.CadClearErrors();
                valid = MCad.CadGetStyleMapNameWF(filename_sb, filename_sb.Capacity);
                if (valid == 0)
                    ApiErrorException("Cad.GetStyleMapName");
                if (filename_sb.Length >= (filename_sb.Capacity - 1))
                {
                    filename_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            filename = filename_sb.ToString();
        }


        public static void GetStylePath(out string path)
        {
            // The style path uses the same WIN_MAX_PATH start and doubling retry as
            // GetStyleMapName.
            StringBuilder result_sb = new StringBuilder(WIN_MAX_PATH);
            int valid;
            bool retry;
            do 
            {
                retry = true;
                MCad.CadClearErrors();
                valid = MCad.CadGetStylePathWF(result_sb, result_sb.Capacity);
                if (valid == 0)
                    ApiErrorException("Cad.GetStylePath");
                if (result_sb.Length >= (result_sb.Capacity - 1))
                {
                    result_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            path = result_sb.ToString();
        }

        /// <summary>
        /// Tells whether the CAD is Standalone, MDE, or Host.  
        /// Also tells the CAD's majVer and minVer numbers.
        /// </summary>
        public static Sys GetSystemType(out int majVer, out int minVer)
        {
            MCad.CadClearErrors();
            // Here 0 is the failure value and is routed to ApiErrorExceptionIfAny. If control
            // comes back, that 0 is still cast to Sys and returned. majVer and minVer come from
            // the same call.
            int status = MCad.CadGetSystemType(out majVer, out minVer);
            if (status == 0)
                ApiErrorExceptionIfAny("Cad.GetSystemType");
            return (Sys)status;
        }


        public static void GetTitle(out string cadTitle)
        {
            // The title buffer starts at 1024 characters. A 1023-character title doubles it to
            // 2048 for one more pass.
            StringBuilder result_sb = new StringBuilder(1024);
            int valid;
            bool retry;
            do 
            {
                retry = true;
                MCad.CadClearErrors();
                valid = MCad.CadGetTitleWF(result_sb, result_sb.Capacity);
                if (valid == 0)
                    ApiErrorException("Cad.GetTitle");
                if (result_sb.Length >= (result_sb.Capacity - 1))
                {
                    result_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            cadTitle = result_sb.ToString();
        }


        public static ViewNudge GetViewNudgeMode()
        {
            MCad.CadClearErrors();
            // -1 is failure. Other results are cast to ViewNudge without a range check.
            int nudgeMode = MCad.CadGetViewNudgeMode();
            if (nudgeMode == -1)
                ApiErrorException("Cad.GetViewNudgeMode");
            return (ViewNudge)nudgeMode;
        }

        public static void GetViewPaperSize(out double width, out double height)
        {
            MCad.CadClearErrors();
            // width and height are written by one call, and a zero status means failure.
            int status = MCad.CadGetViewPaperSize(out width, out height);
            if (status == 0)
                ApiErrorException("Cad.GetViewPaperSize");
        }


        public static void GetXMLAttrstyle(out string defn, string name)
        {
            // The definition buffer starts at 1024 characters.
            StringBuilder defn_sb = new StringBuilder(1024);
            int valid;
            bool retry;
            do
            {
                retry = true;
                MCad.CadClearErrors();
                // name comes after the buffer and its capacity in the native argument order,
                // unlike GetSetWndPaper, which passes its argument first. The same name is sent
                // again on each retry.
                valid = MCad.CadGetXMLAttrstyleWF(defn_sb, defn_sb.Capacity, name);
                if (valid == 0)
                    ApiErrorException("Cad.GetXMLAttrstyle");
                if (defn_sb.Length >= (defn_sb.Capacity - 1))
                {
                    defn_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            defn = defn_sb.ToString();
        }


        public static void GetXMLCharstyle(out string defn, string name)
        {
            StringBuilder defn_sb = new StringBuilder(1024);
            int valid;
            bool retry;
            do
            {
                retry = true;
                MCad.CadClearErrors();
                // As in GetXMLAttrstyle, name is the last native argument and is resent unchanged
                // when the buffer grows.
                valid = MCad.CadGetXMLCharstyleWF(defn_sb, defn_sb.Capacity, name);
                if (valid == 0)
                    ApiErrorException("Cad.GetXMLCharstyle");
                if (defn_sb.Length >= (defn_sb.Capacity - 1))
                {
                    defn_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            defn = defn_sb.ToString();
        }


        public static void GetXMLCurProjection(out string xml)
        {
            // The XML text starts at 1024 characters. Longer XML is reached by doubling, for
            // example 1024, then 2048, then 4096.
            StringBuilder xml_sb = new StringBuilder(1024);
            int valid;
            bool retry;
            do 
            {
                retry = true;
                MCad.CadClearErrors();
                // Errors are cleared before every pass, so each retry is judged only on its own
                // zero or non-zero result.
                valid = MCad.CadGetXMLCurProjectionWF(xml_sb, xml_sb.Capacity);
                if (valid == 0)
                    ApiErrorException("Cad.GetXMLCurProjection");
                if (xml_sb.Length >= (xml_sb.Capacity - 1))
                {
                    xml_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            xml = xml_sb.ToString();
        }


        public static void GetXMLDoctype(out string doctype, string element)
        {
            StringBuilder doctype_sb = new StringBuilder(1024);
            int valid;
            bool retry;
            do
            {
                retry = true;
                MCad.CadClearErrors();
                // element follows the buffer arguments and is resent on each retry, so every pass
                // asks for the same doctype.
                valid = MCad.CadGetXMLDoctypeWF(doctype_sb, doctype_sb.Capacity, element);
                if (valid == 0)
                    ApiErrorException("Cad.GetXMLDoctype");
                if (doctype_sb.Length >= (doctype_sb.Capacity - 1))
                {
                    doctype_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            doctype = doctype_sb.ToString();
        }


        public static void GetXMLLightstyle(out string defn, string name)
        {
            StringBuilder defn_sb = new StringBuilder(1024);
            int valid;
            bool retry;
            do
            {
                retry = true;
                MCad.CadClearErrors();
                // The light style definition is fetched by name, with the same 1024-character
                // start and doubling as the other XML getters.
                valid = MCad.CadGetXMLLightstyleWF(defn_sb, defn_sb.Capacity, name);
                if (valid == 0)
                    ApiErrorException("Cad.GetXMLLightstyle");
                if (defn_sb.Length >= (defn_sb.Capacity - 1))
                {
                    defn_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            defn = defn_sb.ToString();
        }


        public static void GetXMLLinestyle(out string defn, string name)
        {
            StringBuilder defn_sb = new StringBuilder(1024);
            int valid;
            bool retry;
            do
            {
                retry = true;
                MCad.CadClearErrors();
                // The definition for name is requested again with the doubled buffer whenever the
                // previous text reached Capacity - 1.
                valid = MCad.CadGetXMLLinestyleWF(defn_sb, defn_sb.Capacity, name);
                if (valid == 0)
                    ApiErrorException("Cad.GetXMLLinestyle");
                if (defn_sb.Length >= (defn_sb.Capacity - 1))
                {
                    defn_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            defn = defn_sb.ToString();
        }


        public static void GetXMLMatstyle(out string defn, string name)
        {
            StringBuilder defn_sb = new StringBuilder(1024);
            int valid;
            bool retry;
            do
            {
                retry = true;
                MCad.CadClearErrors();
                // The material style XML uses the same argument order, with the buffer first and
                // then name.
                valid = MCad.CadGetXMLMatstyleWF(defn_sb, defn_sb.Capacity, name);
                if (valid == 0)
                    ApiErrorException("Cad.GetXMLMatstyle");
                if (defn_sb.Length >= (defn_sb.Capacity - 1))
                {
                    defn_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            defn = defn_sb.ToString();
        }


        public static void GetXMLSchema(out string defn, string name)
        {
            StringBuilder defn_sb = new StringBuilder(1024);
            int valid;
            bool retry;
            do
            {
                retry = true;
                MCad.CadClearErrors();
                // The schema text for name is read the same way. A zero return on any pass goes to
                // ApiErrorException.
                valid = MCad.CadGetXMLSchemaWF(defn_sb, defn_sb.Capacity, name);
                if (valid == 0)
                    ApiErrorException("Cad.GetXMLSchema");
                if (defn_sb.Length >= (defn_sb.Capacity - 1))
                {
                    defn_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            defn = defn_sb.ToString();
        }


        public static void GetZoomArea(out double left, out double top, out double right, out double bottom)
        {
            MCad.CadClearErrors();
            // The four area values come from one call, and 0 marks failure.
            int status = MCad.CadGetZoomArea(out left, out top, out right, out bottom);
            if (status == 0)
                ApiErrorException("Cad.GetZoomArea");
        }


        /// <summary>
        /// Hatches the current selected polygon
        /// </summary>
        public static void HatchSel(double spacing)
        {
            MCad.CadClearErrors();
            // spacing goes straight to the native hatch call, and 0 marks failure.
            int valid = MCad.CadHatchSel(spacing);
            if (valid == 0)
                ApiErrorException("Cad.HatchSel");
        }


        public static void ImportFile(string fileName, ConfirmFileImport prompt)
        {
            MCad.CadClearErrors();
            // prompt is passed through as the ConfirmFileImport value, and a zero return marks
            // failure.
            int valid = MCad.CadImportFileW(fileName, prompt);
            if (valid == 0)
                ApiErrorException("Cad.ImportFile");
        }

        
        public static void ImportThing(string fileName)
        {
            MCad.CadClearErrors();
            // One native call with the file name. 0 is the only failure value.
            int valid = MCad.CadImportThingW(fileName);
            if (valid == 0)
                ApiErrorException("Cad.ImportThing");
        }


        public static void InfoBarButton(InfoBar button, bool setting)
        {
            MCad.CadClearErrors();
            // The button and its bool setting pass straight to the native call, and 0 marks
            // failure.
            int valid = MCad.CadInfoBarButton(button, setting);
            if (valid == 0)
                ApiErrorException("Cad.InfoBarButton");
        }


        /// <summary>
        /// Inserts a command line macro function in the Add-Ins menu. 
        /// </summary>
        /// <param name="InsBefore">Name of the Add-ins item to insert before.  If empty, defaults to (blank line).</param>
        /// <param name="NewItem">Name of the new item to insert. </param>
        /// <param name="cmdline">The macro command line text.</param>
        public static void InsertMenuCommand(string InsBefore, string NewItem, string cmdline)
        {
            MCad.CadClearErrors();
            // All three strings go to the native call unchanged. Any defaulting of an empty
            // InsBefore happens on the native side.
            int valid = MCad.CadInsertMenuCommandW(InsBefore, NewItem, cmdline);
            if (valid == 0)
                ApiErrorException("Cad.InsertMenuCommand");
        }


    
        public static bool IsCurLayOwned()
        {
            MCad.CadClearErrors();
            // -1 is failure. 0 maps to false and every other value maps to true.
            int isOwned = MCad.CadIsCurLayOwned();
            if (isOwned == -1)
                ApiErrorException("Cad.IsCurLayOwned");
            return isOwned != 0;
        }
    
    
        public static bool IsCurLayTemp()
        {
            MCad.CadClearErrors();
            // The same mapping as IsCurLayOwned: -1 fails, 0 is false and any other value is true.
            int isTemp = MCad.CadIsCurLayTemp();
            if (isTemp == -1)
                ApiErrorException("Cad.IsCurLayTemp");
            return isTemp != 0;
        }
    
    
        public static ObjectSelected IsCurObjSelected()
        {
            MCad.CadClearErrors();
            // -1 is failure. Other results are cast to ObjectSelected, so values outside its
            // members pass through.
            int isSelected = MCad.CadIsCurObjSelected();
            if (isSelected == -1)
                ApiErrorException("Cad.IsCurObjSelected");
            return (ObjectSelected)isSelected;
        }


        public static bool IsCurPriMirrored()
        {
            MCad.CadClearErrors();
            int result = MCad.CadIsCurPriMirrored();
            // Here 0 is the failure value, so success is signalled by other codes. Only 1 maps to
            // true, and any other non-zero result, such as 2, gives false without an error.
            if (result == 0)
            {
                ApiErrorException("Cad.IsCurPriMirrored");
            }
            return (result == 1);
        }
    
    
        public static Primitive IsCurPrimReadonly()
        {
            MCad.CadClearErrors();
            // -1 is failure. The remaining result is cast to Primitive even though the name reads
            // like a yes/no question.
            int isReadonly = MCad.CadIsCurPrimReadonly();
            if (isReadonly == -1)
                ApiErrorException("Cad.IsCurPrimReadonly");
            return (Primitive)isReadonly;
        }
    
    
        public static bool IsCurPriSelected()
        {
            MCad.CadClearErrors();
            // -1 is failure. 0 gives false and any other value gives true.
            int isSelected = MCad.CadIsCurPriSelected();
            if (isSelected == -1)
                ApiErrorException("Cad.IsCurPriSelected");
            return isSelected != 0;
        }
    
    
        [Obsolete]
        public static bool IsEntityTableLoaded()
        {
            MCad.CadClearErrors();
            int tableLoaded = MCad.CadIsEntityTableLoaded();
            // 0 marks failure, and the table counts as loaded only when the result is exactly 2. A
            // result of 1 therefore returns false.
            if (tableLoaded == 0)
                ApiErrorException("Cad.IsEntityTableLoaded");
            return tableLoaded == 2;
        }


        public static bool IsObjectIncluded(string objname, string inclusionlist)
        {
            MCad.CadClearErrors();
            // -1 is failure. 0 means not included and any other value means included.
            int isIncluded = MCad.CadIsObjectIncludedW(objname, inclusionlist);
            if (isIncluded == -1)
				ApiErrorException("Cad.IsObjectIncluded");
            return isIncluded != 0;
        }
    
    
        [Obsolete]
        public static bool IsStyleTableLoaded()
        {
            MCad.CadClearErrors();
            // As in IsEntityTableLoaded, 0 is failure and only a result of exactly 2 returns true.
            int tableLoaded = MCad.CadIsStyleTableLoaded();
            if (tableLoaded == 0)
                ApiErrorException("Cad.IsStyleTableLoaded");
            return tableLoaded == 2;
        }

        
        public static void KillInteractiveCmd()
        {
            MCad.CadClearErrors();
            // A zero return marks failure, and nothing else is read back.
            int valid = MCad.CadKillInteractiveCmd();
            if (valid == 0)
                ApiErrorException("Cad.KillInteractiveCmd");
        }


        public static void LayerPathFromLink(int llink, out string layPath)
        {
            // The layer path starts with room for 1024 characters.
            StringBuilder path_sb = new StringBuilder(1024);
            int valid;
            bool retry;
            do 
            {
                retry = true;
                MCad.CadClearErrors();
                // llink is resent unchanged on each pass, so a retry fetches the same layer's path
                // with a larger buffer.
                valid = MCad.CadLayerPathFromLinkWF(llink, path_sb, path_sb.Capacity);  
                if (valid == 0)
                    ApiErrorException("Cad.LayerPathFromLink");
                if (path_sb.Length >= (path_sb.Capacity - 1))
                {
                    path_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            layPath = path_sb.ToString(); 
        }


        public static int LayerLinkFromPath(string layPath)
        {
            MCad.CadClearErrors();
            // -1 marks failure. Any other value, including 0, is returned as the link.
            int llink = MCad.CadLayerLinkFromPathW(layPath);
            if (llink == -1)
                ApiErrorException("Cad.LayerLinkFromPath");
            return llink;
        }


        public static bool LayerNext(out string layername, out int llink)
        {
            // The layer name starts at 256 characters.
            StringBuilder path_sb = new StringBuilder(256);
            int valid; 
            bool retry;
            do
            {
                retry = true;
                MCad.CadClearErrors();
                // llink is an out argument of the native call and is rewritten on every pass.
                // After a retry it holds the value from the final call.
                valid = MCad.CadLayerNextWF(path_sb, path_sb.Capacity, out llink);
                // A zero result goes to ApiErrorExceptionIfAny rather than ApiErrorException. If
                // control returns, the buffer check still runs and the method reports false.
                if (valid == 0)
                    ApiErrorExceptionIfAny("Cad.LayerNext");
                if (path_sb.Length >= (path_sb.Capacity - 1))
                {
                    path_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            layername = path_sb.ToString();
            // The bool result is whether the last native call returned non-zero.
            return valid != 0;
        }


        public static bool LayerScanStart(string scanWild, out string layername, out int llink)
        {
            // The buffer starts at 256 characters, as in LayerNext.
            StringBuilder path_sb = new StringBuilder(256);
            int valid; 
            bool retry;
            do
            {
                retry = true;
                MCad.CadClearErrors();
                // A retry calls the start function again with the same scanWild, so the larger
                // buffer is filled by a fresh start call rather than by the next item.
                valid = MCad.CadLayerScanStartWF(scanWild, path_sb, path_sb.Capacity, out llink);
                // A zero result is passed to ApiErrorExceptionIfAny. If control returns, the
                // method ends with false.
                if (valid == 0)
                    ApiErrorExceptionIfAny("Cad.LayerScanStart");
                if (path_sb.Length >= (path_sb.Capacity - 1))
                {
                    path_sb.Capacity *= 2;
                    retry = false;
                }
            } while (!retry);
            layername = path_sb.ToString();
            return valid != 0;
        }


        public static void LinesFromCurPhoto()
        {
            MCad.CadClearErrors();
            // One native call with no arguments. 0 marks failure.
            int valid = MCad.CadLinesFromCurPhoto();
            if (valid == 0)
                ApiErrorException("Cad.LinesFromCurPhoto");
        }


        public static void LinesFromCurText()
        {
            MCad.CadClearErrors();
            // Same pattern as LinesFromCurPhoto: clear, call, then treat 0 as failure.
            int valid = MCad.CadLinesFromCurText();
            if (valid == 0)
                ApiErrorException("Cad.LinesFromCurText");
        }


        public static void LineTo(Vector pos)
        {
            MCad.CadClearErrors();
            // pos is this method's own parameter, passed on by ref because the native signature
            // takes a reference. 0 marks failure.
            int valid = MCad.CadLineTo(ref pos);
            if (valid == 0)
                ApiErrorException("Cad.LineTo");
        }
    
    
        [Obsolete]
        public static void LoadEntityTable(string filename)
        {
            MCad.CadClearErrors();
            // The file name goes straight to the native loader, and 0 marks failure.
            int valid = MCad.CadLoadEntityTableW(filename);
            if (valid == 0)
                ApiErrorException("Cad.LoadEntityTable");
        }


        public static void LoadFormatFile(string filename)
        {
            MCad.CadClearErrors();
            // A zero return marks failure. The format file name is passed unchanged.
            int valid = MCad.CadLoadFormatFileW(filename);
            if (valid == 0)
                ApiErrorException("Cad.LoadFormatFile");
        }


        public static void LoadMenu(string filename, string section)
        {
            MCad.CadClearErrors();
            // filename and section are both passed unchanged, and 0 marks failure.
            int valid = MCad.CadLoadMenuW(filename, section);
            if (valid == 0)
                ApiErrorException("Cad.LoadMenu");
        }

    
        [Obsolete]
        public static void LoadStyleTable(string filename)
        {
            MCad.CadClearErrors();
            // One native call with the file name, with 0 treated as failure.
            int valid = MCad.CadLoadStyleTableW(filename);
            if (valid == 0)
                ApiErrorException("Cad.LoadStyleTable");
        }


        public static void LocateHit(ref Vector pos, string hitcode, bool editflag)
        {
            MCad.CadClearErrors();
            // pos is the caller's own ref parameter passed straight through, so anything the
            // native call writes into it reaches the caller. hitcode and editflag pass unchanged.
            int valid = MCad.CadLocateHitW(ref pos, hitcode, editflag);
            if (valid == 0)
                ApiErrorException("Cad.LocateHit");
        }


        public static void MaterialSubs(MatSubs matSubs)
        {
            MCad.CadClearErrors();
            // matSubs is passed as is, and a zero return means failure.
            int valid = MCad.CadMaterialSubs(matSubs);
            if (valid == 0)
                ApiErrorException("Cad.MaterialSubs");
        }
    
    
        public static void MnemDefDel(string mnem)
        {
            MCad.CadClearErrors();
            // A zero return marks failure when deleting the mnemonic definition.
            int valid = MCad.CadMnemDefDelW(mnem);
            if (valid == 0)
                ApiErrorException("Cad.MnemDefDel");
        }
    
    
        public static void MnemDefLV(string mnem, AttributeType attType, int maxNumList, int min, int max, string prompt, string wordlist)
        {
            MCad.CadClearErrors();
            // All seven arguments go to the native call in the same order they arrive. 0 is the
            // only failure value.
            int valid = MCad.CadMnemDefLVW(mnem, attType, maxNumList, min, max, prompt, wordlist);
            if (valid == 0)
                ApiErrorException("Cad.MnemDefLV");
        }
    
    
        public static void MoveTo(Vector pos)
        {
            MCad.CadClearErrors();
            // As in LineTo, the by-value pos parameter is passed by ref to match the native
            // signature.
            int valid = MCad.CadMoveTo(ref pos);
            if (valid == 0)
                ApiErrorException("Cad.MoveTo");
        }
    
    
        public static void NameSetWnd(string newname)
        {
            MCad.CadClearErrors();
            // newname is passed unchanged, and 0 marks failure.
            int valid = MCad.CadNameSetWndW(newname);
            if (valid == 0)
                ApiErrorException("Cad.NameSetWnd");
        }


        public static void ObjectAxes(ref Axes axes)
        {
            MCad.CadClearErrors();
            // axes is the caller's ref parameter passed straight through, so changes made by the
            // native call reach the caller.
            int valid = MCad.CadObjectAxes(ref axes);
            if (valid == 0)
                ApiErrorException("Cad.ObjectAxes");
        }
    
    
        public static void ObjectGet(int llink, int olink, bool copy)
        {
            MCad.CadClearErrors();
            // llink, olink and the copy flag pass unchanged, and 0 marks failure.
            int valid = MCad.CadObjectGet(llink, olink, copy);
            if (valid == 0)
                ApiErrorException("Cad.ObjectGet");
        }
    
    
        public static void ObjectList()
        {
            MCad.CadClearErrors();
            // One call with no arguments. A zero return is failure.
            int valid = MCad.CadObjectList();
            if (valid == 0)
                ApiErrorException("Cad.ObjectList");
        }


        public static bool ObjectNext()
        {
            MCad.CadClearErrors();
            // A 0 result goes to ApiErrorExceptionIfAny. If control returns, false is returned, so
            // callers can loop while the result is true.
            int valid = MCad.CadObjectNext();
            if (valid == 0)
                ApiErrorExceptionIfAny("Cad.ObjectNext");
            return valid != 0;
        }


        public static bool ObjectScan(string scanEH)
        {
            MCad.CadClearErrors();
            // scanEH is passed unchanged. A zero result goes to ApiErrorExceptionIfAny and becomes
            // false if control returns.
            int valid = MCad.CadObjectScanW(scanEH);
            if (valid == 0)
                ApiErrorExceptionIfAny("Cad.ObjectScan");
            return valid != 0;
        }


        public static bool ObjectScanArea(string scanEH, string wild, double left, double top, double right, double bottom)
        {
            MCad.CadClearErrors();
            // The area bounds pass in left, top, right, bottom order, and a zero result is handled
            // as in ObjectScan.
            int valid = MCad.CadObjectScanAreaW(scanEH, wild, left, top, right, bottom);
            if (valid == 0)
                ApiErrorExceptionIfAny("Cad.ObjectScanArea");
            return valid != 0;
        }


        public static bool ObjectScanLayer(int llink, string scanE, string wild, ScanMode extentType, Vector lo, Vector hi)
        {
            MCad.CadClearErrors();
            // lo and hi are this method's own copies, passed by ref to match the native signature.
            // A zero result goes to ApiErrorExceptionIfAny and yields false.
            int valid = MCad.CadObjectScanLayerW(llink, scanE, wild, extentType, ref lo, ref hi);
            if (valid == 0)
                ApiErrorExceptionIfAny("Cad.ObjectScanLayer");
            return valid != 0;
        }


        public static bool ObjectScanPoly(ScanPoly scan, string scanEH, string wild)
        {
            MCad.CadClearErrors();
            // scan, scanEH and wild pass through unchanged. Zero is routed to
            // ApiErrorExceptionIfAny and returned as false.
            int valid = MCad.CadObjectScanPolyW(scan, scanEH, wild);
            if (valid == 0)
                ApiErrorExceptionIfAny("Cad.ObjectScanPoly");
            return valid != 0;
        }


        public static bool ObjectScanPrimPoly(ScanPoly scan, string scanEH, string wild, int llink, int olink, int plink)
        {
            MCad.CadClearErrors();
            // The layer, object and primitive links identify what the polygon scan refers to, and
            // zero is handled as in the other scans.
            int valid = MCad.CadObjectScanPrimPolyW(scan, scanEH, wild, llink, olink, plink);
            if (valid == 0)
                ApiErrorExceptionIfAny("Cad.ObjectScanPrimPoly");
            return valid != 0;
        }


        public static bool ObjectScanVolume(string scanEH, string wild, Vector pt1, Vector pt2)
        {
            MCad.CadClearErrors();
            // pt1 and pt2 are local copies passed by ref, and a zero result becomes false after
            // ApiErrorExceptionIfAny.
            int valid = MCad.CadObjectScanVolumeW(scanEH, wild, ref pt1, ref pt2);
            if (valid == 0)
                ApiErrorExceptionIfAny("Cad.ObjectScanVolume");
            return valid != 0;
        }


        public static void OpenBifInLayer(string fileName, int llink, bool replaceFlag)
        {
            MCad.CadClearErrors();
            // fileName, llink and replaceFlag pass unchanged, and 0 marks failure.
            int valid = MCad.CadOpenBifInLayerW(fileName, llink, replaceFlag);
            if (valid == 0)
                ApiErrorException("Cad.OpenBifInLayer");
        }

        
        public static void OpenFile(string fileName)
        {
            MCad.CadClearErrors();
            // Unlike Open, no options or result buffer are involved: one call with the file name,
            // with 0 as failure.
            int valid = MCad.CadOpenFileW(fileName);
            if (valid == 0)
                ApiErrorException("Cad.OpenFile");
        }


    } // class Cad
} // namespace Dravarel.MGDS
