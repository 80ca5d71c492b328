namespace Dravarel.MGDS
{
    using System;
    using System.Runtime.ConstrainedExecution;
    using System.Security.Permissions;
    using System.Text;
    using System.Windows.Forms;
    using Dravarel.MGDS;

    public partial class Cad
    {
		#region Get methods

		/// <summary>
		/// Gets the current layer label.
		/// </summary>
		/// <param name="layLabel">Returns the layer label, or the empty string if no label</param>
		public static void GetCurLayLabel(out string layLabel)
		{
			// Text getters start with a size guess and double it until the native call leaves at
			// least two spare slots. The sizes are 128 for labels and types, 256 for names and
			// styles, and 1024 for free text, lists and connection strings.
			System.Text.StringBuilder buf = new System.Text.StringBuilder(128);
			int status;
			bool allOk;
			do
			{
				// This is reset on every pass so that only the current call's result decides
				// whether to retry.
				allOk = true;
				// Errors are cleared before each attempt, so any error reported afterwards belongs
				// to this call and not to an earlier one.
				MCad.CadClearErrors();
				// The capacity passed in is the current one, so after doubling, the native side
				// may write up to the new size.
				status = MCad.CadGetCurLayLabelWF(buf, buf.Capacity);
				// A zero status throws here, before the length check, so a failed call is never
				// retried.
				if (status == 0) { ApiErrorException("Cad.GetCurLayLabel"); }
				// Filling to Capacity-1 is taken to mean the text was cut short, so the buffer
				// doubles and the call repeats, for example 128 to 256 to 512. A value whose
				// length is exactly Capacity-1 also triggers one extra call.
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			// The string is taken only after the loop ends, when the text fitted with room to
			// spare.
			layLabel = buf.ToString();
		}

		/// <summary>
		/// Returns the link number of the current layer.
		/// </summary>
		/// <returns>The link number of the current layer</returns>
		public static int GetCurLayLink()
		{
			// Errors are cleared first because -1 is checked only against errors raised by this
			// call.
			MCad.CadClearErrors();
			int layLink = MCad.CadGetCurLayLink();
			// Unlike most getters here, -1 leads to ApiErrorExceptionIfAny rather than
			// ApiErrorException. The exception therefore depends on whether an error was actually
			// recorded, and -1 can be returned to the caller when none was.
			if (layLink == -1) { ApiErrorExceptionIfAny("Cad.GetCurLayLink"); }
			return layLink;
		}

		/// <summary>
		/// Gets the current layer name.
		/// </summary>
		/// <param name="layName">Returns the layer name, or the empty string if no name</param>
		public static void GetCurLayName(out string layName)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(256);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetCurLayNameWF(buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetCurLayName"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			layName = buf.ToString();
		}

		/// <summary>
		/// Gets the 3D extent of the current object.
		/// </summary>
		/// <param name="pt1">Returns the XYZ coord of one corner</param>
		/// <param name="pt2">Returns the XYZ coord of the opposite corner</param>
		public static void GetCurObj3DExtent(out Vector pt1, out Vector pt2)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurObj3DExtent(out pt1, out pt2);
			if (status == 0) { ApiErrorException("Cad.GetCurObj3DExtent"); }
		}

		/// <summary>
		/// Gets the area of the current object.
		/// </summary>
		/// <param name="area">Returns the area of the object</param>
		public static void GetCurObjArea(out double area)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurObjArea(out area);
			if (status == 0) { ApiErrorException("Cad.GetCurObjArea"); }
		}

		/// <summary>
		/// Gets the axes of the current object.
		/// </summary>
		/// <param name="orient">Returns a vector of angles in degrees of rotation about each axis of the current object</param>
		public static void GetCurObjAxes(out Vector orient)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurObjAxes(out orient);
			if (status == 0) { ApiErrorException("Cad.GetCurObjAxes"); }
		}

		/// <summary>
		/// Gets the extent of the current object.
		/// </summary>
		/// <param name="xlo">Returns the X coord of the lower left corner</param>
		/// <param name="ylo">Returns the Y coord of the lower left corner</param>
		/// <param name="xhi">Returns the X coord of the upper right corner</param>
		/// <param name="yhi">Returns the Y coord of the upper right corner</param>
		public static void GetCurObjExtent(out double xlo, out double ylo, out double xhi, out double yhi)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurObjExtent(out xlo, out ylo, out xhi, out yhi);
			if (status == 0) { ApiErrorException("Cad.GetCurObjExtent"); }
		}

		/// <summary>
		/// Gets the hook point of the current object.
		/// </summary>
		/// <param name="hook">Returns the hook point for dragging the object</param>
		public static void GetCurObjHook(out Vector hook)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurObjHook(out hook);
			if (status == 0) { ApiErrorException("Cad.GetCurObjHook"); }
		}

		/// <summary>
		/// Gets the length of the current object .
		/// </summary>
		/// <param name="objLen">Returns the length of the current object</param>
		public static void GetCurObjLen(out double objLen)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurObjLen(out objLen);
			if (status == 0) { ApiErrorException("Cad.GetCurObjLen"); }
		}

		/// <summary>
		/// Gets the name of the current object's light style.
		/// </summary>
		/// <param name="light">Returns the name of the light on the current object</param>
		public static void GetCurObjLight(out string light)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(256);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetCurObjLightWF(buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetCurObjLight"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			light = buf.ToString();
		}

		/// <summary>
		/// Returns the link number of the current object.
		/// </summary>
		/// <returns>The link number of the current object</returns>
		public static int GetCurObjLink()
		{
			MCad.CadClearErrors();
			int objLink = MCad.CadGetCurObjLink();
			// As with the layer link, -1 goes through ApiErrorExceptionIfAny, so -1 can reach the
			// caller when no error was recorded.
			if (objLink == -1) { ApiErrorExceptionIfAny("Cad.GetCurObjLink"); }
			return objLink;
		}

		/// <summary>
		/// Gets the name of the current object .
		/// </summary>
		/// <param name="objName">Returns the name of the current object</param>
		public static void GetCurObjName(out string objName)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(256);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetCurObjNameWF(buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetCurObjName"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			objName = buf.ToString();
		}

		/// <summary>
		/// Gets the scale of the current object.
		/// </summary>
		/// <param name="objScale">Returns the scale (multiplication factor) of the current object</param>
		public static void GetCurObjScale(out double objScale)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurObjScale(out objScale);
			if (status == 0) { ApiErrorException("Cad.GetCurObjScale"); }
		}

		/// <summary>
		/// Gets the surface area of the current object.
		/// </summary>
		/// <param name="objArea">Returns the surface area of the current object</param>
		public static void GetCurObjSurfArea(out double objArea)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurObjSurfArea(out objArea);
			if (status == 0) { ApiErrorException("Cad.GetCurObjSurfArea"); }
		}

		/// <summary>
		/// Gets the type of the current object.
		/// </summary>
		/// <param name="objType">Returns the type of the current object, 
		/// e.g. "block" or "material" etc.</param>
		public static void GetCurObjType(out string objType)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(128);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetCurObjTypeWF(buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetCurObjType"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			objType = buf.ToString();
		}

		/// <summary>
		/// Gets the volume of the current object.
		/// </summary>
		/// <param name="objVolume">Returns the volume of the current object</param>
		public static void GetCurObjVolume(out double objVolume)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurObjVolume(out objVolume);
			if (status == 0) { ApiErrorException("Cad.GetCurObjVolume"); }
		}

		/// <summary>
		/// Gets a detail of the current phase.
		/// </summary>
		/// <param name="phaseDetail">Specifies which detail to retrieve: one of "label", "name", 
		/// "cstyle", "lstyle", "inc", or "rgb"</param>
		/// <param name="value">Returns the value of the detail e.g. phase name, linestyle name 
		/// or script RGB list</param>
		public static void GetCurPhase(string phaseDetail, out string value)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(1024);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetCurPhaseWF(phaseDetail, buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetCurPhase"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			value = buf.ToString();
		}

		/// <summary>
		/// Returns the colour number of the current phase.
		/// </summary>
		/// <returns>The colour number of the current phase, or -1 on error</returns>
		public static int GetCurPhaseColour()
		{
			MCad.CadClearErrors();
			int phaseColour = MCad.CadGetCurPhaseColour();
			// Here -1 always throws, so a caller never receives -1 from this method.
			if (phaseColour == -1) { ApiErrorException("Cad.GetCurPhaseColour"); }
			return phaseColour;
		}

		/// <summary>
		/// Gets the name of the current phase's colourstyle.
		/// </summary>
		/// <param name="cstyleName">Returns the phase colourstyle</param>
		public static void GetCurPhaseCStyle(out string cstyleName)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(256);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetCurPhaseCStyleWF(buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetCurPhaseCStyle"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			cstyleName = buf.ToString();
		}

		/// <summary>
		/// Gets the current matplanes' phases include/exclude list.
		/// </summary>
		/// <param name="incList">Returns the include/exclude list</param>
		public static void GetCurPhaseInc(out string incList)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(1024);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetCurPhaseIncWF(buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetCurPhaseInc"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			incList = buf.ToString();
		}

		/// <summary>
		/// Gets the current phase label.
		/// </summary>
		/// <param name="phaseLabel">Returns the phase label or the empty string</param>
		public static void GetCurPhaseLabel(out string phaseLabel)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(128);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetCurPhaseLabelWF(buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetCurPhaseLabel"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			phaseLabel = buf.ToString();
		}

		/// <summary>
		/// Returns the link number of the current phase.
		/// </summary>
		/// <returns>The link number of the current phase</returns>
		public static int GetCurPhaseLink()
		{
			MCad.CadClearErrors();
			int phaseLink = MCad.CadGetCurPhaseLink();
			// For the phase link, -1 always throws, unlike the layer, object and primitive links.
			if (phaseLink == -1) { ApiErrorException("Cad.GetCurPhaseLink"); }
			return phaseLink;
		}

		/// <summary>
		/// Gets the name of the current phase's linestyle.
		/// </summary>
		/// <param name="lstyleName">Returns the linestyle name</param>
		public static void GetCurPhaseLStyle(out string lstyleName)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(256);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetCurPhaseLStyleWF(buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetCurPhaseLStyle"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			lstyleName = buf.ToString();
		}

		/// <summary>
		/// Gets the current phase name.
		/// </summary>
		/// <param name="phaseName">Returns the phase name</param>
		public static void GetCurPhaseName(out string phaseName)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(256);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetCurPhaseNameWF(buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetCurPhaseName"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			phaseName = buf.ToString();
		}

		/// <summary>
		/// Returns the number of the nth phase of the current material.
		/// </summary>
		/// <returns>The number of the nth phase of the current material, or -1 on error</returns>
		public static int GetCurPhaseNum()
		{
			MCad.CadClearErrors();
			int phaseNum = MCad.CadGetCurPhaseNum();
			// Here -1 always throws, so a caller never receives -1 from this method.
			if (phaseNum == -1) { ApiErrorException("Cad.GetCurPhaseNum"); }
			return phaseNum;
		}

		/// <summary>
		/// Returns the pen number of the current phase.
		/// </summary>
		/// <returns>The pen number of the current phase, or -1 on error</returns>
		[Obsolete("As of version 4.3j, CadGetCurPhasePen is deprecated in favour of CadGetCurPhaseColour. "+
		          "The two functions are identical. New programs should therefore use CadGetCurPhaseColour " +
			      "instead, since support for CadGetCurPhasePen will be dropped in the next major version of MGDS.")]
		public static int GetCurPhasePen()
		{
			MCad.CadClearErrors();
			int phasePen = MCad.CadGetCurPhasePen();
			// Here -1 always throws, so a caller never receives -1 from this method.
			if (phasePen == -1) { ApiErrorException("Cad.GetCurPhasePen"); }
			return phasePen;
		}

		/// <summary>
		/// Returns the status of the current phase.
		/// </summary>
		/// <returns>The status of the current phase, or 0 on error</returns>
		public static PhStat GetCurPhaseStatus()
		{
			MCad.CadClearErrors();
			int phaseStatus = MCad.CadGetCurPhaseStatus();
			// Zero is treated as the failure value here, so a successful call never returns a
			// PhStat with a raw value of 0.
			if (phaseStatus == 0) { ApiErrorException("Cad.GetCurPhaseStatus"); }
			// The cast does not check that the native value is a defined PhStat member.
			return (PhStat)phaseStatus;
		}

		/// <summary>
		/// Gets the 3D extent of the current primitive.
		/// </summary>
		/// <param name="pt1">Returns the XYZ coord of one corner</param>
		/// <param name="pt2">Returns the XYZ coord of the opposite corner</param>
		public static void GetCurPri3DExtent(out Vector pt1, out Vector pt2)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurPri3DExtent(out pt1, out pt2);
			if (status == 0) { ApiErrorException("Cad.GetCurPri3DExtent"); }
		}

		/// <summary>
		/// Gets the planar area of the current filled primitive.
		/// </summary>
		/// <param name="area">Returns the planar area of the primitive</param>
		public static void GetCurPriArea(out double area)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurPriArea(out area);
			if (status == 0) { ApiErrorException("Cad.GetCurPriArea"); }
		}

		/// <summary>
		/// Gets the details of the bulge of the i'th segment of the current primitive.
		/// </summary>
		/// <param name="i">Identifies which segmen</param>
		/// <param name="axis">Returns the bulge direction vector</param>
		/// <param name="bulge">Returns the bulge height</param>
		public static void GetCurPriBulge(int i, out Vector axis, out double bulge)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurPriBulge(i, out axis, out bulge);
			if (status == 0) { ApiErrorException("Cad.GetCurPriBulge"); }
		}

		/// <summary>
		/// Gets the expanded text of the current primitive.
		/// </summary>
		/// <param name="expText">Returns the expanded text with font codes, picture references and mnemonics expanded</param>
		public static void GetCurPriExpandedText(out string expText)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(1024);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetCurPriExpandedTextWF(buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetCurPriExpandedText"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			expText = buf.ToString();
		}

		/// <summary>
		/// Gets the formatted text of the current text primitive, or an attribute string relative 
		/// to a text primitive.
		/// </summary>
		/// <param name="priText">Returns the formatted text of the current text primitive</param>
		/// <param name="options">Controls which text to retrieve: "", "prefix", "line" or "suffix"</param>
		public static void GetCurPriFormattedText(out string priText, string options)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(1024);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetCurPriFormattedTextWF(buf, buf.Capacity, options);
				if (status == 0) { ApiErrorException("Cad.GetCurPriFormattedText"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			priText = buf.ToString();
		}

		/// <summary>
		/// Gets the length of the current primitive.
		/// </summary>
		/// <param name="priLen">Returns the length of the current primitive</param>
		public static void GetCurPriLen(out double priLen)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurPriLen(out priLen);
			if (status == 0) { ApiErrorException("Cad.GetCurPriLen"); }
		}

		/// <summary>
		/// Gets the style of the current primitive.
		/// </summary>
		/// <param name="style">Returns the style of the current primitive</param>
		public static void GetCurPriLinestyle(out string style)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(256);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetCurPriLinestyleWF(buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetCurPriLinestyle"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			style = buf.ToString();
		}

		/// <summary>
		/// Returns the link number of the current primitive.
		/// </summary>
		/// <returns>The link number of the current primitive</returns>
		public static int GetCurPriLink()
		{
			MCad.CadClearErrors();
			int priLink = MCad.CadGetCurPriLink();
			// As with the other link getters, -1 goes through ApiErrorExceptionIfAny, so -1 can
			// reach the caller when no error was recorded.
			if (priLink == -1) { ApiErrorExceptionIfAny("Cad.GetCurPriLink"); }
			return priLink;
		}

		/// <summary>
		/// Returns the number of points of the current primitive.
		/// </summary>
		/// <returns>The number of points of the current primitive</returns>
		public static int GetCurPriNP()
		{
			MCad.CadClearErrors();
			int priNP = MCad.CadGetCurPriNP();
			if (priNP == -1) { ApiErrorException("Cad.GetCurPriNP"); }
			return priNP;
		}

		/// <summary>
		/// Gets an array of phase numbers spanned by the current primitive.
		/// </summary>
		/// <param name="statusEHVI">Controls whether HV phases are included: 'H'ardware, 'V'irtual, 'E'vacuated, or 'I'gnored</param>
		/// <param name="maxPhases">Max number of UWORD in the returned array</param>
		/// <param name="phaseArray">Returns an array of phase numbers spanned</param>
		/// <returns>Returns the number of phases in the phaseArray</returns>
		public static unsafe int GetCurPriPhases(string statusEHVI, int maxPhases, int[] phaseArray)
		{
			// The array must hold at least maxPhases entries before it is pinned, because the
			// native side may write up to that many.
			if (phaseArray.Length < maxPhases) { ApiArraySizeError("Cad.GetCurPriPhases", "phaseArray"); }
			MCad.CadClearErrors();
			int nPhases;
			// The array is pinned so the garbage collector cannot move it while the native code
			// writes through the pointer.
			fixed (int* pin_phaseArray = phaseArray)
			{
				nPhases = MCad.CadGetCurPriPhasesW(statusEHVI, maxPhases, pin_phaseArray);
			}
			// Because -1 throws, the returned count is never negative.
			if (nPhases == -1) { ApiErrorException("Cad.GetCurPriPhases"); }
			// Only the first nPhases entries of phaseArray are filled by this call.
			return nPhases;
		}

		/// <summary>
		/// Gets the i'th point of the current three dimensional primitive.
		/// </summary>
		/// <param name="i">Identifies which point</param>
		/// <param name="vec">Returns the XYZ coordinate of the requested point</param>
		public static void GetCurPriPt(int i, out Vector vec)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurPriPt(i, out vec);
			if (status == 0) { ApiErrorException("Cad.GetCurPriPt"); }
		}

		/// <summary>
		/// Gets all the points of the current three dimensional primitive.
		/// </summary>
		/// <param name="nPoints">Number of points to get</param>
		/// <param name="pointArray">Returns the XYZ coords of the requested points</param>
		public static unsafe void GetCurPriPts(int nPoints, Vector[] pointArray)
		{
			// The array must hold at least nPoints entries before it is pinned, because the native
			// side may write up to that many.
			if (pointArray.Length < nPoints) { ApiArraySizeError("Cad.GetCurPriPts", "pointArray"); }
			MCad.CadClearErrors();
			int status;
			// The array is pinned only for the length of the native call, so the pointer must not
			// be kept afterwards.
			fixed (Vector* pin_pointArray = pointArray)
			{
				status = MCad.CadGetCurPriPts(nPoints, pin_pointArray);
			}
			// The status is tested after the fixed block so that the array is unpinned before any
			// exception is thrown.
			if (status == 0) { ApiErrorException("Cad.GetCurPriPts"); }
		}

		/// <summary>
		/// Gets the smooth value of the current primitive.
		/// </summary>
		/// <param name="smooth">Returns True (1) if the current line or polygon is smooth, otherwise False (0)</param>
		public static void GetCurPriSmooth(out double smooth)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurPriSmooth(out smooth);
			if (status == 0) { ApiErrorException("Cad.GetCurPriSmooth"); }
		}

		/// <summary>
		/// Gets the style of the current primitive.
		/// </summary>
		/// <param name="style">Returns the style of the current primitive</param>
		public static void GetCurPriStyle(out string style)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(256);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetCurPriStyleWF(buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetCurPriStyle"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			style = buf.ToString();
		}

		/// <summary>
		/// Gets the surface area of the current filled primitive.
		/// </summary>
		/// <param name="priArea">Returns the surface area of the primitive</param>
		public static void GetCurPriSurfArea(out double priArea)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurPriSurfArea(out priArea);
			if (status == 0) { ApiErrorException("Cad.GetCurPriSurfArea"); }
		}

		/// <summary>
		/// Gets the text of the current text primitive.
		/// </summary>
		/// <param name="priText">Returns the text of the current text primitive</param>
		public static void GetCurPriText(out string priText)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(1024);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetCurPriTextWF(buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetCurPriText"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			priText = buf.ToString();
		}

		/// <summary>
		/// Gets the Axes and Y-scale-factor of the current text primitive.
		/// </summary>
		/// <param name="axes">Returns the Axes of the current text primitive</param>
		/// <param name="yFactor">Returns the scale factor for the Y-axis relative to the X-axis, usually 1</param>
		public static void GetCurPriTextAxes(out Axes axes, out double yFactor)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurPriTextAxes(out axes, out yFactor);
			if (status == 0) { ApiErrorException("Cad.GetCurPriTextAxes"); }
		}

		/// <summary>
		/// Gets a property of the current text primitive.
		/// </summary>
		/// <param name="setting">Identifies the property to get</param>
		/// <param name="value">Returns the value of the property</param>
		public static void GetCurPriTextProperty(string setting, out string value)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(1024);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetCurPriTextPropertyWF(setting, buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetCurPriTextProperty"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			value = buf.ToString();
		}

		/// <summary>
		/// Gets the type of the current primitive.
		/// </summary>
		/// <param name="priType">Returns the primitive type of the current primitive, 
		/// e.g. "line" or "polygon" etc.</param>
		public static void GetCurPriType(out string priType)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(128);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetCurPriTypeWF(buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetCurPriType"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			priType = buf.ToString();
		}

		/// <summary>
		/// Gets the volume of the current filled primitive.
		/// </summary>
		/// <param name="priVolume">Returns the volume of the primitive</param>
		public static void GetCurPriVolume(out double priVolume)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurPriVolume(out priVolume);
			if (status == 0) { ApiErrorException("Cad.GetCurPriVolume"); }
		}

		/// <summary>
		/// Gets the wrap of the current primitive.
		/// </summary>
		/// <param name="wrap">Returns True (1) if the current polygon is wrapping, otherwise False (0)</param>
		public static void GetCurPriWrap(out double wrap)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurPriWrap(out wrap);
			if (status == 0) { ApiErrorException("Cad.GetCurPriWrap"); }
		}

		/// <summary>
		/// Gets the project label of the current model.
		/// </summary>
		/// <param name="prjLabel">Returns the project label of the model, 
		/// or the empty string if no project label</param>
		public static void GetCurPrjLabel(out string prjLabel)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(128);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetCurPrjLabelWF(buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetCurPrjLabel"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			prjLabel = buf.ToString();
		}

		/// <summary>
		/// Is the current projection printed black?
		/// </summary>
		/// <returns>True (1) if the current projection is printed black, 
		/// False (0) if it is printed in colour</returns>
		public static bool GetCurProjectionBlackAndWhite()
		{
			MCad.CadClearErrors();
			int blackAndWhite = MCad.CadGetCurProjectionBlackAndWhite();
			if (blackAndWhite == -1) { ApiErrorException("Cad.GetCurProjectionBlackAndWhite"); }
			// Any non-zero value other than -1 is read as true.
			return (blackAndWhite != 0);
		}

		/// <summary>
		/// Gets the detail currently set for the current projection.
		/// </summary>
		/// <returns>The detail of the current projection</returns>
		public static Detail GetCurProjectionDetail()
		{
			MCad.CadClearErrors();
			int detail = MCad.CadGetCurProjectionDetail();
			if (detail == -1) { ApiErrorException("Cad.GetCurProjectionDetail"); }
			// The cast does not check that the value is a defined Detail member.
			return (Detail)detail;
		}

		/// <summary>
		/// Is the current projection expand view?
		/// </summary>
		/// <returns>True (1) if the current projection is expand views, False (0) if it is icons</returns>
		public static bool GetCurProjectionExpandView()
		{
			MCad.CadClearErrors();
			int expandView = MCad.CadGetCurProjectionExpandView();
			if (expandView == -1) { ApiErrorException("Cad.GetCurProjectionExpandView"); }
			// Any non-zero value other than -1 is read as true.
			return (expandView != 0);
		}

		/// <summary>
		/// Gets the extent of the current projection.
		/// </summary>
		/// <param name="lo">Returns the XYZ coords of the lower left corner of the extent of the current projection</param>
		/// <param name="hi">Returns the XYZ coords of the upper right corner of the extent of the current projection</param>
		public static void GetCurProjectionExtent(out Vector lo, out Vector hi)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurProjectionExtent(out lo, out hi);
			if (status == 0) { ApiErrorException("Cad.GetCurProjectionExtent"); }
		}

		/// <summary>
		/// Is the current projection shown with graffiti?
		/// </summary>
		/// <returns>The graffiti setting of the current projection</returns>
		public static ShowGraffiti GetCurProjectionGraffiti()
		{
			MCad.CadClearErrors();
			int graffiti = MCad.CadGetCurProjectionGraffiti();
			if (graffiti == -1) { ApiErrorException("Cad.GetCurProjectionGraffiti"); }
			// The cast does not check that the value is a defined ShowGraffiti member.
			return (ShowGraffiti)graffiti;
		}

		/// <summary>
		/// Reports the lines of sight of the current projection.
		/// </summary>
		/// <param name="eye">Returns the XYZ coords of the position from which the current projection is looked at,
		/// with 1 unit = 1 pixel</param>
		/// <param name="look">Returns the XYZ coords of the position to which the current projection is looked,
		/// with 1 unit = 1 pixel</param>
		/// <remarks>For an orthogonal projection, "eye" and "look" apply to any plane in the direction of view;
		/// for a perspective projection, "eye" and "look" apply to the focal plane.
		/// For a perspective projection, the line of sight "eye" to "look" is not the same as the
		/// direction of view.</remarks>
		public static void GetCurProjectionLOS(out Vector eye, out Vector look)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurProjectionLOS(out eye, out look);
			if (status == 0) { ApiErrorException("Cad.GetCurProjectionLOS"); }
		}

		/// <summary>
		/// Reports the perspective angle of the current projection.
		/// </summary>
		/// <param name="angle">Returns the angle of the current projection</param>
		public static void GetCurProjectionPerspAngle(out double angle)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurProjectionPerspAngle(out angle);
			if (status == 0) { ApiErrorException("Cad.GetCurProjectionPerspAngle"); }
		}

		/// <summary>
		/// Gets the render style of the current projection.
		/// </summary>
		/// <returns>The render style of the current projection</returns>
		public static HideMode GetCurProjectionRenderStyle()
		{
			MCad.CadClearErrors();
			int renderStyle = MCad.CadGetCurProjectionRenderStyle();
			if (renderStyle == -1) { ApiErrorException("Cad.GetCurProjectionRenderStyle"); }
			// The cast does not check that the value is a defined HideMode member.
			return (HideMode)renderStyle;
		}

		/// <summary>
		/// Gets the rotate angles (rotate & roll) of the current projection.
		/// </summary>
		/// <param name="rotation">Returns the rotate angle of the current projection in degrees from Plan view 
		/// positive anticlockwise (0 - 360)</param>
		/// <param name="roll">Returns the roll angle of the current projection in degrees from Plan view  
		/// positive towards you (-360 - 360)</param>
		public static void GetCurProjectionRotation(out double rotation, out double roll)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurProjectionRotation(out rotation, out roll);
			if (status == 0) { ApiErrorException("Cad.GetCurProjectionRotation"); }
		}
		
		/// <summary>
		/// Gets the parameters of a bounding box (cube or cross-section) sectioning of the current projection.
		/// </summary>
		/// <param name="centre">Returns the centre coords of the box, in model units, relative to the current altered origin</param>
		/// <param name="halfX">Returns the coords of the point at the centre of the right face,  in model units, 
		/// relative to the current altered origin</param>
		/// <param name="halfY">Returns the coords of the point at the centre of the front face, in model units, 
		/// relative to the current altered origin</param>
		/// <param name="halfZ">Returns the coords of the point at the centre of the top face, in model units, 
		/// relative to the current altered origin</param>
		public static void GetCurProjectionSectionCube(out Vector centre, out Vector halfX, out Vector halfY, out Vector halfZ)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurProjectionSectionCube(out centre, out halfX, out halfY, out halfZ);
			if (status == 0) { ApiErrorException("Cad.GetCurProjectionSectionCube"); }
		}

		/// <summary>
		/// Gets the parameters of the i'th plane of a planar sectioning of the current projection.
		/// </summary>
		/// <param name="iPlane">Specifies which plane, numbered from 1</param>
		/// <param name="pointInPlane">Returns the coords of a point in the plane, in model units, 
		/// relative to the current altered origin</param>
		/// <param name="normal">Returns the normal vector to the plane</param>
		public static void GetCurProjectionSectionPlane(int iPlane, out Vector pointInPlane, out Vector normal)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurProjectionSectionPlane(iPlane, out pointInPlane, out normal);
			if (status == 0) { ApiErrorException("Cad.GetCurProjectionSectionPlane"); }	
		}

		/// <summary>
		/// Gets the section settings of the current projection.
		/// </summary>
		/// <param name="closeCutFaces">Returns True if cut faces are to be closed, otherwise False</param>
		/// <param name="cutFaceMatstyle">Returns the matstyle name of the cut faces</param>
		/// <param name="cutFaceLinestyle">Returns the linestyle name of the cut faces</param>
		public static void GetCurProjectionSectionStyle(out bool closeCutFaces, out string cutFaceMatstyle, out string cutFaceLinestyle)
		{
			// The two buffers grow independently, and a single pass retries if either one looks
			// truncated.
			System.Text.StringBuilder bufMat = new System.Text.StringBuilder(256);
			System.Text.StringBuilder bufLin = new System.Text.StringBuilder(256);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				// closeCutFaces is written again on every retry, so its value comes from the last,
				// complete call.
				status = MCad.CadGetCurProjectionSectionStyleWF(out closeCutFaces, 
					bufMat, bufMat.Capacity, bufLin, bufLin.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetCurProjectionSectionStyle"); }
				// If both buffers are full on the same pass, both double before the next call.
				if (bufMat.Length >= bufMat.Capacity-1) { bufMat.Capacity = bufMat.Capacity*2; allOk = false; }
				if (bufLin.Length >= bufLin.Capacity-1) { bufLin.Capacity = bufLin.Capacity*2; allOk = false; }
			} while ( ! allOk );
			cutFaceMatstyle = bufMat.ToString();
			cutFaceLinestyle = bufLin.ToString();
		}

		
		/// <summary>
		/// Gets the ODBC connection string specified by the link class diagram link.
		/// </summary>
		/// <param name="nameOfLink">The name of the link class diagram link, e.g use "LINK1" to get 
		/// the connection string of the LINK1 of the class diagram. An empty string accesses model 
		/// level ("model" - implicit schema) link. The case of the text is ignored.</param>
		/// <param name="connection">A string specifying the connection string</param>
		public static void GetDatabaseLink(string nameOfLink, out string connection)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(1024);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetDatabaseLinkWF(nameOfLink, buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetDatabaseLink"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			connection = buf.ToString();
		}

		/// <summary>
		/// Gets the section type of the current projection.
		/// </summary>
		/// <param name="numPlanes">Returns How many planes are in a planar sectioning, 
		/// otherwise zero for a bounding box</param>
		/// <returns>The section type of the current projection</returns>
		public static SectionType GetCurProjectionSectionType(out int numPlanes)
		{
			MCad.CadClearErrors();
			int sectionType = MCad.CadGetCurProjectionSectionType(out numPlanes);
			if (sectionType == -1) { ApiErrorException("Cad.GetCurProjectionSectionType"); }
			// numPlanes is still assigned by the native call even when this method throws.
			return (SectionType)sectionType;
		}

		/// <summary>
		/// Gets the standard direction of the current projection. Usually a standard direction.
		/// </summary>
		/// <returns>The standard direction of the current projection</returns>
		public static ProjDirn GetCurProjectionStandardDirection()
		{
			MCad.CadClearErrors();
			int projDirn = MCad.CadGetCurProjectionStandardDirection();
			if (projDirn == -1) { ApiErrorException("Cad.GetCurProjectionStandardDirection"); }
			return (ProjDirn)projDirn;
		}

		/// <summary>
		/// Gets the type of the current projection.
		/// </summary>
		/// <returns>The projection type, PERSP for perspective, PLANSP for plan space or model space, 
		/// ORTHO for orthogonal</returns>
		public static Proj GetCurProjectionType()
		{
			MCad.CadClearErrors();
			int proj = MCad.CadGetCurProjectionType();
			if (proj == -1) { ApiErrorException("Cad.GetCurProjectionType"); }
			// The cast does not check that the value is a defined Proj member.
			return (Proj)proj;
		}

		/// <summary>
		/// Reports the current projection zoom extent.
		/// </summary>
		/// <param name="xlo">Returns the X coord of the lower left corner</param>
		/// <param name="ylo">Returns the Y coord of the lower left corner</param>
		/// <param name="xhi">Returns the X coord of the upper right corner</param>
		/// <param name="yhi">Returns the Y coord of the upper right corner</param>
		public static void GetCurProjectionZoomExtent(out double xlo, out double ylo, out double xhi, out double yhi)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetCurProjectionZoomExtent(out xlo, out ylo, out xhi, out yhi);
			if (status == 0) { ApiErrorException("Cad.GetCurProjectionZoomExtent"); }
		}

		/// <summary>
		/// Returns the pathname of the entity map most recently used, 
		/// whatever the drawing's current status is.
		/// </summary>
		/// <param name="filename">Returns the pathname of the entity map file</param>
		[Obsolete("As of version 4.3K, CadGetEntityMapName is deprecated in favour of CadGetEntityMap. " +
				"The two functions are identical. New programs should therefore use CadGetEntityMap " +
				"instead, since support for CadGetEntityMapName will be dropped in the next major version of MGDS.")]
		public static void GetEntityMapName(out string filename)
		{
			// Path-sized text starts at WIN_MAX_PATH and doubles the same way as the other buffers
			// if it fills up.
			System.Text.StringBuilder buf = new System.Text.StringBuilder(WIN_MAX_PATH);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetEntityMapNameWF(buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetEntityMapName"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( !allOk );
			filename = buf.ToString();
		}

		/// <summary>
		/// Gets the extent origin of the current model.
		/// </summary>
		/// <param name="org">Returns the extent origin of the current model</param>
		public static void GetExtentOrigin(out Vector org)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetExtentOrigin(out org);
			if (status == 0) { ApiErrorException("Cad.GetExtentOrigin"); }
		}

		/// <summary>
		/// Gets the extent size of the current model.
		/// </summary>
		/// <param name="extSize">Returns the extent size of the current model</param>
		public static void GetExtentSize(out double extSize)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetExtentSize(out extSize);
			if (status == 0) { ApiErrorException("Cad.GetExtentSize"); }
		}

		/// <summary>
		/// Returns the number of points in the current loop of the current face.
		/// </summary>
		/// <returns>The number of points in the current loop of the current face</returns>
		public static int GetFaceLoopNP()
		{
			MCad.CadClearErrors();
			int nPoints = MCad.CadGetFaceLoopNP();
			if (nPoints == -1) { ApiErrorException("Cad.GetFaceLoopNP"); }
			return nPoints;
		}

		/// <summary>
		/// Gets all the points of the current loop of the current face.
		/// </summary>
		/// <param name="nPoints">Number of XYZ vectors to get</param>
		/// <param name="pointArray">Returns an array of XYZ vectors of the current loop of the current face</param>
		public static unsafe void GetFaceLoopPts(int nPoints, Vector[] pointArray)
		{
			// The array must hold at least nPoints entries before it is pinned, because the native
			// side may write up to that many.
			if (pointArray.Length < nPoints) { ApiArraySizeError("Cad.GetFaceLoopPts", "pointArray"); }
			MCad.CadClearErrors();
			int status;
			fixed (Vector* pin_pointArray = pointArray)
			{
				status = MCad.CadGetFaceLoopPts(nPoints, pin_pointArray);
			}
			if (status == 0) { ApiErrorException("Cad.GetFaceLoopPts"); }
		}

		/// <summary>
		/// Gets the vertices of the current loop of the current face.
		/// </summary>
		/// <param name="nVertices">Number of indices to get</param>
		/// <param name="vertexArray">Returns an array of indices to point numbers of the current face</param>
		public static unsafe void GetFaceLoopVertices(int nVertices, int[] vertexArray)
		{
			// The array must hold at least nVertices entries before it is pinned, because the
			// native side may write up to that many.
			if (vertexArray.Length < nVertices) { ApiArraySizeError("Cad.GetFaceLoopVertices", "vertexArray"); }
			MCad.CadClearErrors();
			int status;
			fixed (int* pin_vertexArray = vertexArray)
			{
				status = MCad.CadGetFaceLoopVertices(nVertices, pin_vertexArray);
			}
			if (status == 0) { ApiErrorException("Cad.GetFaceLoopVertices"); }
		}

		/// <summary>
		/// Returns the number of loops of the current face.
		/// </summary>
		/// <returns>The number of loops of the current face</returns>
		public static int GetFaceNumLoops()
		{
			MCad.CadClearErrors();
			int numLoops = MCad.CadGetFaceNumLoops();
			if (numLoops == -1) { ApiErrorException("Cad.GetFaceNumLoops"); }
			return numLoops;
		}

		/// <summary>
		/// Reports an event chosen by the user from a free menu.
		/// </summary>
		/// <param name="nEvent">Event number on the free submenu</param>
		/// <returns>1..15 = event number of the chosen menu etc.</returns>
		public static int GetFreeMenuEvent(int nEvent)
		{
			MCad.CadClearErrors();
			int freeEvent = MCad.CadGetFreeMenuEvent(nEvent);
			// Zero is treated as failure here, so a successful call never returns 0.
			if (freeEvent == 0) { ApiErrorException("Cad.GetFreeMenuEvent"); }
			return freeEvent;
		}

		/// <summary>
		/// Reports an event chosen by the user from a free toolbar.
		/// </summary>
		/// <param name="nEvent">Corresponds to the <i>int button</i> argument of a 
		/// CadFreeSetToolbarButton() call</param>
		/// <returns>Returns any non-negative value corresponding to the chosen toolbar, 
		/// or else a negative value corresponding to a button on a standard toolbar, 
		/// 0 if nothing chosen, or -1 on error</returns>
		public static int GetFreeToolbarEvent(int nEvent)
		{
			MCad.CadClearErrors();
			int freeEvent = MCad.CadGetFreeToolbarEvent(nEvent);
			// Zero means that nothing was chosen and is returned as a normal result, while only
			// -1 throws.
			if (freeEvent == -1) { ApiErrorException("Cad.GetFreeToolbarEvent"); }
			return freeEvent;
		}

		/// <summary>
		/// Gets the on/off state of an Infill Information button.
		/// </summary>
		/// <param name="button">Specifies the button to get</param>
		/// <returns>True (1) if the button is on, False (0) if the button is off</returns>
		public static bool GetInfoBarButton(InfoBar button)
		{
			MCad.CadClearErrors();
			int onOff = MCad.CadGetInfoBarButton(button);
			if (onOff == -1) { ApiErrorException("Cad.GetInfoBarButton"); }
			// Any non-zero value other than -1 is read as true.
			return (onOff != 0);
		}

		/// <summary>
		/// Gets the nine judliff points of the current object.
		/// </summary>
		/// <param name="pointArray9">Returns an array of XYZ vectors of the current judliff points of 
		/// the current object, six edge points, and three extreme edge points.</param>
		public static unsafe void GetJustPts(Vector[] pointArray9)
		{
			// Nine entries is a fixed minimum because the native call is given no count and writes
			// nine points.
			if (pointArray9.Length < 9) { ApiArraySizeError("Cad.GetJustPts", "pointArray9"); }
			MCad.CadClearErrors();
			int status;
			fixed (Vector* pin_pointArray = pointArray9)
			{
				status = MCad.CadGetJustPts(pin_pointArray);
			}
			if (status == 0) { ApiErrorException("Cad.GetJustPts"); }
		}

		/// <summary>
		/// Get the layer of a given child from its layer link number.
		/// </summary>
		/// <param name="llink">The layer link number of the parent layer (of the object with llink=0).
		/// If the child is on a phase, then this argument must be the layer link
		/// number of the layer containing the phase.</param>
		/// <param name="olink">The link number of a child layer or a child phase</param>
		/// <returns>The layer number (a layer containing the child layer or child phase)
		/// starting from zero, -1 if none found, or -2 for an error</returns>
		public static int GetLayerOfChild(int llink, int olink)
		{
			MCad.CadClearErrors();
			int layer = MCad.CadGetLayerOfChild(llink, olink);
			// Only -2 throws, so -2 never reaches the caller, while -1 (none found) is returned
			// without an exception.
			if (layer == -2) { ApiErrorException("Cad.GetLayerOfChild"); }
			return layer;
		}

		/// <summary>
		/// Gets the layer holding the parent of a specified object (indirectly), together 
		/// with the parent's link number.
		/// </summary>
		/// <param name="llink">The link number of an object's layer. If the object is on a phase,
		/// and this phase is a "listed" phase of the matplanes, then this argument can resolve 
		/// the listed phase to its parent</param>
		/// <param name="olink">The parent's link number</param>
		/// <returns>The layer number holding the parent (starting from 0), -1 if no parent, 
		/// or -2 for an error</returns>
		public static int GetLayerOfParent(int llink, out int olink)
		{
			MCad.CadClearErrors();
			int layer = MCad.CadGetLayerOfParent(llink, out olink);
			// Only -2 throws, so -2 never reaches the caller, while -1 (no parent) is returned
			// without an exception. olink is still assigned by the native call when this throws.
			if (layer == -2) { ApiErrorException("Cad.GetLayerOfParent"); }
			return layer;
		}

		/// <summary>
		/// Returns the materials substitutions State of the current Model.
		/// </summary>
		/// <returns>The material substitution state of the current model</returns>
		public static MatSubs GetMaterialSubs()
		{
			MCad.CadClearErrors();
			int matSubs = MCad.CadGetMaterialSubs();
			if (matSubs == -1) { ApiErrorException("Cad.GetMaterialSubs"); }
			// The cast does not check that the value is a defined MatSubs member.
			return (MatSubs)matSubs;
		}

		/// <summary>
		/// Gets the size of the display frame of the DataCAD MDI area.
		/// </summary>
		/// <param name="width">Returns the floor width of the display frame in pixels</param>
		/// <param name="height">Returns the floor height of the display frame in pixels</param>
		public static void GetMDISize(out int width, out int height)
		{
			MCad.CadClearErrors();
			int status = MCad.CadGetMDISize(out width, out height);
			if (status == 0) { ApiErrorException("Cad.GetMDISize"); }
		}

		/// <summary>
		/// Gets definition of a structure mnemonic.
		/// </summary>
		/// <param name="mnem">The mnemonic, e.g. ":GWIDTH"</param>
		/// <param name="attType">Specifies the type of the required attribute; A = Alphanumeric, 
		/// F = Decimal, I = Integer, L = Alphanumeric list, S = Serial</param>
		/// <param name="maxNumList">Maximum number of entries in the list or string to be input. 
		/// 1 for arbitrary length</param>
		/// <param name="min">Minimum allowed value</param>
		/// <param name="max">Maximum allowed value</param>
		/// <param name="prompt">Prompt to appear on the input line</param>
		/// <param name="wordlist">List of allowed words, comma delimited</param>
		public static void GetMnemDefLV(string mnem, out AttributeType attType, out int maxNumList, 
			out int min, out int max, out string prompt, out string wordlist)
		{
			// The prompt and word-list buffers start at different sizes and each doubles on its
			// own.
			System.Text.StringBuilder bufProm = new System.Text.StringBuilder(256);
			System.Text.StringBuilder bufWord = new System.Text.StringBuilder(128);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				// The out values for attType, maxNumList, min and max are overwritten on every
				// retry, so they come from the last, complete call.
				status = MCad.CadGetMnemDefLVWF(mnem, out attType, out maxNumList, out min, out max, 
					bufProm, bufProm.Capacity, bufWord, bufWord.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetMnemDefLV"); }
				// If both buffers are full on the same pass, both double before the next call.
				if (bufProm.Length >= bufProm.Capacity-1) { bufProm.Capacity = bufProm.Capacity*2; allOk = false; }
				if (bufWord.Length >= bufWord.Capacity-1) { bufWord.Capacity = bufWord.Capacity*2; allOk = false; }
			} while ( ! allOk );
			prompt = bufProm.ToString();
			wordlist = bufWord.ToString();
		}

		/// <summary>
		/// Gets the mnemonics of the entire model.
		/// </summary>
		/// <param name="mnem">A comma seperated list of the mnemonics of the entire model. The case of the text is ignored.</param>
		public static void GetMnemonics(out string mnem)
		{
			System.Text.StringBuilder buf = new System.Text.StringBuilder(1024);
			int status;
			bool allOk;
			do
			{
				allOk = true;
				MCad.CadClearErrors();
				status = MCad.CadGetMnemonicsWF(buf, buf.Capacity);
				if (status == 0) { ApiErrorException("Cad.GetMnemonics"); }
				if (buf.Length >= buf.Capacity-1) { buf.Capacity = buf.Capacity*2; allOk = false; }
			} while ( ! allOk );
			mnem = buf.ToString();
		}

		/// <summary>
		/// Gets the number of mnemonics.
		/// </summary>
		/// <returns>The number of mnemonics</returns>
		public static int GetNumMnemDefs()
		{
			MCad.CadClearErrors();
			int nmnem = MCad.CadGetNumMnemDefs();
			if (nmnem == -1) { ApiErrorException("Cad.GetNumMnemDefs"); }
			return nmnem;
		}

		/// <summary>
		/// Gets the number of selected objects.
		/// </summary>
		/// <returns>The total number of objects in the selection set, counting only top level objects, 
		/// zero if none selected, or -1 on error</returns>
		public static int GetNumSelObj()
		{
			MCad.CadClearErrors();
			int nsel = MCad.CadGetNumSelObj();
			// Zero means that nothing is selected and is returned as a normal result, while only
			// -1 throws.
			if (nsel == -1) { ApiErrorException("Cad.GetNumSelObj"); }
			return nsel;
		}
		#endregion Get methods
	}
}
