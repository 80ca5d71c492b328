/*
 * Wraps native CAD calls as static methods that turn failure return codes into a CadException.
 * Each public method clears the native error state, makes one native call through MCad, then
 * checks the return value. Most treat 0 as failure, CreatePolygons and CurObjIsVirtual treat -1 as
 * failure, and yes/no queries whose 0 means "no" throw only if the native side recorded an error.
 * All native-error throwing goes through DoErrorException, which gathers the native error text and
 * the list of error codes that occurred. Methods taking arrays check their lengths first and throw
 * through ApiArraySizeError before any native state is touched.
 */
using System;
using System.Security;
using System.Text;
using System.Runtime.InteropServices;

namespace Dravarel.MGDS
{
    /// <summary>
    /// class to provide static access to DLS functions
    /// </summary>
    public partial class Cad
    {
        /// <summary>
        /// Fixed lengths and buffer sizes. Because they are private members of a partial class,
        /// every part of Cad can use them, not only this one.
        /// </summary>
        private const int MB_MAX_LEN = 5;
        private const int LAYER_NAME_BUFSIZE = 256;
        private const int INCLUSION_LIST_BUFSIZE = 1024;
        private const int MAX_LABEL_LENGTH = 128;
        private const int OBJECT_NAME_BUFSIZE = 256;
        private const int STYLE_NAME_BUFSIZE = 256;
        private const int MNEM_BUFSIZE = 1281;
        private const int MNEM_PROMPT_BUFSIZE = 1276;
        private const int MNEM_WORDLIST_BUFSIZE = 1276;
        private const int WIN_MAX_PATH = 261;
        private const int LONG_BUFSIZE = 65536;
        private const int MEDIUM_BUFSIZE = 1024;
        private const int SMALL_BUFSIZE = 128;
        private const int TINY_BUFSIZE = 32;

        /// <summary>
        /// private MGDSNet specific wrapper function for 
        /// DLS's extern "C" __declspec(DLLEXPORT) Cad_curPriText_WF
        /// causing a UTF16 unicode functions
        /// </summary>
        [DllImport("mgdslink11.dll", EntryPoint = "CadCurPriTextW")]
        private static extern int CadCurPriTextW
        (
            [MarshalAs(UnmanagedType.LPWStr)] String priText
        );

        /// <summary>
        /// private MGDSNet specific wrapper function for 
        /// DLS's extern "C" __declspec(DLLEXPORT) Cad_exportWF
        /// causing a UTF16 unicode functions
        /// </summary>
        [DllImport("mgdslink11.dll", EntryPoint = "CadExportWF")]
        private static extern int CadExportWF
        (
            [MarshalAs(UnmanagedType.LPWStr)] String fileName,
            [MarshalAs(UnmanagedType.LPWStr)] String formatOptions,
            [MarshalAs(UnmanagedType.LPWStr)] StringBuilder result_sb,
            int result_max
        );

        /// <summary>
        /// private MGDSNet specific wrapper function for 
        /// DLS's extern "C" __declspec(DLLEXPORT) Cad_getWarningsWF
        /// causing a UTF16 unicode functions
        /// </summary>
        [DllImport("mgdslink11.dll", EntryPoint = "CadGetWarningsWF")]
        private static extern int CadGetWarningsWF
        (
            [MarshalAs(UnmanagedType.LPWStr)] StringBuilder result_sb,
            int result_max
        );

        /// <summary>
        /// private MGDSNet specific wrapper function for 
        /// DLS's extern "C" __declspec(DLLEXPORT) Cad_importWF
        /// causing a UTF16 unicode functions
        /// </summary>
        [DllImport("mgdslink11.dll", EntryPoint = "CadImportWF")]
        private static extern int CadImportWF
        (
            [MarshalAs(UnmanagedType.LPWStr)] String fileName,
            [MarshalAs(UnmanagedType.LPWStr)] String formatOptions,
            [MarshalAs(UnmanagedType.LPWStr)] StringBuilder result_sb,
            int result_max
        );

        /// <summary>
        /// private MGDSNet specific wrapper function for 
        /// DLS's extern "C" __declspec(DLLEXPORT) Cad_openWF
        /// causing a UTF16 unicode functions
        /// </summary>
        [DllImport("mgdslink11.dll", EntryPoint = "CadOpenWF")]
        private static extern int CadOpenWF
        (
            [MarshalAs(UnmanagedType.LPWStr)] String fileName,
            [MarshalAs(UnmanagedType.LPWStr)] String formatOptions,
            [MarshalAs(UnmanagedType.LPWStr)] StringBuilder result_sb,
            int result_max
        );

        /// <summary>
        /// private MGDSNet specific wrapper function for 
        /// DLS's extern "C" __declspec(DLLEXPORT) Cad_printWF
        /// causing a UTF16 unicode functions
        /// </summary>
        [DllImport("mgdslink11.dll", EntryPoint = "CadPrintWF")]
        private static extern int CadPrintWF
        (
            [MarshalAs(UnmanagedType.LPWStr)] String formatOptions,
            [MarshalAs(UnmanagedType.LPWStr)] StringBuilder result_sb,
            int result_max
        );

        // The private constructor prevents external construction - this is
        // a "static" class

        private Cad() { }

        /// <summary>
        /// Convert a call to a DLS c api from defect to exception - 
        /// unless pass velvovoErrNum of 0, the wrong api has been called
        /// and an exception should be thrown regardless
        /// </summary>
        /// <param name="fn"></param>
        internal static void ApiErrorException(string fn)
        {
            // Passing 0 turns off the velvovoErrNum fallback. Because always is true, this call never
            // returns normally.
            DoErrorException(fn, true, 0);
        }

        /// <summary>
        /// Conerts a call to a DLS c api from defect to exception - 
        /// this version passes the appropaiate velvovoErrNum for formatting
        /// </summary>
        /// <param name="fn"></param>
        /// <param name="velvovoErrNum"></param>
        internal static void ApiErrorException(string fn, uint velvovoErrNum)
        {
            // velvovoErrNum is used only if the native error text comes back empty. This call never
            // returns normally.
            DoErrorException(fn, true, velvovoErrNum);
        }

        /// <summary>
        /// Convert an error in a DLS c api function to an exception IFF
        /// an error occurred - not all calls that result in and error
        /// occurring need to raise an exception, succcess is sometimes
        /// checked for with an error recovery mechanism, see Cad.CanUndo
        /// for example
        /// </summary>
        /// <param name="fn"></param>
        internal static void ApiErrorExceptionIfAny(string fn)
        {
            // With always false, DoErrorException returns quietly only when the native text call
            // succeeds with empty text and no errors were counted. If the text call itself fails,
            // msg becomes the application-error message, so this still throws unless that message
            // is empty.
            DoErrorException(fn, false, 0);
        }

        /// <summary>
        /// Thrown an exception able an error - fundamental implementation used
        /// by all error / exception functions, raises the exception if:
        /// (a) always is true or, (b) the returned message is non-blank or,
        /// (c) if one or more auxially errors occurred
        /// </summary>
        /// <param name="fn"></param>
        /// <param name="always"></param>
        /// <param name="velvovoErrNum"></param>
        private static unsafe void DoErrorException(string fn, bool always, uint velvovoErrNum)
        {
            // Builds the message in three tiers: the native error text, then the text for
            // velvovoErrNum, then message 215. The error codes are gathered separately, whichever text
            // was used.
            string msg;

            // 8 * 1024 gives a capacity of 8192 characters. sb.Capacity is passed as the limit so
            // the native side knows how much it may write.
            StringBuilder sb = new StringBuilder(8 * 1024);
            // A non-zero return means the text call succeeded and sb holds its text, which may be
            // empty. On 0 the application-error message is used, so the velvovoErrNum fallback
            // below is reached only if that message is empty.
            if (MCad.CadGetErrorTextWF(sb, sb.Capacity) != 0)
                msg = sb.ToString();
            else
                msg = VelvovoMessage.velvovoMsg(VelvovoMessage.IDS_VELVOVO_CADLINK_APP_ERROR);

            // msg can only be empty here if the text call succeeded but returned nothing. An
            // velvovoErrNum of 0 gives no substitute, so msg stays empty for the checks below.
            if ((msg.Length == 0) && (velvovoErrNum != 0))
                // use passed velvovoErrNum to format error message
                msg = VelvovoMessage.velvovoMsg(velvovoErrNum);

            // get the details of any errors that occurred - note we check for a return of 0 as indicative
            // that *no additional* errors occurred, which is exactly what we want.
            int errorCount = MCad.CadGetNumErrorsOccurred();
            // The array holds two ints per reported error, so 3 errors give a 6-element array.
            // When errorCount is 0 this is an empty array rather than null, so CadException always
            // receives an array.
            int[] errorCodes = new int[2 * errorCount];
            // When nothing occurred, the native call is skipped and the empty array is never
            // pinned; pinning an empty array would give a null pointer.
            if (errorCount > 0)
            {
                // fixed pins errorCodes so the garbage collector cannot move it while native code
                // writes through pErrorCodes. The pointer is valid only inside this block.
                fixed (int* pErrorCodes = errorCodes)
                {
                    // errorCount is passed, not errorCodes.Length. The array was sized from
                    // errorCount above, so the two must stay in step. The return value of this
                    // call is not checked.
                    MCad.CadGetErrorsOccurred(pErrorCodes, errorCount);
                }
            }

            // Trace for ApiErrorExceptionIfAny after a "no" answer: always is false, the text call
            // succeeds with empty text and errorCount is 0, so nothing is thrown and the caller
            // returns false.
            if (always || (msg.Length > 0) || (errorCount != 0))
            {
                // Reached when always is true, the text call succeeded with empty text, and
                // velvovoErrNum was 0.
                if (msg.Length == 0)
                    msg = VelvovoMessage.velvovoMsg(VelvovoMessage.IDS_VELVOVO_CADLINK_APP_ERROR);   // "undefined error"

                // fn is the public wrapper name, such as "Cad.CanUndo", so the exception
                // identifies which API call failed, along with any codes that were gathered.
                throw new CadException(msg, fn, errorCodes);
            }
        }

        /// <summary>
        /// Encapsulate code to throw an exception if an array passed by the caller appears to be
        /// too short to hold the the data that the DLS c api function will attempt to place in it
        /// </summary>
        /// <param name="fn"></param>
        /// <param name="arrayParam"></param>
        private static void ApiArraySizeError(string fn, string arrayParam)
        {
            // The array-error message is a format string, and arrayParam such as "primArray" fills
            // its placeholder. An empty code array is passed because no native call was made.
            // Callers reach this before CadClearErrors, so native error state is left as it was.
            throw new CadException(String.Format(VelvovoMessage.velvovoMsg(VelvovoMessage.IDS_VELVOVO_CADLINK_ARRAY_ERROR), arrayParam),
                                   fn, new int[0]);
        }

        /// <summary>
        /// Every wrapper below follows the same pattern: clear native errors, make exactly one
        /// call, and treat a return of 0 as failure unless noted otherwise.
        /// </summary>
        public static void AddMenuCommand(string menuName, string cmdLine)
        {
            // Clearing first matters because DoErrorException reads the native error text and
            // error count. Without it, errors left by an earlier call would be reported against
            // this one, and ApiErrorExceptionIfAny could throw on a valid "no".
            MCad.CadClearErrors();
            int ret = MCad.CadAddMenuCommandW(menuName, cmdLine);
            // ApiErrorException always throws, so on a 0 return control never comes back normally
            // from this method.
            if (ret == 0)
                ApiErrorException("Cad.AddMenuCommand");
        }

        public static void AliasDefinition(AliasName aliasType, string nameOfAlias, string path, bool expandable)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadAliasDefinitionW(aliasType, nameOfAlias, path, expandable);
            if (ret == 0)
                ApiErrorException("Cad.AliasDefinition");
        }

        public static void AlignSelection()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadAlignSelection();
            if (ret == 0)
                ApiErrorException("Cad.AlignSelection");
        }

        /// <summary>
        /// Unlike most wrappers, this one hands the native return value back to the caller. Since 0
        /// throws, any value that is returned is non-zero.
        /// </summary>
        public static int ArcTo(Vector viaPos, Vector endPos)
        {
            MCad.CadClearErrors();
            // viaPos and endPos are this method's own copies of the caller's values; Vector is an
            // unmanaged value type, as the fixed pointers further down require. Passing them by
            // ref gives the native side their addresses, but any change it makes is not seen by
            // the caller.
            int ret = MCad.CadArcTo(ref viaPos, ref endPos);
            if (ret == 0)
                ApiErrorException("Cad.ArcTo");
            return ret;
        }

        public static void ArrayPathSel(Vector from, PriTriple primitive, Vector start, Vector endPath, int number, double separation, bool rotate)
        {
            MCad.CadClearErrors();
            // from, primitive, start and endPath are all by-value parameters passed on by ref, so
            // the caller's values are unchanged. number and separation are not range-checked here;
            // a value the native side rejects shows up only as a 0 return and an exception.
            int ret = MCad.CadArrayPathSel(ref from, ref primitive, ref start, ref endPath, number, separation, rotate);
            if (ret == 0)
                ApiErrorException("Cad.ArrayPathSel");
        }

        public static void ArrayPolarSel(Vector from, Vector centre, int number, double startAngle, double endAngle, bool rotate, bool whole)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadArrayPolarSel(ref from, ref centre, number, startAngle, endAngle, rotate, whole);
            if (ret == 0)
                ApiErrorException("Cad.ArrayPolarSel");
        }

        public static void ArrayRectSel(int numberx, int numbery, Vector spacing)
        {
            MCad.CadClearErrors();
            // numberx and numbery go through unchecked, so zero or negative counts reach the
            // native call as they are. spacing travels by ref like the other vector arguments.
            int ret = MCad.CadArrayRectSel(numberx, numbery, ref spacing);
            if (ret == 0)
                ApiErrorException("Cad.ArrayRectSel");
        }

        public static void AttDel(string mnemonic)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadAttDelW(mnemonic);
            if (ret == 0)
                ApiErrorException("Cad.AttDel");
        }

        public static void AttVal(string mnemonic, string attr)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadAttValW(mnemonic, attr);
            if (ret == 0)
                ApiErrorException("Cad.AttVal");
        }

        public static void AxesResynch()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadAxesResynch();
            if (ret == 0)
                ApiErrorException("Cad.AxesResynch");
        }

        public static void BulgeTo(double bulge, Vector pos)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadBulgeTo(bulge, ref pos);
            if (ret == 0)
                ApiErrorException("Cad.BulgeTo");
        }

        public static void BurnInCurInstance()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadBurnInCurInstance();
            if (ret == 0)
                ApiErrorException("Cad.BurnInCurInstance");
        }

        /// <summary>
        /// Redo availability is a yes/no answer where 0 means "no", so a 0 return is not an error
        /// by itself.
        /// </summary>
        public static bool CanRedo()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCanRedo();
            // ApiErrorExceptionIfAny throws only if the native side recorded error text or error
            // codes during this call; otherwise a 0 return simply becomes false.
            if (ret == 0)
                ApiErrorExceptionIfAny("Cad.CanRedo");
            // ret != 0 maps any non-zero value, not only 1, to true.
            return ret != 0;
        }

        /// <summary>
        /// Same scheme as CanRedo: a 0 return reads as false unless an error was recorded after
        /// CadClearErrors.
        /// </summary>
        public static bool CanUndo()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCanUndo();
            if (ret == 0)
                ApiErrorExceptionIfAny("Cad.CanUndo");
            return ret != 0;
        }

        public static void ClearUndo()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadClearUndo();
            if (ret == 0)
                ApiErrorException("Cad.ClearUndo");
        }

        public static void CloneCurLayer(string nameOfAlias, bool isTemp)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCloneCurLayerW(nameOfAlias, isTemp);
            if (ret == 0)
                ApiErrorException("Cad.CloneCurLayer");
        }

        public static void CloneSetWnd(bool cloneLayers)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCloneSetWnd(cloneLayers);
            if (ret == 0)
                ApiErrorException("Cad.CloneSetWnd");
        }

        public static System.Windows.Forms.DialogResult CloseFile(Save drgSave)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCloseFile(drgSave);
            if (ret == 0)
                ApiErrorException("Cad.CloseFile");
            // The non-zero native return and this method's name are passed to FN.DialogResult, and
            // its value is returned as a Windows Forms DialogResult.
            return FN.DialogResult(ret, "Cad.CloseFile");
        }

        public static void CloseSetWndOnly(Save drgSave)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCloseSetWndOnly(drgSave);
            if (ret == 0)
                ApiErrorException("Cad.CloseSetWndOnly");
        }

        public static void CloseView()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCloseView();
            if (ret == 0)
                ApiErrorException("Cad.CloseView");
        }

        public static void CloseWindow(Save drgSave)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCloseWindow(drgSave);
            if (ret == 0)
                ApiErrorException("Cad.CloseWindow");
        }

        public static void ClumpCurFace(int faceNum, int loopNum)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadClumpCurFace(faceNum, loopNum);
            if (ret == 0)
                ApiErrorException("Cad.ClumpCurFace");
        }

        /// <summary>
        /// As with CanUndo, a 0 return gives false rather than an exception unless the native side
        /// recorded an error.
        /// </summary>
        public static bool ClumpNextFace()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadClumpNextFace();
            if (ret == 0)
                ApiErrorExceptionIfAny("Cad.ClumpNextFace");
            return ret != 0;
        }

        /// <summary>
        /// Same 0-means-false scheme as ClumpNextFace, with errors surfacing only when recorded
        /// natively.
        /// </summary>
        public static bool ClumpScanFace()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadClumpScanFace();
            if (ret == 0)
                ApiErrorExceptionIfAny("Cad.ClumpScanFace");
            return ret != 0;
        }

        public static void ClumpSelection()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadClumpSelection();
            if (ret == 0)
                ApiErrorException("Cad.ClumpSelection");
        }

        /// <summary>
        /// pt is taken by ref and passed straight through, so the caller's own vector receives
        /// whatever the native call writes. This differs from CreateCuboid, whose vectors are local
        /// copies.
        /// </summary>
        public static void ConvNormToSet(ref Vector pt)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadConvNormToSet(ref pt);
            if (ret == 0)
                ApiErrorException("Cad.ConvNormToSet");
        }

        /// <summary>
        /// Same in-place scheme as ConvNormToSet: the caller's pt is passed by reference, not
        /// copied.
        /// </summary>
        public static void ConvSetToNorm(ref Vector pt)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadConvSetToNorm(ref pt);
            if (ret == 0)
                ApiErrorException("Cad.ConvSetToNorm");
        }

        public static void CopySelection()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCopySelection();
            if (ret == 0)
                ApiErrorException("Cad.CopySelection");
        }

        public static void CopySelectionNoOLE()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCopySelectionNoOLE();
            if (ret == 0)
                ApiErrorException("Cad.CopySelectionNoOLE");
        }

        public static void CreateAssembly(string objName, Vector pos)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateAssemblyW(objName, ref pos);
            if (ret == 0)
                ApiErrorException("Cad.CreateAssembly");
        }

        public static void CreateCircle(double x, double y, double r)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateCircle(x, y, r);
            if (ret == 0)
                ApiErrorException("Cad.CreateCircle");
        }

        public static void CreateCuboid(Vector pos1, Vector pos2)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateCuboid(ref pos1, ref pos2);
            if (ret == 0)
                ApiErrorException("Cad.CreateCuboid");
        }

        public static void CreateCylinder(Vector centre, double r1, double r2, double h)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateCylinder(ref centre, r1, r2, h);
            if (ret == 0)
                ApiErrorException("Cad.CreateCylinder");
        }

        public static void CreateFastDrawPhase(int llink, int colour, PhStat phaseStatus)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateFastDrawPhase(llink, colour, phaseStatus);
            if (ret == 0)
                ApiErrorException("Cad.CreateFastDrawPhase");
        }

        public static void CreateFile()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateFile();
            if (ret == 0)
                ApiErrorException("Cad.CreateFile");
        }

        /// <summary>
        /// If nameOfAlias is omitted, its default is forwarded to the native call; no check on
        /// either string is made here.
        /// </summary>
        public static void CreateLayer(string layName, string nameOfAlias = "")
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateLayerW(layName, nameOfAlias);
            if (ret == 0)
                ApiErrorException("Cad.CreateLayer");
        }

        public static void CreateFormattedText(string textStr, Vector pos, string options, double wrap)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateFormattedTextW(textStr, ref pos, options, wrap);
            if (ret == 0)
                ApiErrorException("Cad.CreateFormattedText");
        }

        public static void CreateLinkedLayer(int llink, int colour)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateLinkedLayer(llink, colour);
            if (ret == 0)
                ApiErrorException("Cad.CreateLinkedLayer");
        }

        public static void CreateMANFile()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateMANFile();
            if (ret == 0)
                ApiErrorException("Cad.CreateMANFile");
        }

        public static void CreateObject(string objName, Vector pos)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateObjectW(objName, ref pos);
            if (ret == 0)
                ApiErrorException("Cad.CreateObject");
        }

        public static void CreatePhase(int llink, int colour)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreatePhase(llink, colour);
            if (ret == 0)
                ApiErrorException("Cad.CreatePhase");
        }

        public static void CreatePhotoFromCurProjection(string sourceWnd, Vector lo, Vector hi, PhotoKeep constrain)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreatePhotoFromCurProjectionW(sourceWnd, ref lo, ref hi, constrain);
            if (ret == 0)
                ApiErrorException("Cad.CreatePhotoFromCurProjection");
        }

        public static void CreatePhotoLV(Quality quality, Vector eye, Vector look, double angle, double rot, DblExtent srcExt, string srcPhoto, DblExtent destExt)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreatePhotoLVW(quality, ref eye, ref look, angle, rot, ref srcExt, srcPhoto, ref destExt);
            if (ret == 0)
                ApiErrorException("Cad.CreatePhotoLV");
        }

        /// <summary>
        /// Failure here is -1, so 0 and other values are valid results and are returned to the
        /// caller.
        /// </summary>
        public static unsafe int CreatePolygons(string objName, int nPrims, PriTriple[] primArray, double tolerance)
        {
            // The length check runs before CadClearErrors and the native call: nPrims 5 with a
            // 4-element array throws at once, while a longer array passes. A null primArray throws
            // NullReferenceException at this check.
            if (primArray.Length < nPrims)
                ApiArraySizeError("Cad.CreatePolygons", "primArray");

            MCad.CadClearErrors();
            int ret;
            // Pinning keeps primArray in place for the call. An empty array gives a null pointer,
            // which can reach the native side when nPrims is 0 or less, because the length check
            // then passes.
            fixed (PriTriple* pPrims = primArray)
            {
                ret = MCad.CadCreatePolygonsW(objName, nPrims, pPrims, tolerance);
            }
            // -1, not 0, is the failure value here. The caller receives every other return
            // unchanged.
            if (ret == -1)
                ApiErrorException("Cad.CreatePolygons");
            return ret;
        }

        public static void CreateProject(string projfile, string desc)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateProjectW(projfile, desc);
            if (ret == 0)
                ApiErrorException("Cad.CreateProject");
        }

        public static void CreateProjectFromTemplate(string tmplt, string projfile, string desc)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateProjectFromTemplateW(tmplt, projfile, desc);
            if (ret == 0)
                ApiErrorException("Cad.CreateProjectFromTemplate");
        }

        public static void CreateRasterRect(string srcImage, DblExtent placement)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateRasterRectW(srcImage, ref placement);
            if (ret == 0)
                ApiErrorException("Cad.CreateRasterRect");
        }

        /// <summary>
        /// cdeReservedForClipping is forwarded by ref like placement in CreateRasterRect. It is a
        /// by-value parameter, so nothing the native side writes to it returns to the caller.
        /// </summary>
        public static void CreateRasterRes(string srcImage, double dpi, Vector centre, double rotation, DblExtent cdeReservedForClipping)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateRasterResW(srcImage, dpi, ref centre, rotation, ref cdeReservedForClipping);
            if (ret == 0)
                ApiErrorException("Cad.CreateRasterRes");
        }

        public static void CreateRaster(string srcImage, double dpiX, double dpiY, Vector centre, double rotation, string options)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateRasterW(srcImage, dpiX, dpiY, ref centre, rotation, options);
            if (ret == 0)
                ApiErrorException("Cad.CreateRaster");
        }

        public static void CreateSphere(Vector centre, double r)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateSphere(ref centre, r);
            if (ret == 0)
                ApiErrorException("Cad.CreateSphere");
        }

        /// <summary>
        /// The non-zero native return is passed back to the caller; a 0 return throws instead.
        /// </summary>
        public static int CreateTempLayer(string layName)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateTempLayerW(layName);
            if (ret == 0)
                ApiErrorException("Cad.CreateTempLayer");
            return ret;
        }

        public static void CreateText(string newText, Vector pos)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateTextW(newText, ref pos);
            if (ret == 0)
                ApiErrorException("Cad.CreateText");
        }

        public static void CreateTextEx(string textStr, Vector pos, string options)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateTextExW(textStr, ref pos, options);
            if (ret == 0)
                ApiErrorException("Cad.CreateTextEx");
        }

        public static void CreateWindow()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateWindow();
            if (ret == 0)
                ApiErrorException("Cad.CreateWindow");
        }

        public static void CreateWnd()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateWnd();
            if (ret == 0)
                ApiErrorException("Cad.CreateWnd");
        }

        public static void CreateWndFromCurProjection()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateWndFromCurProjection();
            if (ret == 0)
                ApiErrorException("Cad.CreateWndFromCurProjection");
        }

        /// <summary>
        /// All seven strings are forwarded in order with no null or empty check here, so the native
        /// call alone decides what it accepts.
        /// </summary>
        public static void CreateWorkspace(string projfile, string wsfile, string desc, string layerAlias, string windowAlias, string rasterAlias, string libraryAlias)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCreateWorkspaceW(projfile, wsfile, desc, layerAlias, windowAlias, rasterAlias, libraryAlias);
            if (ret == 0)
                ApiErrorException("Cad.CreateWorkspace");
        }

        public static void CurLayFromSet()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurLayFromSet();
            if (ret == 0)
                ApiErrorException("Cad.CurLayFromSet");
        }

        public static void CurLayLabel(string layLabel)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurLayLabelW(layLabel);
            if (ret == 0)
                ApiErrorException("Cad.CurLayLabel");
        }

        public static void CurLayLink(int curLayLink)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurLayLink(curLayLink);
            if (ret == 0)
                ApiErrorException("Cad.CurLayLink");
        }

        public static void CurLayName(string layName)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurLayNameW(layName);
            if (ret == 0)
                ApiErrorException("Cad.CurLayName");
        }

        public static void CurObjAxes(Vector orient)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurObjAxes(ref orient);
            if (ret == 0)
                ApiErrorException("Cad.CurObjAxes");
        }

        /// <summary>
        /// llink and olink go through as plain ints with no range check. A pair the native side
        /// rejects shows up only as a 0 return and an exception.
        /// </summary>
        public static void CurObject(int llink, int olink)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurObject(llink, olink);
            if (ret == 0)
                ApiErrorException("Cad.CurObject");
        }

        public static void CurObjFlash()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurObjFlash();
            if (ret == 0)
                ApiErrorException("Cad.CurObjFlash");
        }

        public static void CurObjFromSet()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurObjFromSet();
            if (ret == 0)
                ApiErrorException("Cad.CurObjFromSet");
        }

        public static void CurObjHook(Vector hook)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurObjHook(ref hook);
            if (ret == 0)
                ApiErrorException("Cad.CurObjHook");
        }

        /// <summary>
        /// Three-way result: -1 throws, 0 gives false, and any other value gives true.
        /// </summary>
        public static bool CurObjIsVirtual()
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurObjIsVirtual();
            if (ret == -1)
                ApiErrorException("Cad.CurObjIsVirtual");
            return ret != 0;
        }

        public static void CurObjLight(string light)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurObjLightW(light);
            if (ret == 0)
                ApiErrorException("Cad.CurObjLight");
        }

        public static void CurObjLink(int curObjLink)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurObjLink(curObjLink);
            if (ret == 0)
                ApiErrorException("Cad.CurObjLink");
        }

        /// <summary>
        /// copyObj, byScale and rotation go by value. The two vectors go by ref from this method's
        /// own copies, so the caller's from and moveTo are unchanged after the call.
        /// </summary>
        public static void CurObjMove(bool copyObj, Vector from, Vector moveTo, double byScale, double rotation)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurObjMove(copyObj, ref from, ref moveTo, byScale, rotation);
            if (ret == 0)
                ApiErrorException("Cad.CurObjMove");
        }

        public static void CurObjName(string objName)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurObjNameW(objName);
            if (ret == 0)
                ApiErrorException("Cad.CurObjName");
        }

        public static void CurObjRotate(Vector orient)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurObjRotate(ref orient);
            if (ret == 0)
                ApiErrorException("Cad.CurObjRotate");
        }

        public static void CurPhase(string phaseOption, string value)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPhaseW(phaseOption, value);
            if (ret == 0)
                ApiErrorException("Cad.CurPhase");
        }

        public static void CurPhaseColour(int colour)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPhaseColour(colour);
            if (ret == 0)
                ApiErrorException("Cad.CurPhaseColour");
        }

        public static void CurPhaseCStyle(string cstyleName)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPhaseCStyleW(cstyleName);
            if (ret == 0)
                ApiErrorException("Cad.CurPhaseCStyle");
        }

        public static void CurPhaseInc(string incList)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPhaseIncW(incList);
            if (ret == 0)
                ApiErrorException("Cad.CurPhaseInc");
        }

        public static void CurPhaseLabel(string phaseLabel)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPhaseLabelW(phaseLabel);
            if (ret == 0)
                ApiErrorException("Cad.CurPhaseLabel");
        }

        /// <summary>
        /// saveOld is a Save value, the same enum CloseFile takes, and is passed straight through.
        /// </summary>
        public static void CurPhaseLink(int llink, Save saveOld)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPhaseLink(llink, saveOld);
            if (ret == 0)
                ApiErrorException("Cad.CurPhaseLink");
        }

        public static void CurPhaseLStyle(string lstyleName)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPhaseLStyleW(lstyleName);
            if (ret == 0)
                ApiErrorException("Cad.CurPhaseLStyle");
        }

        /// <summary>
        /// This method returns false instead of throwing when the native call fails and
        /// AppError.InvalidPhaseNum was recorded as an MGDS error.
        /// </summary>
        public static bool CurPhaseNum(int phaseNum)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPhaseNum(phaseNum);
            // an invalid phase number is reported by returning false
            if (ret == 0 && MCad.CadErrorOccurred(AppErrorType.MGDS, AppError.InvalidPhaseNum) == 0)
                ApiErrorException("Cad.CurPhaseNum");
            // Trace: ret 0 with InvalidPhaseNum recorded makes CadErrorOccurred non-zero, so
            // nothing is thrown and the method returns false. ret 0 with any other failure throws.
            // A non-zero ret returns true.
            return ret != 0;
        }

        /// <summary>
        /// The Obsolete attribute flags callers, but the wrapper still runs the usual clear, call
        /// and check sequence.
        /// </summary>
        [Obsolete]
        public static void CurPhasePen(int pen)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPhasePen(pen);
            if (ret == 0)
                ApiErrorException("Cad.CurPhasePen");
        }

        public static void CurPhaseReNum(int phaseNum)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPhaseReNum(phaseNum);
            if (ret == 0)
                ApiErrorException("Cad.CurPhaseReNum");
        }

        public static void CurPhaseStatus(PhStat status)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPhaseStatus(status);
            if (ret == 0)
                ApiErrorException("Cad.CurPhaseStatus");
        }

        public static void CurPriBreak(Vector atPos)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPriBreak(ref atPos);
            if (ret == 0)
                ApiErrorException("Cad.CurPriBreak");
        }

        public static void CurPriFormattedText(string priText, string options)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPriFormattedTextW(priText, options);
            if (ret == 0)
                ApiErrorException("Cad.CurPriFormattedText");
        }

        public static void CurPriGlue(int llink, int olink, int plink)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPriGlue(llink, olink, plink);
            if (ret == 0)
                ApiErrorException("Cad.CurPriGlue");
        }

        /// <summary>
        /// fromPos and toPos are this method's copies passed by ref. The three link ints are
        /// forwarded unchecked, in the same order CurPrimitive takes them.
        /// </summary>
        public static void CurPriIntersect(Vector fromPos, int llink, int olink, int plink, Vector toPos)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPriIntersect(ref fromPos, llink, olink, plink, ref toPos);
            if (ret == 0)
                ApiErrorException("Cad.CurPriIntersect");
        }

        public static void CurPriJoin(Vector fromPos, int llink, int olink, int plink, Vector toPos)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPriJoin(ref fromPos, llink, olink, plink, ref toPos);
            if (ret == 0)
                ApiErrorException("Cad.CurPriJoin");
        }

        public static void CurPriLinestyle(string lstyle)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPriLinestyleW(lstyle);
            if (ret == 0)
                ApiErrorException("Cad.CurPriLinestyle");
        }

        public static void CurPriLink(int plink)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPriLink(plink);
            if (ret == 0)
                ApiErrorException("Cad.CurPriLink");
        }

        public static void CurPrimitive(int llink, int olink, int plink)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPrimitive(llink, olink, plink);
            if (ret == 0)
                ApiErrorException("Cad.CurPrimitive");
        }

        public static void CurPriMove(bool copyPri, Vector from, Vector moveTo, double byScale, double rotation)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPriMove(copyPri, ref from, ref moveTo, byScale, rotation);
            if (ret == 0)
                ApiErrorException("Cad.CurPriMove");
        }

        /// <summary>
        /// This shorter overload passes null for both the bulge and axis pointers, so only the
        /// points reach the native call and no other array is checked.
        /// </summary>
        public static unsafe void CurPriPolyline(int nPoints, Vector[] pointArray)
        {
            // The check runs before any native state is touched. A longer array is accepted, and a
            // null one throws NullReferenceException here.
            if (pointArray.Length < nPoints)
                ApiArraySizeError("Cad.CurPriPolyline", "pointArray");

            MCad.CadClearErrors();
            int ret;
            // pPoints is valid only inside the fixed block, so the native call has to be made
            // there.
            fixed (Vector* pPoints = pointArray)
            {
                ret = MCad.CadCurPriPolyline(nPoints, pPoints, null, null);
            }
            if (ret == 0)
                ApiErrorException("Cad.CurPriPolyline");
        }

        /// <summary>
        /// bulgeArray and axisArray each need at least nPoints - 1 entries, so 5 points need 4
        /// bulges and 4 axes. With nPoints 0 the limit is -1 and any array passes.
        /// </summary>
        public static unsafe void CurPriPolyline(int nPoints, Vector[] pointArray, double[] bulgeArray, Vector[] axisArray)
        {
            // The checks run in the order points, bulges, axes, so the first short array is the
            // one named in the exception.
            if (pointArray.Length < nPoints)
                ApiArraySizeError("Cad.CurPriPolyline", "pointArray");
            if (bulgeArray.Length < nPoints - 1)
                ApiArraySizeError("Cad.CurPriPolyline", "bulgeArray");
            if (axisArray.Length < nPoints - 1)
                ApiArraySizeError("Cad.CurPriPolyline", "axisArray");

            MCad.CadClearErrors();
            int ret;
            // The three fixed statements nest so that all three arrays are pinned at once for the
            // single native call.
            fixed (Vector* pPoints = pointArray)
            {
                fixed (double* pBulges = bulgeArray)
                {
                    fixed (Vector* pAxes = axisArray)
                    {
                        ret = MCad.CadCurPriPolyline(nPoints, pPoints, pBulges, pAxes);
                    }
                }
            }
            // Both overloads throw under the same name, "Cad.CurPriPolyline", so the exception
            // does not show which overload failed.
            if (ret == 0)
                ApiErrorException("Cad.CurPriPolyline");
        }

        public static void CurPriRotate(Vector orient)
        {
            MCad.CadClearErrors();
            // orient is a by-value parameter passed on by ref, as in CurObjRotate, so the caller's
            // vector is not changed.
            int ret = MCad.CadCurPriRotate(ref orient);
            if (ret == 0)
                ApiErrorException("Cad.CurPriRotate");
        }

        /// <summary>
        /// smooth goes through unchecked; any value the native side rejects shows only as a 0
        /// return and an exception.
        /// </summary>
        public static void CurPriSmooth(double smooth)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPriSmooth(smooth);
            if (ret == 0)
                ApiErrorException("Cad.CurPriSmooth");
        }

        public static void CurPriSmoothLine(bool copyPri, string options)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPriSmoothLineW(copyPri, options);
            if (ret == 0)
                ApiErrorException("Cad.CurPriSmoothLine");
        }

        /// <summary>
        /// The last wrapper follows the same pattern: clear errors, make the one call, and throw on
        /// 0.
        /// </summary>
        public static void CurPriStyle(string lstyle)
        {
            MCad.CadClearErrors();
            int ret = MCad.CadCurPriStyleW(lstyle);
            if (ret == 0)
                ApiErrorException("Cad.CurPriStyle");
        }
    }
}
