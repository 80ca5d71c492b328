using System;
using System.Text;
using System.Drawing;

namespace Dravarel.MGDS
{
    public partial class Cad
    {
        /// <summary>Get the quantity of primitives selected</summary>
        /// <returns>The number of primitives selected or 0-if there are no selected primitives.</returns>
        public static Int32 GetNumSelPrim()
        {
            // Every wrapper clears the native error state first, so an error left behind by an
            // earlier call is not reported as this call's failure.
            MCad.CadClearErrors();
            int nPrims = MCad.CadGetNumSelPrim();
            // -1 marks failure, and 0 is an ordinary empty selection that is returned as is.
            if (nPrims == -1)
            {
                ApiErrorException("Cad.GetNumSelPrim");
            }

            return nPrims;
        }

        /// <summary>
        /// Get the number of snap hits. 
        /// This is the total number of snap points on objects, not the number of objects that are snap hits
        /// </summary>
        /// <returns>The number of snap hits.</returns>
        public static Int32 GetNumSnapHits()
        {
            MCad.CadClearErrors();
            int snapHits = MCad.CadGetNumSnapHits();
            // Zero is both a valid count and the value that comes back on failure. So zero is
            // reported as an error only if the native layer has recorded one. The clear just
            // before the call makes sure an older error is not blamed on this call.
            if (snapHits == 0)
            {
                ApiErrorExceptionIfAny("Cad.GetNumSnapHits");
            }

            return snapHits;
        }

        /// <summary>Get the number of each of the design styles</summary>
        /// <param name="nAtt">Number of attribute styles.</param>
        /// <param name="nChar">Number of character styles.</param>
        /// <param name="nLine">Number of line styles.</param>
        /// <param name="nLight">Number of lights.</param>
        /// <param name="nMat">Number of materials.</param>
        public static void GetNumStyles(out int nAtt, out int nChar, out int nLine, out int nLight, out int nMat)
        {
            MCad.CadClearErrors();
            // For calls that only fill out parameters, 0 is the failure value. This differs from
            // the counters, where 0 is a valid result and -1 marks failure.
            int status = MCad.CadGetNumStyles(out nAtt, out nChar, out nLine, out nLight, out nMat);
            if (status == 0)
            {
                ApiErrorException("Cad.GetNumStyles");
            }
        }

        /// <summary>Returns the orientation of the nominated object.</summary>
        /// <param name="axes">A structure containing definitions of the orientation of an object.</param>
        public static void GetObjectAxes(out Axes axes)
        {
            MCad.CadClearErrors();
            // Here 0 means failure. On success axes holds what the native call wrote.
            int boolStat = MCad.CadGetObjectAxes(out axes);
            if (boolStat == 0)
            {
                ApiErrorException("Cad.GetObjectAxes");
            }
        }

        /// <summary>Get the quantity of objects whose name matches the supplied wildcard.</summary>
        /// <param name="wildcard">A string which defines a search pattern, for objects of interest (e.g. "*").</param>
        /// <returns>The quantity of objects found to match the wildcard, or 0 if none match.</returns>
        public static Int32 GetObjectCount(String wildcard)
        {
            MCad.CadClearErrors();
            int numObs = MCad.CadGetObjectCountW(wildcard);
            // 0 is a valid answer meaning nothing matched, so only -1 is reported.
            if (numObs == -1)
            {
                ApiErrorException("Cad.GetObjectCount");
            }

            return numObs;
        }

        /// <summary>Get the number of designed objects that match the wildcard within a rectilinear area.</summary>
        /// <param name="scanEH">The scan entity handling (see EHMode), or null.</param>
        /// <param name="wildcard">A string which defines a search pattern, for objects of interest (e.g. "*").</param>
        /// <param name="left">Left boundary of the sensor.</param>
        /// <param name="top">Top boundary of the sensor.</param>
        /// <param name="right">Right boundary of the sensor.</param>
        /// <param name="bottom">Bottom boundary of the sensor.</param>
        /// <returns>The number of matching objects whose extent falls within or partially within the specified area.</returns>
        public static Int32 GetObjectCountArea(String scanEH, String wildcard,
            double left, double top, double right, double bottom)
        {
            MCad.CadClearErrors();
            // scanEH may be null and is passed through unchanged. The four bounds also go through
            // as given, in left, top, right, bottom order, which matches the native parameter
            // order.
            int numObs = MCad.CadGetObjectCountAreaW(scanEH, wildcard,
                left, top, right, bottom);
            if (numObs == -1)
            {
                ApiErrorException("Cad.GetObjectCountArea");
            }

            return numObs;
        }

        /// <summary>
        /// Count the objects within, or partially within a polygon sensor, with matching wildcard.
        /// </summary>
        /// <param name="scan">The scan polygon structure.</param>
        /// <param name="scanEH">The scan entity handling (see EHMode), or null.</param>
        /// <param name="wildcard">A string which defines a search pattern, for objects of interest (e.g. "*").</param>
        /// <returns>Number of objects found, or 0</returns>
        public static Int32 GetObjectCountPoly(ScanPoly scan, String scanEH, String wildcard)
        {
            MCad.CadClearErrors();
            // -1 marks failure, and 0 only means no object matched.
            int numObjects = MCad.CadGetObjectCountPolyW(scan, scanEH, wildcard);
            if (numObjects == -1)
            {
                ApiErrorException("Cad.GetObjectCountPoly");
            }

            return numObjects;
        }

        /// <summary>
        /// Count the objects and link combinations within, or partially within, a polygon sensor.
        /// </summary>
        /// <param name="scan">The scan polygon structure.</param>
        /// <param name="scanEH">The scan entity handling (see EHMode), or null.</param>
        /// <param name="wildcard">A string which defines a search pattern, for objects of interest (e.g. "*").</param>
        /// <param name="llink">Linear style component of the link, or 0 if not used.</param>
        /// <param name="olink">Object style component of the link, or 0 if not used.</param>
        /// <param name="plink">Primitive style component of the link, or 0 if not used.</param>
        /// <returns>Number of matching objects, or 0.</returns>
        public static Int32 GetObjectCountPrimPoly(ScanPoly scan, String scanEH, String wildcard, int llink, int olink, int plink)
        {
            MCad.CadClearErrors();
            // A link component of 0 goes through unchanged. According to the parameter notes, 0
            // means that component is not used.
            int numObjects = MCad.CadGetObjectCountPrimPolyW(scan, scanEH, wildcard, llink, olink, plink);
            if (numObjects == -1)
            {
                ApiErrorException("Cad.GetObjectCountPrimPoly");
            }

            return numObjects;
        }
        /// <summary>
        /// Count the objects within, or partially within a volume sensor.
        /// </summary>
        /// <param name="scanEH">The scan entity handling (see EHMode), or null.</param>
        /// <param name="wildcard">A string which defines a search pattern, for objects of interest (e.g. "*").</param>
        /// <param name="pt1">One corner of a point pair that defines a rectilinear area as the sensor.</param>
        /// <param name="pt2">The opposite corner in the point pair.</param>
        /// <returns>A value that represents the number of objects matching the wildcard found within the area, or 0 if none match.</returns>
        public static Int32 GetObjectCountVolume(String scanEH, String wildcard, Vector pt1, Vector pt2)
        {
            MCad.CadClearErrors();
            // The corners are by-value copies, so passing them by ref cannot alter the caller's
            // Vectors.
            int numObs = MCad.CadGetObjectCountVolumeW(scanEH, wildcard, ref pt1, ref pt2);
            if (numObs == -1)
            {
                ApiErrorException("Cad.GetObjectCountVolume");
            }

            return numObs;
        }

        /// <summary>
        /// Get a list of objects and link combinations whose names match the wildcard
        /// </summary>
        /// <param name="linkArray">Preallocated array of at least maxLinks size</param>
        /// <param name="wildcard">Wildcard to match for</param>
        /// <param name="maxLinks">Maximum quantity of links to get. Corresponds to array size</param>
        /// <returns>Total quantity of pairs that matched the wildcard, regardless of the array length.</returns>
        unsafe public static Int32 GetObjectLinks(int[] linkArray, String wildcard, int maxLinks)
        {
            // The size check runs before pinning because the native side is told it may write
            // maxLinks entries and is given no array length of its own. A null linkArray fails on
            // Length here, before any native call.
            if (linkArray.Length < maxLinks)
            {
                ApiArraySizeError("Cad.GetObjectLinks", "linkArray");
            }

            MCad.CadClearErrors();
            int numObjects;
            // Pinning stops the garbage collector from moving the array while native code writes
            // through the pointer. The pointer is valid only inside this block, so the native call
            // must stay within it.
            fixed (int* pLinkArray = linkArray)
            {
                numObjects = MCad.CadGetObjectLinksW(pLinkArray, wildcard, maxLinks);
            }
            // The count is returned without being clamped to maxLinks. Callers should not index
            // linkArray beyond maxLinks just because the count is larger.
            if (numObjects == -1)
            {
                    ApiErrorException("Cad.GetObjectLinks");
            }

            return numObjects;
        }

        /// <summary>
        /// Get a list of objects and link pairs whose names match the wildcard contained, or partially contained within a rectilinear area.
        /// </summary>
        /// <param name="linkArray">Preallocated array of at least maxLinks size</param>
        /// <param name="scanEH">The scan entity handling (see EHMode), or null.</param>
        /// <param name="wildcard">Wildcard to match for</param>
        /// <param name="maxLinks">Maximum quantity of links to get. Corresponds to array size</param>
        /// <param name="left">Left boundary of the sensor.</param>
        /// <param name="top">Top boundary of the sensor.</param>
        /// <param name="right">Right boundary of the sensor.</param>
        /// <param name="bottom">Bottom boundary of the sensor.</param>
        /// <returns>Total quantity of pairs that matched the wildcard, regardless of the array length.</returns>
        unsafe public static Int32 GetObjectLinksArea(int[] linkArray, String scanEH, String wildcard, int maxLinks,
            double left, double top, double right, double bottom)
        {
            // The native call gets maxLinks as its limit and no array length, so the array must
            // already be at least that long.
            if (linkArray.Length < maxLinks)
            {
                ApiArraySizeError("Cad.GetObjectLinksArea", "linkArray");
            }

            MCad.CadClearErrors();
            int numObjects;
            // The array stays pinned only for the duration of the native call. The result is
            // checked after the block so the pinned span stays short.
            fixed (int* pLinkArray = linkArray)
            {
                numObjects = MCad.CadGetObjectLinksAreaW(pLinkArray, scanEH, wildcard, maxLinks,
                    left, top, right, bottom);
            }
            if (numObjects == -1)
            {
               ApiErrorException("Cad.GetObjectLinksArea");
            }

            // This count is not clamped to maxLinks either.
            return numObjects;
        }

        /// <summary>
        /// Get a list of objects and link combinations whose names match the wildcard within, or partially within, a polygon sensor.
        /// </summary>
        /// <param name="linkArray">Preallocated array of at least maxLinks size</param>
        /// <param name="scan">The scan polygon structure.</param>
        /// <param name="scanEH">The scan entity handling (see EHMode), or null.</param>
        /// <param name="wildcard">Wildcard to match for</param>
        /// <param name="maxLinks">Maximum quantity of links to get. Corresponds to array size</param>
        /// <returns>Total quantity of matching objects that were found</returns>
        unsafe public static Int32 GetObjectLinksPoly(int[] linkArray, ScanPoly scan, String scanEH, String wildcard, int maxLinks)
        {
            // The native side relies on maxLinks as its limit, so a shorter array is rejected
            // before pinning.
            if (linkArray.Length < maxLinks)
            {
                ApiArraySizeError("Cad.GetObjectLinksPoly", "linkArray");
            }

            MCad.CadClearErrors();
            int numObjects;
            fixed (int* pLinkArray = linkArray)
            {
                numObjects = MCad.CadGetObjectLinksPolyW(pLinkArray, scan, scanEH, wildcard, maxLinks);
            }
            if (numObjects == -1)
            {
               ApiErrorException("Cad.GetObjectLinksPoly");
            }

            // This count is returned unclamped.
            return numObjects;
        }

        /// <summary>
        /// Get a list of objects and link combinations whose names match the wildcard within, or partially within, polygon.
        /// </summary>
        /// <param name="linkArray">Preallocated array of at least maxLinks size</param>
        /// <param name="scan">The scan polygon structure.</param>
        /// <param name="scanEH">The scan entity handling (see EHMode), or null.</param>
        /// <param name="wildcard">Wildcard to match for</param>
        /// <param name="maxLinks">Maximum quantity of links to get. Corresponds to array size</param>
        /// <param name="llink">>Linear Style part of the link to find. Use "0" to include all objects. Any other wildcard may be used to add extra restrictions.</param>
        /// <param name="olink">Object Style part of the link to find. Use "0" to include all objects. Any other wildcard may be used to add extra restrictions.</param>
        /// <param name="plink">Primitive Style part of the link to find. Use "0" to include all objects. Any other wildcard may be used to add extra restrictions.</param>
        /// <returns>Total quantity of matching objects that were found</returns> 
        unsafe public static Int32 GetObjectLinksPrimPoly(int[] linkArray, ScanPoly scan, String scanEH, String wildcard, int maxLinks, int llink, int olink, int plink)
        {
            // As in the other link getters, the array must hold at least maxLinks entries before
            // the native side writes through it.
            if (linkArray.Length < maxLinks)
            {
                ApiArraySizeError("Cad.GetObjectLinksPrimPoly", "linkArray");
            }

            MCad.CadClearErrors();
            int numObjects;
            fixed (int* pLinkArray = linkArray)
            {
                // llink, olink and plink go through unchanged. The parameter notes mention 0 as
                // the value for including all objects.
                numObjects = MCad.CadGetObjectLinksPrimPolyW(pLinkArray, scan, scanEH, wildcard, maxLinks, llink, olink, plink);
            }
            if (numObjects == -1)
            {
                ApiErrorException("Cad.GetObjectLinksPrimPoly");
            }

            return numObjects;
        }

        /// <summary>
        /// Get a list of objects whose names match the wildcard within, or partially within, a volume sensor.
        /// </summary>
        /// <param name="linkArray">Preallocated array of at least maxLinks size</param>
        /// <param name="scanEH">The scan entity handling (see EHMode), or null.</param>
        /// <param name="wildcard">Wildcard to match for</param>
        /// <param name="maxLinks">Maximum quantity of links to get. Corresponds to array size</param>
        /// <param name="pt1">One corner of a point pair that defines a rectilinear area as the sensor.</param>
        /// <param name="pt2">The opposite corner in the point pair.</param>
        /// <returns>The quantity of objects that falls within the volume that are subsets</returns>
        unsafe public static Int32 GetObjectLinksVolume(int[] linkArray, String scanEH, String wildcard, int maxLinks, Vector pt1, Vector pt2)
        {
            // This is the same length rule as the other link getters, checked before pinning.
            if (linkArray.Length < maxLinks)
            {
                ApiArraySizeError("Cad.GetObjectLinksVolume", "linkArray");
            }

            MCad.CadClearErrors();
            int numObjects;
            fixed (int* pLinkArray = linkArray)
            {
                // pt1 and pt2 are copies local to this method. Passing them by ref lets the native
                // side read them in place, and no change it makes reaches the caller's Vectors.
                numObjects = MCad.CadGetObjectLinksVolumeW(pLinkArray, scanEH, wildcard, maxLinks, ref pt1, ref pt2);
            }
            if (numObjects == -1)
            {
                ApiErrorException("Cad.GetObjectLinksVolume");
            }

            return numObjects;
        }

        /// <summary>Fill in the identifier information for a prefixed quantity of objects from the MicroStation selection set.</summary>
        /// <param name="nObjs">The number of objects to identify.</param>
        /// <param name="objArray">Preallocated array, of size nObjs. Use a fixed array of pointers to the objects to be filled with identifier information.</param>
        unsafe public static void GetObjSelections(int nObjs, ObjPair[] objArray)
        {
            // nObjs is the count handed to the native call, and this check keeps it within
            // objArray before that call writes through the pointer.
            if (objArray.Length < nObjs)
            {
                ApiArraySizeError("Cad.GetObjSelections", "objArray");
            }

            MCad.CadClearErrors();
            int boolStat;
            // ObjPair entries are written in place, so the array must not move during the call.
            fixed (ObjPair* pObjArray = objArray)
            {
                boolStat = MCad.CadGetObjSelections(nObjs, pObjArray);
            }
            if (boolStat == 0)
            {
                    ApiErrorException("Cad.GetObjSelections");
            }
        }

        /// <summary>Returns the optional windows status.</summary>
        /// <returns>
        /// A value that represents whether the window is "visible"(1) or "on top"(2) or "hidden"(0).
        /// </returns>
        public static OptWindow GetOptWindowStatus()
        {
            MCad.CadClearErrors();
            int winMode = MCad.CadGetOptWindowStatus();
            if (winMode == -1)
            {
                ApiErrorException("Cad.GetOptWindowStatus");
            }

            // Any value other than -1 is cast without a range check, so a value the enum does not
            // define arrives as an undefined OptWindow rather than an error.
            return (OptWindow)winMode;
        }

        /// <summary>Returns an array of four vectors containing the corners of the displayed photo.</summary>
        /// <param name="pointArray4">Preallocated array of at least 4 items, containing the following: 
        /// pointArray[0] is the bottom left point; 
        /// pointArray[1] is the top left point; 
        /// pointArray[2] is the top right point; and, 
        /// pointArray[3] is the bottom right point.</param>
        unsafe public static void GetPhotoCorners(Vector[] pointArray4)
        {
            // The native call receives no length, so the array must already hold four Vectors.
            // Longer arrays are accepted.
            if (pointArray4.Length < 4)
            {
                ApiArraySizeError("Cad.GetPhotoCorners", "pointArray4");
            }

            MCad.CadClearErrors();
            int boolStat;
            // The array is pinned so the native code can write the corners straight into it.
            fixed (Vector* pPointArray4 = pointArray4)
            {
                boolStat = MCad.CadGetPhotoCorners(pPointArray4);
            }
            if (boolStat == 0)
            {
                ApiErrorException("Cad.GetPhotoCorners");
            }
        }

        /// <summary>Returns the extent for the current photo view.</summary>
        /// <param name="xlo">Low X value of the photo extent.</param>
        /// <param name="ylo">Low Y value of the photo extent.</param>
        /// <param name="xhi">High X value of the photo extent.</param>
        /// <param name="yhi">High Y value of the photo extent.</param>
        public static void GetPhotoExtent(out double xlo, out double ylo, out double xhi, out double yhi)
        {
            MCad.CadClearErrors();
            // Here 0 means failure. The four out values are written by the native call.
            int boolStat = MCad.CadGetPhotoExtent(out xlo, out ylo, out xhi, out yhi);
            if (boolStat == 0)
            {
                ApiErrorException("Cad.GetPhotoExtent");
            }
        }

        /// <summary>Returns the eye for the current photo view as a vector.</summary>
        /// <param name="eye">Vector of the eye for the current photo view.</param>
        public static void GetPhotoEye(out Vector eye)
        {
            MCad.CadClearErrors();
            // Here 0 means failure, and eye is set by the native side.
            int boolStat = MCad.CadGetPhotoEye(out eye);
            if (boolStat == 0)
            {
                ApiErrorException("Cad.GetPhotoEye");
            }
        }

        /// <summary>Returns the point the camera is the looking at for the current photo view,
        /// as a vector.</summary>
        /// <param name="look">Vector of the camera centre for the current photo view.</param>
        public static void GetPhotoLook(out Vector look)
        {
            MCad.CadClearErrors();
            // Here 0 means failure, and look is set by the native side.
            int boolStat = MCad.CadGetPhotoLook(out look);
            if (boolStat == 0)
            {
                ApiErrorException("Cad.GetPhotoLook");
            }
        }

        /// <summary>Returns the using variable filtering, the filter angle, and ground rotation.</summary>
        /// <param name="quality">Quality value of the photo.</param>
        /// <param name="angle">Filter angle of the photo.</param>
        /// <param name="rotation">Ground rotation for the photo view.</param>
        public static void GetPhotoQuality(out Quality quality, out double angle, out double rotation)
        {
            MCad.CadClearErrors();
            // Here 0 means failure. All three outputs come from one call.
            int boolStat = MCad.CadGetPhotoQuality(out quality, out angle, out rotation);
            if (boolStat == 0)
            {
                ApiErrorException("Cad.GetPhotoQuality");
            }
        }

        /// <summary>Returns the orientation and orthogonal projections for the current photo view.</summary>
        /// <param name="photoSource">The orientation file that contains the orthogonal projection and image information.</param>
        public static void GetPhotoSource(out string photoSource)
        {
            // 1024 is only the first size tried, and the loop below grows it as needed. Whatever
            // the native call leaves in the builder is overwritten on each pass.
            StringBuilder strBld = new StringBuilder(1024);
            int status;
            bool retry;

            do
            {
                // The flag reads the other way round from its name: true means the value fitted
                // and the loop ends, while false sends it round again with a larger buffer. Every
                // string getter in this class repeats this same pattern.
                retry = true;
                // Errors are cleared inside the loop, not before it, so each pass reports only the
                // failure of its own native call.
                MCad.CadClearErrors();
                status = MCad.CadGetPhotoSourceWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPhotoSource");
                }

                // One slot of the buffer is kept for the terminator, so a string that fills
                // Capacity - 1 characters may have been cut short. In that case the buffer is
                // doubled and the whole call is repeated. With the starting 1024, a 1023-character
                // result grows the buffer to 2048 and is fetched again, even if it happened to be
                // complete.
                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            photoSource = strBld.ToString();
            return;
        }

        /// <summary>Returns the size of the current paper.</summary>
        /// <param name="width">Width of the paper.</param>
        /// <param name="height">Height of the paper.</param>
        public static void GetPlotPaperSize(out double width, out double height)
        {
            MCad.CadClearErrors();
            // Here 0 means failure. Width and height are returned in whatever units the native
            // side uses.
            int boolStat = MCad.CadGetPlotPaperSize(out width, out height);
            if (boolStat == 0)
            {
                ApiErrorException("Cad.GetPlotPaperSize");
            }
        }

        /// <summary>
        /// Get the plot settings relating to the featurecell preview.
        /// </summary>
        /// <param name="plotOrient">(0-portrait, 1-landscape).</param>
        /// <param name="plotLength">Length of the paper size in Points</param>
        /// <param name="plotWidth">Width of the paper size in Points</param>
        /// <param name="plotDPI">Sets the plotting resolution as dots per inch.</param>
        /// <param name="plotColour">Toggles colour/monochrome plotting.</param>
        public static void GetPlotSettings(out PaperOrient plotOrient, out int plotLength, out int plotWidth, out  int plotDPI, out bool plotColour)
        {
            MCad.CadClearErrors();
            // Here 0 means failure. plotColour is marshalled straight into a bool by the native
            // declaration.
            int boolStat = MCad.CadGetPlotSettings(out plotOrient, out plotLength, out plotWidth, out plotDPI, out plotColour);
            if (boolStat == 0)
            {
                ApiErrorException("Cad.GetPlotSettings");
            }
        }

        /// <summary>Get the geometry for the curve of a polyline or a block (array of one vertex).</summary>
        /// <param name="start">Start point of the vector array to be filled.</param>
        /// <param name="nPoints">Number of points/vectors to retrieve.</param>
        /// <param name="pointArray">Preallocated array of at least Size = nPoints</param>
        /// <param name="bulgeArray">Preallocated array of at least Size = (nPoints-1)*8</param>
        /// <param name="axisArray">Preallocated array of at least Size = (nPoints-1)*8</param>
        unsafe public static void GetPolylinePts(int start, int nPoints, Vector[] pointArray, double[] bulgeArray, Vector[] axisArray)
        {
            if (pointArray.Length < nPoints)
            {
                ApiArraySizeError("Cad.GetPolylinePts", "pointArray");
            }
            // The bulge and axis arrays are checked against nPoints - 1, one fewer than the
            // points, so 5 points need 4 entries in each. With nPoints 0 or 1 that bound is 0 or
            // less, which lets empty arrays pass.
            if (bulgeArray.Length < nPoints - 1)
            {
                ApiArraySizeError("Cad.GetPolylinePts", "bulgeArray");
            }
            if (axisArray.Length < nPoints - 1)
            {
                ApiArraySizeError("Cad.GetPolylinePts", "axisArray");
            }

            MCad.CadClearErrors();
            int boolStat;
            // All three arrays are pinned together for the single call. Pinning an empty array
            // gives a null pointer, which is what the native side receives for an empty bulge or
            // axis array when nPoints is 1.
            fixed (Vector* pPointArray = pointArray)
            {
                fixed (double* pBulgeArray = bulgeArray)
                {
                    fixed (Vector* pAxisArray = axisArray)
                    {
                        boolStat = MCad.CadGetPolylinePts(start, nPoints, pPointArray, pBulgeArray, pAxisArray);
                    }
                }
            }
            // The status is checked only after all three pins are released.
            if (boolStat == 0)
            {
                    ApiErrorException("Cad.GetPolylinePts");
            }
        }

        /// <summary>
        /// Get the current value of a preference variable.
        /// </summary>
        /// <param name="name">Name of the requested preference.</param>
        /// <param name="value">Value of the preference variable, if any, else ""</param>
        public static void GetPref(string name, out string value)
        {
            StringBuilder strBld = new StringBuilder(1024);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                // A zero status is treated as failure for every preference name. A preference with
                // no value comes back as an empty string, not null.
                status = MCad.CadGetPrefWF(name, strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPref");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            // ToString never returns null, so an unset preference reads as an empty string.
            value = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that is set to a numerical index into the color tables representing the preferred MicroStation color to be used for the background color.
        /// </summary>
        /// <returns>
        /// Value of background colour setting. This is the current index colour for the Windows style.
        /// </returns>
        public static Int32 GetPrefBackgroundCol()
        {
            MCad.CadClearErrors();
            int colour = MCad.CadGetPrefBackgroundCol();
            // -1 is reserved for failure, so it can never be returned as a colour index.
            if (colour == -1)
            {
                ApiErrorException("Cad.GetPrefBackgroundCol");
            }

            return colour;
        }

        /// <summary>
        /// Variable that determines whether the system should backup working files from their installed directories to the current working directory when opening them.
        /// </summary>
        /// <returns>Value of the Backup setting.</returns>
        public static Backup GetPrefBackup()
        {
            MCad.CadClearErrors();
            int backup = MCad.CadGetPrefBackup();
            if (backup == -1)
            {
                ApiErrorException("Cad.GetPrefBackup");
            }

            // As with the other enum getters, only -1 is treated as failure, and the rest are cast
            // unchecked to Backup.
            return (Backup)backup;
        }

        /// <summary>
        /// A variable that defines the preferred internal format when outputting a scene to BIF.
        /// </summary>
        /// <returns>Return the value of the BIFFormat setting.</returns>
        [Obsolete]
        public static BifFormat GetPrefBIFFormat()
        {
            MCad.CadClearErrors();
            int bifFormat = MCad.CadGetPrefBIFFormat();
            if (bifFormat == -1)
            {
                ApiErrorException("Cad.GetPrefBIFFormat");
            }

            // Only -1 counts as failure, and every other value becomes a BifFormat without a range
            // check.
            return (BifFormat)bifFormat;
        }

        /// <summary>
        /// A variable that defines whether items which are unsupported should be included in the BIF file.
        /// </summary>
        /// <returns>Return the value of the BIFRetainItems setting.</returns>
        [Obsolete]
        public static bool GetPrefBIFRetainItems()
        {
            MCad.CadClearErrors();
            int retainItems = MCad.CadGetPrefBIFRetainItems();
            if (retainItems == -1)
            {
                ApiErrorException("Cad.GetPrefBIFRetainItems");
            }

            // -1 is the failure value, and any other nonzero value reads as on.
            return (retainItems != 0);
        }

        /// <summary>
        /// A variable that stores the name of the blank .man macro.
        /// </summary>
        /// <param name="path">Return the value of the BlankManFile setting.</param>
        public static void GetPrefBlankManFile(out string path)
        {
            // Path buffers start at WIN_MAX_PATH, and the doubling loop still copes with longer
            // values.
            StringBuilder strBld = new StringBuilder(WIN_MAX_PATH);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                // A zero status is failure. A blank setting arrives as an empty string.
                status = MCad.CadGetPrefBlankManFileWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefBlankManFile");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            path = strBld.ToString();
            return;
        }

        /// <summary>
        /// Get the value of the BmpDibEditor setting.
        /// </summary>
        /// <param name="fileName">The path of the executable BitmapDibEditor.exe</param>
        public static void GetPrefBmpDibEditor(out string fileName)
        {
            // This starts at path size, and a longer editor path costs one extra call per
            // doubling.
            StringBuilder strBld = new StringBuilder(WIN_MAX_PATH);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefBmpDibEditorWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefBmpDibEditor");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            fileName = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that is toggled by the user on or off. It determines whether the software should execute visibility and native consistency checks every time MicroStation opens the scene.
        /// </summary>
        /// <returns> Return the value of the CheckOnOpen setting.</returns>
        public static bool GetPrefCheckOnOpen()
        {
            MCad.CadClearErrors();
            int checkOnOpen = MCad.CadGetPrefCheckOnOpen();
            if (checkOnOpen == -1)
            {
                ApiErrorException("Cad.GetPrefCheckOnOpen");
            }

            // -1 is the failure value, and any other nonzero value reads as true.
            return (checkOnOpen != 0);
        }

        /// <summary>
        /// Get colour definition which match the preference tables. (Up to 128 colours, by index).
        /// </summary>
        /// <param name="colourIndex">One of 128 possible indexes</param>
        /// <param name="red">Return value for the red component.</param>
        /// <param name="green">Return value for the green component.</param>
        /// <param name="blue">Return value for the blue component.</param>
        public static void GetPrefColour(int colourIndex, out int red, out int green, out int blue)
        {
            MCad.CadClearErrors();
            // colourIndex is passed through without a range check here.
            int boolStat = MCad.CadGetPrefColour(colourIndex, out red, out green, out blue);
            if (boolStat == 0)
            {
                ApiErrorException("Cad.GetPrefColour");
            }
        }

        /// <summary>
        /// Get colour definition which matches the preference tables. ARGB Version
        /// </summary>
        /// <param name="colourIndex">One of 128 possible indexes</param>
        /// <param name="red">Return value for the red component.</param>
        /// <param name="green">Return value for the green component.</param>
        /// <param name="blue">Return value for the blue component.</param>
        /// <param name="alpha">Alpha component (0=transparent, 255=opaque)</param>
        public static void GetPrefColourEx(int colourIndex, out int red, out int green, out int blue, out int alpha)
        {
            MCad.CadClearErrors();
            // The alpha component is returned alongside the RGB components from the same call.
            int boolStat = MCad.CadGetPrefColourEx(colourIndex, out red, out green, out blue, out alpha);
            if (boolStat == 0)
            {
                ApiErrorException("Cad.GetPrefColourEx");
            }
        }

        /// <summary>
        /// A variable that is set to a string that represents the preferred location of CVF files.
        /// </summary>
        /// <param name="directory">The preferred location of CVF files.</param>
        public static void GetPrefCVFFiles(out string directory)
        {
            // The directory buffer starts at WIN_MAX_PATH and grows as needed.
            StringBuilder strBld = new StringBuilder(WIN_MAX_PATH);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefCVFFilesWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefCVFFiles");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            directory = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that defines the default name for drawing attributes.
        /// </summary>
        /// <param name="layName">Name of the drawing attribute.</param>
        public static void GetPrefDefLayName(out string layName)
        {
            // Names start at 256 characters. A 300-character name comes back cut to 255, which
            // fills Capacity - 1, so it is fetched once more after the buffer grows to 512.
            StringBuilder strBld = new StringBuilder(256);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDefLayNameWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDefLayName");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            layName = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that is toggled by the user on or off. It determines whether the software should generate a default light if there are no lights in the scene.
        /// </summary>
        /// <returns>Return the value of the DefLight setting.</returns>
        [Obsolete("No longer a default light")]
        public static bool GetPrefDefLight()
        {
            MCad.CadClearErrors();
            // This is kept for older callers, with -1 as the only failure value.
            int defLight = MCad.CadGetPrefDefLight();
            if (defLight == -1)
            {
                ApiErrorException("Cad.GetPrefDefLight");
            }

            return (defLight != 0);
        }

        /// <summary>
        /// A variable that defines the default name for designed objects.
        /// </summary>
        /// <param name="objName">Name of the designed object name.</param>
        public static void GetPrefDefObjName(out string objName)
        {
            // This uses the same 256 starting size and growth rule as the other name getters.
            StringBuilder strBld = new StringBuilder(256);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDefObjNameWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDefObjName");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            objName = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that defines the preferred character style to use for angular dimensions.
        /// </summary>
        /// <param name="style">Name of the character style.</param>
        public static void GetPrefDimAngleCstyle(out string style)
        {
            // Style names start at 256 characters. A 255-character name triggers one extra fetch
            // even though it fitted.
            StringBuilder strBld = new StringBuilder(256);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDimAngleCstyleWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDimAngleCstyle");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            style = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that defines the preferred line style to use for angular dimensions.
        /// </summary>
        /// <param name="style">Name of the line style.</param>
        public static void GetPrefDimAngleLstyle(out string style)
        {
            // The starting size and growth rule are the same as for the character-style getter
            // above.
            StringBuilder strBld = new StringBuilder(256);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDimAngleLstyleWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDimAngleLstyle");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            style = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that defines the preferred character style to use for arc length dimensions.
        /// </summary>
        /// <param name="style">Name of the character style.</param>
        public static void GetPrefDimArcLenCstyle(out string style)
        {
            StringBuilder strBld = new StringBuilder(256);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDimArcLenCstyleWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDimArcLenCstyle");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            style = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that defines the preferred line style to use for arc length dimensions.
        /// </summary>
        /// <param name="style">Name of the line style.</param>
        public static void GetPrefDimArcLenLstyle(out string style)
        {
            StringBuilder strBld = new StringBuilder(256);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDimArcLenLstyleWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDimArcLenLstyle");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            style = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that defines the preferred character style to use for chained dimensions.
        /// </summary>
        /// <param name="style">Name of the character style.</param>
        public static void GetPrefDimChainCstyle(out string style)
        {
            StringBuilder strBld = new StringBuilder(256);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDimChainCstyleWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDimChainCstyle");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            style = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that defines the preferred line style to use for chained dimensions.
        /// </summary>
        /// <param name="style">Name of the line style.</param>
        public static void GetPrefDimChainLstyle(out string style)
        {
            StringBuilder strBld = new StringBuilder(256);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDimChainLstyleWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDimChainLstyle");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            style = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that defines the preferred character style to use for datum dimensions.
        /// </summary>
        /// <param name="style">Name of the character style.</param>
        public static void GetPrefDimDatumCstyle(out string style)
        {
            StringBuilder strBld = new StringBuilder(256);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDimDatumCstyleWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDimDatumCstyle");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            style = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that defines the preferred line style to use for datum dimensions.
        /// </summary>
        /// <param name="style">Name of the line style.</param>
        public static void GetPrefDimDatumLstyle(out string style)
        {
            StringBuilder strBld = new StringBuilder(256);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDimDatumLstyleWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDimDatumLstyle");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            style = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable which defines the preferred character style to use for linear distance dimensions.
        /// </summary>
        /// <param name="style">Name of the character style.</param>
        public static void GetPrefDimDistCstyle(out string style)
        {
            StringBuilder strBld = new StringBuilder(256);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDimDistCstyleWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDimDistCstyle");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            style = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that defines the preferred line style to use for linear distance dimensions.
        /// </summary>
        /// <param name="style">Name of the line style.</param>
        public static void GetPrefDimDistLstyle(out string style)
        {
            StringBuilder strBld = new StringBuilder(256);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDimDistLstyleWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDimDistLstyle");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            style = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that determines whether the software should maintain the relative angle between the leader line and text area if the text area is moved.
        /// </summary>
        /// <returns>Return the value of the DimFixedLeaders setting.</returns>
        public static bool GetPrefDimFixedLeaders()
        {
            MCad.CadClearErrors();
            int dimFixedLeaders = MCad.CadGetPrefDimFixedLeaders();
            // -1 marks failure, and any other nonzero value reads as on.
            if (dimFixedLeaders == -1)
            {
                ApiErrorException("Cad.GetPrefDimFixedLeaders");
            }

            return (dimFixedLeaders != 0);
        }

        /// <summary>
        /// A variable that controls whether dimension references are scaled in the step mode with the reference object.
        /// </summary>
        /// <returns>Return the value of the DimObjScale setting.</returns>
        public static bool GetPrefDimObjScale()
        {
            MCad.CadClearErrors();
            int dimObjScale = MCad.CadGetPrefDimObjScale();
            if (dimObjScale == -1)
            {
                ApiErrorException("Cad.GetPrefDimObjScale");
            }

            return (dimObjScale != 0);
        }

        /// <summary>
        /// A variable that defines the percentage of the text height to extend the dimension lines beyond the dimension line when Leaders and Hooks are turned off.
        /// </summary>
        /// <param name="overshoot">Percent overshoot.</param>
        public static void GetPrefDimOvershoot(out double overshoot)
        {
            MCad.CadClearErrors();
            // Here 0 means failure. On success the percentage is written to overshoot.
            int boolStat = MCad.CadGetPrefDimOvershoot(out overshoot);
            if (boolStat == 0)
            {
                ApiErrorException("Cad.GetPrefDimOvershoot");
            }
        }

        /// <summary>
        /// A variable that defines the preferred character style to use for radial dimensions.
        /// </summary>
        /// <param name="style">Name of the character style.</param>
        public static void GetPrefDimRadiusCstyle(out string style)
        {
            StringBuilder strBld = new StringBuilder(256);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDimRadiusCstyleWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDimRadiusCstyle");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            style = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that defines the preferred line style to use for radius dimensions.
        /// </summary>
        /// <param name="style">Name of the line style.</param>
        public static void GetPrefDimRadiusLstyle(out string style)
        {
            StringBuilder strBld = new StringBuilder(256);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDimRadiusLstyleWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDimRadiusLstyle");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            style = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that defines the preferred character style to use for smart dimensions.
        /// </summary>
        /// <param name="style">Name of the character style.</param>
        public static void GetPrefDimRunCstyle(out string style)
        {
            StringBuilder strBld = new StringBuilder(256);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDimRunCstyleWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDimRunCstyle");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            style = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that defines the preferred line style to use for smart dimensions.
        /// </summary>
        /// <param name="style">Name of the line style.</param>
        public static void GetPrefDimRunLstyle(out string style)
        {
            StringBuilder strBld = new StringBuilder(256);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDimRunLstyleWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDimRunLstyle");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            style = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that determines whether or not to show a thousands separator in dimension measurements.
        /// </summary>
        /// <returns>Return the value of the DimThousands setting.</returns>
        public static bool GetPrefDimThousands()
        {
            MCad.CadClearErrors();
            // -1 marks failure, and any other nonzero value reads as on.
            int dimThousands = MCad.CadGetPrefDimThousands();
            if (dimThousands == -1)
            {
                ApiErrorException("Cad.GetPrefDimThousands");
            }

            return (dimThousands != 0);
        }

        /// <summary>
        /// A variable that defines the percentage of the text height to start the dimension lines before the dimensioned objects when Leaders and Hooks are turned off.
        /// </summary>
        /// <param name="undershoot">Percent undershoot.</param>
        public static void GetPrefDimUndershoot(out double undershoot)
        {
            MCad.CadClearErrors();
            // Here 0 means failure. On success the percentage is written to undershoot.
            int boolStat = MCad.CadGetPrefDimUndershoot(out undershoot);
            if (boolStat == 0)
            {
                ApiErrorException("Cad.GetPrefDimUndershoot");
            }
        }

        /// <summary>
        /// Getter for the DWFCompress setting
        /// </summary>
        /// <returns>Returns the value of the DWFCompress setting </returns>
        [Obsolete("Setting removed")]
        public static bool GetPrefDWFCompress()
        {
            MCad.CadClearErrors();
            // This is kept for older callers, but it still reports -1 as failure.
            int dwfCompress = MCad.CadGetPrefDWFCompress();
            if (dwfCompress == -1)
            {
                ApiErrorException("Cad.GetPrefDWFCompress");
            }

            return (dwfCompress != 0);
        }

        /// <summary>
        /// A variable that controls whether the software should write DXF directly in binary format, or convert from ASCII after the DXF translation.
        /// </summary>
        /// <returns>Return the value of the DXFBinary setting.</returns>
        [Obsolete]
        public static bool GetPrefDXFBinary()
        {
            MCad.CadClearErrors();
            // This is kept for older callers, with -1 as the only failure value.
            int dxfBinary = MCad.CadGetPrefDXFBinary();
            if (dxfBinary == -1)
            {
                ApiErrorException("Cad.GetPrefDXFBinary");
            }

            return (dxfBinary != 0);
        }

        /// <summary>
        /// A variable that defines a wildcard of line and design element styles that should have their primitive geometry exploded from their cells as the selected primitives are filtered.
        /// </summary>
        /// <param name="wildcard">The wildcard representing styles.</param>
        [Obsolete]
        public static void GetPrefDXFExplode(out string wildcard)
        {
            // A wildcard setting uses a path-sized buffer and grows in the same way.
            StringBuilder strBld = new StringBuilder(WIN_MAX_PATH);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDXFExplodeWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDXFExplode");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            wildcard = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that sets the preferred Line Type Control file.
        /// </summary>
        /// <param name="fileName">The location of the control file.</param>
        [Obsolete]
        public static void GetPrefDXFLineTypeFile(out string fileName)
        {
            StringBuilder strBld = new StringBuilder(WIN_MAX_PATH);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDXFLineTypeFileWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDXFLineTypeFile");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            fileName = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that defines the number of characters in the representation of non-integral cell counts in the DXF file.
        /// </summary>
        /// <returns>Return the value of the DXFPlaces setting.</returns>
        [Obsolete]
        public static int GetPrefDXFPlaces()
        {
            MCad.CadClearErrors();
            // -1 is the failure value, so the count reaches callers only as 0 or higher.
            int dxfPlaces = MCad.CadGetPrefDXFPlaces();
            if (dxfPlaces == -1)
            {
                ApiErrorException("Cad.GetPrefDXFPlaces");
            }

            return dxfPlaces;
        }

        /// <summary>
        /// A variable that sets the preferred Text Style Control file.
        /// </summary>
        /// <param name="fileName">The location of the control file.</param>
        [Obsolete]
        public static void GetPrefDXFTextStyleFile(out string fileName)
        {
            StringBuilder strBld = new StringBuilder(WIN_MAX_PATH);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                status = MCad.CadGetPrefDXFTextStyleFileWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefDXFTextStyleFile");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            fileName = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that defines the version of the DXF file the software should produce.
        /// </summary>
        /// <returns>Return the value of the DXFVersion setting.</returns>
        [Obsolete]
        public static DXFVersion GetPrefDXFVersion()
        {
            MCad.CadClearErrors();
            int dxfVersion = MCad.CadGetPrefDXFVersion();
            if (dxfVersion == -1)
            {
                ApiErrorException("Cad.GetPrefDXFVersion");
            }

            // Only -1 counts as failure, and every other value becomes a DXFVersion without a
            // range check.
            return (DXFVersion)dxfVersion;
        }

        /// <summary>
        /// A variable that is toggled by the user on or off. It determines whether or not to the move the tentative point indicator to the position of the pointer as the pointer moves (also known as a "rubberband" pointer).
        /// </summary>
        /// <returns>Return the value of the DynamicPointerPos setting.</returns>
        public static bool GetPrefDynamicPointerPos()
        {
            MCad.CadClearErrors();
            // -1 marks failure, and any other nonzero value reads as on.
            int dynamicPointerPos = MCad.CadGetPrefDynamicPointerPos();
            if (dynamicPointerPos == -1)
            {
                ApiErrorException("Cad.GetPrefDynamicPointerPos");
            }

            return (dynamicPointerPos != 0);
        }

        /// <summary>
        /// A variable that defines the file path of the executable which starts the EPiX editor.
        /// </summary>
        /// <param name="fileName">Return the path to the EpiX editor executable (normally mgdsepix.exe).</param>
        public static void GetPrefEpixEditor(out string fileName)
        {
            StringBuilder strBld = new StringBuilder(WIN_MAX_PATH);
            int status;
            bool retry;

            do {
                retry = true;
                MCad.CadClearErrors();
                // The editor path uses the same growing path buffer as the other file settings.
                status = MCad.CadGetPrefEpixEditorWF(strBld, strBld.Capacity);
                if (status == 0)
                {
                    ApiErrorException("Cad.GetPrefEpixEditor");
                }

                if (strBld.Length >= strBld.Capacity - 1)
                {
                    strBld.Capacity = strBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            fileName = strBld.ToString();
            return;
        }

        /// <summary>
        /// A variable that stores the name and file path of the first template file in the template list.
        /// 
        /// This setting stores only the first element of the template list.
        /// CadGetPrefTemplateList provides this first element as well as the entire list.
        /// </summary>
        /// <param name="name">The name of the template for display preferences. Returned NULL when no template.</param>
        /// <param name="file">The file path of the template.</param>
        /// <returns>If TRUE, there are additional elements to retrieve through CadGetPrefTemplateList.</returns>
        public static bool GetPrefFirstTemplate(out string name, out string file)
        {
            // The name and the path start at different sizes and grow independently, so a long
            // path does not double the name buffer.
            StringBuilder nameStrBld = new StringBuilder(1024);
            StringBuilder fileStrBld = new StringBuilder(WIN_MAX_PATH);
            int status;
            bool retry;

            do
            {
                retry = true;

                MCad.CadClearErrors();
                status = MCad.CadGetPrefFirstTemplateWF(nameStrBld, nameStrBld.Capacity,
                    fileStrBld, fileStrBld.Capacity);
                // A zero status does not by itself mean failure here. Only a recorded error is
                // reported; otherwise the zero flows on to a false return after the buffers are
                // read.
                if (status == 0)
                {
                    ApiErrorExceptionIfAny("Cad.GetPrefFirstTemplate");
                }

                if (nameStrBld.Length >= nameStrBld.Capacity - 1)
                {
                    nameStrBld.Capacity = nameStrBld.Capacity * 2;
                    retry = false;
                }
                // Each buffer is checked on its own, and either one filling up sends the loop
                // round again. Both buffers are then refilled, because a single call writes both.
                if (fileStrBld.Length >= fileStrBld.Capacity - 1)
                {
                    fileStrBld.Capacity = fileStrBld.Capacity * 2;
                    retry = false;
                }
            } while (!retry);

            // StringBuilder.ToString never returns null, so when there is no name it arrives as an
            // empty string.
            name = nameStrBld.ToString();
            file = fileStrBld.ToString();
            return (status != 0);
        }

        /// <summary>
        /// A variable that is toggled by the user on or off. It determines whether the Prompt Line appears as a floating window if it is hidden.
        /// </summary>
        /// <returns>Return the value of the FloatingPromptBar setting.</returns>
        public static bool GetPrefFloatingPromptBar()
        {
            MCad.CadClearErrors();
            // -1 marks failure, and any other nonzero value reads as on.
            int floatingPromptBar = MCad.CadGetPrefFloatingPromptBar();
            if (floatingPromptBar == -1)
            {
                ApiErrorException("Cad.GetPrefFloatingPromptBar");
            }

            return (floatingPromptBar != 0);
        }

        /// <summary>
        /// A variable that sets a value that defines the minimum size, in pixels, of a line element that will be displayed by MicroStation's greeking algorithm.
        /// </summary>
        /// <returns>Current setting for Greeking.</returns>
        public static int GetPrefGreeking()
        {
            MCad.CadClearErrors();
            // -1 is the failure value, so a greeking size of -1 can never be returned.
            int greeking = MCad.CadGetPrefGreeking();
            if (greeking == -1)
            {
                ApiErrorException("Cad.GetPrefGreeking");
            }

            return greeking;
        }

        /// <summary>
        /// Returns the current Guide pattern definition.
        /// </summary>
        /// <param name="pattern">Definition of the dotted line in pixels.</param>
        /// <param name="width">Width of the guide line.</param>
        /// <param name="colourIndex">Map table index colour for guide.</param>
        /// <param name="red">Red component of guide colour.</param>
        /// <param name="green">Green component of guide colour.</param>
        /// <param name="blue">Blue component of guide colour.</param>
        /// <param name="alpha">Alpha component (0=transparent, 255=opaque)</param>
        public static void GetPrefGuideStyle(out GuideStyle pattern, out int width, out int colourIndex, out int red, out int green, out int blue, out int alpha)
        {
            MCad.CadClearErrors();
            // Pattern, width, index and RGBA all come from one call and are left to the native
            // layer on failure.
            int boolStat = MCad.CadGetPrefGuideStyle(out pattern, out width, out colourIndex, out red, out green, out blue, out alpha);
            if (boolStat == 0)
            {
                ApiErrorException("Cad.GetPrefGuideStyle");
            }
        }

        /// <summary>
        /// Returns the current radial guide settings. An angle of zero (0) means north up.
        /// </summary>
        /// <param name="numberOfAngles">The size of the angle array. The function will set the number of radial lines in the pointer area.</param>
        /// <param name="angles">An array, of numberOfAngles length, containing the angles that are used to position the radial guides in the pointer area.</param>
        /// <returns>Number of valid angles guides that have been returned.</returns>
        unsafe public static Int32 GetPrefGuides(int numberOfAngles, Vector[] angles)
        {
            // numberOfAngles is passed as the limit and no array length goes with it, so angles
            // must be at least that long.
            if (angles.Length < numberOfAngles)
            {
                ApiArraySizeError("Cad.GetPrefGuides", "angles");
            }
            MCad.CadClearErrors();
            int nAngles;
            fixed (Vector* pAngles = angles)
            {
                nAngles = MCad.CadGetPrefGuides(numberOfAngles, pAngles);
            }
            // -1 marks failure. Any other value is returned unclamped.
            if (nAngles == -1)
            {
                ApiErrorException("Cad.GetPrefGuides");
            }

            return nAngles;
        }
    }
}
