/*
 * Exposes a large native command set to managed code as static extern methods, each bound by
 * DllImport to the same native DLL with CharSet.Unicode, so every string crosses as UTF-16 and
 * every call hands back its native int result untouched. No managed code runs between caller and
 * native function, so nothing here checks an argument, and every buffer size, array length and
 * pointer lifetime is the caller's duty. Text results come back through a StringBuilder paired
 * with an int capacity argument, while bulk points, links and codes travel through raw pointers
 * paired with a count, which callers must pin inside an unsafe context. Several families split
 * into a start call that takes a filter and a next call that takes none, so the next call can only
 * continue from what the start call set up. Because the class is internal, these raw bindings are
 * reachable only from within the same assembly.
 */
using System.Runtime.InteropServices;
using System.Text;
using static Dravarel.MGDS.Cad;

namespace Dravarel.MGDS
{
    /// <summary>
    /// MicroGDS API "cad" group functions and subsidiary functions.
    /// </summary>

    // The following line stops FxCop for Dravarel.MGDS.CAD not being
    // distinct when ignoring case
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Naming",
      "CA1710:IdentifiersShouldHaveCorrectSuffix")]

    internal partial class MCad
    {
        // this group of functions
        #region cad functions

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadAddMenuCommandW(
          string menuName,
          string cmdLine);

        /// <summary>
        /// aliasType is an enum and crosses as its underlying integer value, while expandable is a
        /// C# bool, which default marshalling sends as a four-byte Win32 BOOL rather than a single
        /// byte.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadAliasDefinitionW(
          AliasName aliasType, string nameOfAlias, string path, bool expandable);

        /// <summary>
        /// Takes no arguments, so whatever it acts on must already be in place on the native side
        /// before the call; the int result is the only report of what happened.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadAlignSelection();

        /// <summary>
        /// Both points go by address and are marked [In] as input for the native side; because they
        /// are ref parameters, callers must pass assignable variables or fields, never properties
        /// or literals.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadArcTo([In] ref Vector viaPos, [In] ref Vector endPos);

        /// <summary>
        /// PriTriple is passed here by address as a single struct, whereas most other members take
        /// PriTriple only through a raw pointer with a count; rotate crosses as a four-byte BOOL
        /// and number as a plain int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadArrayPathSel(
          [In] ref Vector from, [In] ref PriTriple primitive, [In] ref Vector start,
          [In] ref Vector endPath, int number, double separation, bool rotate);

        /// <summary>
        /// startAngle and endAngle are plain doubles with no unit conversion in between, so they
        /// reach the native side in whatever unit the caller supplies; both trailing flags cross as
        /// four-byte BOOLs.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadArrayPolarSel(
          [In] ref Vector from, [In] ref Vector centre, int number, double startAngle,
          double endAngle, bool rotate, bool whole);

        /// <summary>
        /// The two int counts travel by value, while spacing goes by address as one Vector, so the
        /// spacing is carried separately from the counts.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadArrayRectSel(
          int numberx, int numbery, [In] ref Vector spacing);

        /// <summary>
        /// A null mnemonic is marshalled as a null pointer, not replaced with any default here;
        /// what the native side does with it decides the int result.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadAttDelW(string mnemonic);

        /// <summary>
        /// Both strings travel one way only; a string parameter cannot carry text back to the
        /// caller, which is why the read counterpart CadGetAttValWF uses a StringBuilder instead.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadAttValW(string mnemonic, string attr);

        /// <summary>
        /// Nothing here throws on a failure code, so the returned int is the only signal that the
        /// call did not take effect.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadAxesResynch();

        /// <summary>
        /// The bulge double comes before the target position; since the two types differ, passing
        /// them in the wrong order fails to compile rather than misbehaving at run time.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadBulgeTo(double bulge, [In] ref Vector pos);

        /// <summary>
        /// Takes none of the file, layer or object arguments that CadSetCurInstanceW and
        /// CadGetCurInstanceWF use, so it relies on whichever instance is already current natively.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadBurnInCurInstance();

        /// <summary>
        /// Returns int rather than bool, so the answer arrives as a raw number the caller must
        /// compare; no conversion to bool happens at this boundary.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCanRedo();

        /// <summary>
        /// Same shape as CadCanRedo; asking first lets a caller skip a CadUndo call whose outcome
        /// would otherwise show only in its returned code.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCanUndo();

        /// <summary>
        /// Belongs with CadGetNumErrorsOccurred, CadGetErrorsOccurred, CadGetErrorTextWF and
        /// CadErrorOccurred; none of them takes an error-list handle, so together they work on one
        /// list kept on the native side.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadClearErrors();

        /// <summary>
        /// Takes no marker or count, unlike CadUndoSetMarker, so through this binding the whole
        /// history is addressed at once rather than a part of it.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadClearUndo();

        /// <summary>
        /// The alias name is the only string and is sent as UTF-16; isTemp crosses as a four-byte
        /// BOOL.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCloneCurLayerW(string nameOfAlias, bool isTemp);

        /// <summary>
        /// The single flag is the only argument, so everything else about the clone comes from the
        /// window already current on the native side.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCloneSetWnd(bool cloneLayers);

        /// <summary>
        /// Save is an enum passed by value as its underlying integer; an integer cast to Save that
        /// names no defined member still compiles and is sent unchanged.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCloseFile(Save drgSave);

        /// <summary>
        /// Same Save argument as CadCloseFile; the two differ only in the entry point name, so
        /// calling the wrong one is not caught by the compiler.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCloseSetWndOnly(Save drgSave);

        /// <summary>
        /// Takes no Save choice at all, unlike CadCloseFile, CadCloseSetWndOnly and CadCloseWindow
        /// beside it.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCloseView();

        /// <summary>
        /// Identical in signature to CadCloseFile; the choice between them is made by name alone.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCloseWindow(Save drgSave);

        /// <summary>
        /// faceNum and loopNum are plain ints sent by value; CadGetClumpCurFace reads the same pair
        /// back through out parameters in the same order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadClumpCurFace(int faceNum, int loopNum);

        /// <summary>
        /// Has no position argument, so it can only continue a walk whose position is kept
        /// natively, the walk that CadClumpScanFace names by its own name as the start.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadClumpNextFace();

        /// <summary>
        /// Parameterless start of the face walk that CadClumpNextFace continues;
        /// CadGetClumpNumFaces returns a count as int that can bound such a walk.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadClumpScanFace();

        /// <summary>
        /// Paired by name with CadUnclumpSelection; both take no arguments and so act on whatever
        /// selection the native side holds.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadClumpSelection();

        /// <summary>
        /// pt is a plain ref without [In], so changes the native side makes reach the caller's
        /// variable; the same Vector is both input and result.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadConvNormToSet(ref Vector pt);

        /// <summary>
        /// The reverse of CadConvNormToSet with the same in-place ref contract, so converting one
        /// way and back again uses a single variable throughout.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadConvSetToNorm(ref Vector pt);

        /// <summary>
        /// Starts with no session or timeout; CadConvStartEx is the variant that takes both, and
        /// CadConvStop is its counterpart by name.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadConvStart();

        /// <summary>
        /// sessionId and timeout are bare ints sent by value; candidate session numbers can be
        /// gathered first with CadGetSessionCount and CadGetSessionIDs. refCount is typed as
        /// Conv.Ref and crosses by value.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadConvStartEx(int sessionId, Conv.Ref refCount, int timeout);

        /// <summary>
        /// Takes nothing, so it can only end a conversation whose state the start calls left on the
        /// native side.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadConvStop();

        /// <summary>
        /// Shares its empty signature with CadCopySelectionNoOLE just below; only the entry point
        /// differs, so the choice between the two is made by name.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCopySelection();

        /// <summary>
        /// Variant of CadCopySelection bound to a different native function; nothing in the binding
        /// distinguishes their effects.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCopySelectionNoOLE();

        /// <summary>
        /// Has exactly the same signature as CadCreateObjectW, a UTF-16 name and a Vector by
        /// address, so only the entry point tells them apart.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateAssemblyW(
          string objName, [In] ref Vector pos);

        /// <summary>
        /// Takes x, y and r as three separate doubles rather than a Vector, so the centre here is
        /// two coordinates only; a zero or negative r is forwarded without any check.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateCircle(double x, double y, double r);

        /// <summary>
        /// Two positions by address and nothing that orders them, so which corner is low and which
        /// high is entirely what the caller passes.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateCuboid(
          [In] ref Vector pos1, [In] ref Vector pos2);

        /// <summary>
        /// r1, r2 and h are independent doubles; nothing here relates them to one another or checks
        /// them against zero.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateCylinder(
          [In] ref Vector centre, double r1, double r2, double h);

        /// <summary>
        /// llink and colour are plain ints and the status goes as its PhStat underlying value;
        /// CadCreatePhase takes the same first two arguments without a status.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateFastDrawPhase(
          int llink, int colour, PhStat phaseStatus);

        /// <summary>
        /// Parameterless; CadOpenFileW and CadSaveAsW are the calls that take file names.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateFile();

        /// <summary>
        /// Both names cross as UTF-16 strings; null for either is sent as a null pointer with no
        /// default substituted here.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateLayerW(string layName, string nameOfAlias);

        // FormatOptions are documented in Appendix D of the MicroGDS Programmers Reference
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateFormattedTextW(
          string textStr, [In] ref Vector pos, string options, double wrap);

        /// <summary>
        /// Same int pair as CadCreatePhase but bound to a different native function, so swapping
        /// the two compiles silently.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateLinkedLayer(int llink, int colour);

        /// <summary>
        /// CadOpenMANFileW is the matching open call by name, which adds a path and a read-only
        /// flag that this one does not take.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateMANFile();

        /// <summary>
        /// The Vector's address is only guaranteed valid while the call runs, since any pin or copy
        /// made for a ref argument ends when it returns.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateObjectW(string objName, [In] ref Vector pos);

        /// <summary>
        /// Takes an llink and a colour as plain ints; the current phase can later be read back as
        /// an int link through CadGetCurPhaseLink.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreatePhase(int llink, int colour);

        /// <summary>
        /// sourceWnd is the only string; lo and hi go by address and constrain is a PhotoKeep enum
        /// value, the same type CadSetPhotoFromCurProjection takes.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreatePhotoFromCurProjectionW(
          string sourceWnd, [In] ref Vector lo, [In] ref Vector hi, PhotoKeep constrain);

        /// <summary>
        /// Eight arguments in fixed order: quality, eye, look, angle, rot, source extent, source
        /// photo, destination extent. angle and rot are adjacent doubles, so swapping them compiles
        /// without complaint.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreatePhotoLVW(
          Quality quality, [In] ref Vector eye, [In] ref Vector look, double angle,
          double rot, [In] ref DblExtent srcExt, string srcPhoto,
          [In] ref DblExtent destExt);

        /// <summary>
        /// primArray is a raw PriTriple pointer with no length of its own, so nPrims is the only
        /// count the native side receives; a PriTriple[] must stay pinned with fixed for the whole
        /// call and hold at least nPrims entries. Example: three items go in a PriTriple[3],
        /// pinned, with nPrims 3.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadCreatePolygonsW(
          string objName, int nPrims, PriTriple* primArray, double tolerance);

        /// <summary>
        /// Takes the project file and its description as two UTF-16 strings in that order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateProjectW(string projfile, string desc);

        /// <summary>
        /// Three strings in order template, project file, description; all share one type, so the
        /// compiler cannot catch them swapped.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateProjectFromTemplateW(
          string tmplt, string projfile, string desc);

        /// <summary>
        /// Placement is one DblExtent by address, while CadCreateRasterResW and CadCreateRasterW
        /// place the image by centre, resolution and rotation instead.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateRasterRectW(
          string srcImage, [In] ref DblExtent placement);

        /// <summary>
        /// cdeReservedForClipping is a ref parameter, so it must still be a real DblExtent
        /// variable; C# accepts no null or literal for ref, and a default local satisfies it.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateRasterResW(
          string srcImage, double dpi, [In] ref Vector centre, double rotation,
          [In] ref DblExtent cdeReservedForClipping);

        /// <summary>
        /// Separate dpiX and dpiY let the two resolutions differ, unlike the single dpi of
        /// CadCreateRasterResW; options is a free-form string passed through unchanged.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateRasterW(
          string srcImage, double dpiX, double dpiY, [In] ref Vector centre,
          double rotation, string options);

        /// <summary>
        /// Centre by address and one radius double; no check on r happens at this boundary.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateSphere([In] ref Vector centre, double r);

        /// <summary>
        /// Takes only a name; CadIsCurLayTemp is the query that later reports the temporary state,
        /// as an int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateTempLayerW(string layName);

        /// <summary>
        /// The plain form with no options string; CadCreateTextExW adds options and
        /// CadCreateFormattedTextW adds options and a wrap width.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateTextW(string newText, [In] ref Vector pos);

        // FormatOptions are documented in Appendix D of the MicroGDS Programmers Reference
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateTextExW(
          string textStr, [In] ref Vector pos, string options);

        /// <summary>
        /// CadCreateWindow and CadCreateWnd are distinct native functions with similar names;
        /// neither is an alias of the other at this level.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateWindow();

        /// <summary>
        /// Parameterless, like CadCreateWindow; the bindings give no sign of how their effects
        /// differ, so pick by name with care.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateWnd();

        /// <summary>
        /// Parameterless, so the projection it builds from must already be current natively;
        /// CadOpenWndFromCurProjectionW is the variant that also takes a file.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateWndFromCurProjection();

        /// <summary>
        /// Seven string arguments with no types to tell them apart, so order is the only guard:
        /// project file, workspace file, description, then layer, window, raster and library
        /// aliases.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCreateWorkspaceW(
          string projfile, string wsfile, string desc, string layerAlias,
          string windowAlias, string rasterAlias, string libraryAlias);

        /// <summary>
        /// One of several parameterless Cur*FromSet calls; each copies from state already set on
        /// the native side.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurLayFromSet();

        /// <summary>
        /// Sets by label text; CadGetCurLayLabelWF reads the label back into a StringBuilder.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurLayLabelW(string layLabel);

        /// <summary>
        /// Sets by int link; CadGetCurLayLink returns the current one, so a caller can save it,
        /// switch, and restore the saved value afterwards.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurLayLink(int curLayLink);

        /// <summary>
        /// Sets by name; CadGetCurLayNameWF reads the current name back through a buffer and
        /// capacity pair.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurLayNameW(string layName);

        /// <summary>
        /// orient goes in by address; CadGetCurObjAxes is the reading counterpart with an out
        /// Vector of the same type.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurObjAxes([In] ref Vector orient);

        /// <summary>
        /// Chooses by an llink and olink pair of ints; the same pair appears in CadDeleteObject,
        /// CadObjectGet and CadSetObject.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurObject(int llink, int olink);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurObjFlash();

        /// <summary>
        /// Parameterless, so it can only copy from an object already set elsewhere, for instance
        /// through CadSetObject.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurObjFromSet();

        /// <summary>
        /// Writes a hook position by address; CadGetCurObjHook reads it back into an out Vector.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurObjHook([In] ref Vector hook);

        /// <summary>
        /// The answer is the int result itself, not an out argument, so it is read straight from
        /// the return.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurObjIsVirtual();

        /// <summary>
        /// Sets the light by name; CadGetCurObjLightWF returns it into a StringBuilder.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurObjLightW(string light);

        /// <summary>
        /// Single-int counterpart to CadCurObject; CadGetCurObjLink returns the int now current.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurObjLink(int curObjLink);

        /// <summary>
        /// copyObj picks copy or move; byScale and rotation are adjacent doubles, so reversing them
        /// compiles silently, and from and moveTo share a type for the same reason.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurObjMove(
          bool copyObj, [In] ref Vector from, [In] ref Vector moveTo, double byScale,
          double rotation);

        /// <summary>
        /// Sets by name; CadGetCurObjNameWF is the read side.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurObjNameW(string objName);

        /// <summary>
        /// Same signature as CadCurObjAxes, one Vector by address, so only the entry point
        /// separates them.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurObjRotate([In] ref Vector orient);

        /// <summary>
        /// A general option and value pair of strings; CadGetCurPhaseWF reads one detail back by
        /// name into a StringBuilder.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPhaseW(string phaseOption, string value);

        /// <summary>
        /// Sets the colour as a plain int; CadGetCurPhaseColour returns it the same way.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPhaseColour(int colour);

        /// <summary>
        /// The typed setters that follow each change one property; CadCurPhaseW covers any option
        /// through its string pair.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPhaseCStyleW(string cstyleName);

        /// <summary>
        /// incList crosses as one UTF-16 string; CadGetCurPhaseIncWF reads it back through a
        /// buffer.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPhaseIncW(string incList);

        /// <summary>
        /// Sets the label; CadGetCurPhaseLabelWF is the read side.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPhaseLabelW(string phaseLabel);

        /// <summary>
        /// Takes a Save choice alongside the link, so switching the current phase here carries a
        /// save decision in the same call.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPhaseLink(int llink, Save saveOld);

        /// <summary>
        /// Same single-string shape as CadCurPhaseCStyleW; only the entry point tells them apart.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPhaseLStyleW(string lstyleName);

        /// <summary>
        /// CadCurPhaseNum and CadCurPhaseReNum share one int parameter and differ only by entry
        /// point, so the two are easy to swap by mistake.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPhaseNum(int phaseNum);

        /// <summary>
        /// Pen is a plain int; CadGetCurPhasePen returns it the same way.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPhasePen(int pen);

        /// <summary>
        /// Same signature as CadCurPhaseNum; see the note there before using either.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPhaseReNum(int phaseNum);

        /// <summary>
        /// Takes a PhStat value, while CadGetCurPhaseStatus returns plain int, so comparing needs a
        /// cast such as (PhStat)result.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPhaseStatus(PhStat status);

        /// <summary>
        /// One position by address; the int result reports the outcome.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPriBreak([In] ref Vector atPos);

        /// <summary>
        /// priText and options are both UTF-16; CadGetCurPriFormattedTextWF takes options too when
        /// reading the text back.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPriFormattedTextW(string priText, string options);

        /// <summary>
        /// Names a second primitive by three separate ints in order llink, olink, plink rather than
        /// by a PriTriple.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPriGlue(int llink, int olink, int plink);

        /// <summary>
        /// fromPos and toPos bracket a second primitive named by the int triple; the signature
        /// matches CadCurPriJoin exactly, so only the entry point distinguishes them.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPriIntersect(
          [In] ref Vector fromPos, int llink, int olink, int plink,
          [In] ref Vector toPos);

        /// <summary>
        /// Identical in shape to CadCurPriIntersect; only the entry point differs.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPriJoin(
          [In] ref Vector fromPos, int llink, int olink, int plink,
          [In] ref Vector toPos);

        /// <summary>
        /// Takes one string named lstyle, as does CadCurPriStyleW; the two are separate entry
        /// points with identical signatures.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPriLinestyleW(string lstyle);

        /// <summary>
        /// Single int; CadGetCurPriLink returns the current one for save and restore.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPriLink(int plink);

        /// <summary>
        /// Three ints in order llink, olink, plink; the same order is used by CadDeletePrimitive,
        /// CadPrimitiveGet and CadSetPrimitive.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPrimitive(int llink, int olink, int plink);

        /// <summary>
        /// Same signature as CadCurObjMove, including the adjacent byScale and rotation doubles
        /// that compile even when swapped.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPriMove(
          bool copyPri, [In] ref Vector from, [In] ref Vector moveTo, double byScale,
          double rotation);

        /// <summary>
        /// Three raw arrays share one count, nPoints; each pointer carries no length, so every
        /// array must be pinned for the call and sized to match. Example: four points need a
        /// Vector[4], a double[4] and another Vector[4], all fixed, with nPoints 4.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadCurPriPolyline(
          int nPoints, Vector* pointArray, double* bulgeArray, Vector* axisArray);

        /// <summary>
        /// Same one-Vector-by-address shape as CadCurObjRotate.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPriRotate([In] ref Vector orient);

        /// <summary>
        /// One double sent by value; CadGetCurPriSmooth returns it through an out double.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPriSmooth(double smooth);

        /// <summary>
        /// copyPri crosses as a four-byte BOOL and options as a UTF-16 string passed through
        /// unchanged.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPriSmoothLineW(bool copyPri, string options);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPriStyleW(string lstyle);

        /// <summary>
        /// axes goes by address with a separate yFactor double; CadGetCurPriTextAxes returns both
        /// through out parameters in the same order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPriTextAxes([In] ref Axes axes, double yFactor);

        // FormatOptions are documented in Appendix D of the MicroGDS Programmers Reference
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPriTextPropertyW(string options);

        /// <summary>
        /// Two positions by address, in from then to order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPriTrim([In] ref Vector fromPos, [In] ref Vector toPos);

        /// <summary>
        /// One double by value; CadGetCurPriWrap returns it through an out double.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPriWrap(double wrap);

        /// <summary>
        /// Sets the label text; CadGetCurPrjLabelWF is the read side.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurPrjLabelW(string prjLabel);

        /// <summary>
        /// viewName is the only input and crosses as UTF-16.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionFromSetWndViewW(string viewName);

        /// <summary>
        /// Four Vectors in order centre, halfX, halfY, halfZ; CadGetCurProjectionSectionCube
        /// returns the same four in the same order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionSectionCube(
          [In] ref Vector centre, [In] ref Vector halfX, [In] ref Vector halfY, [In] ref Vector halfZ);

        /// <summary>
        /// With SectionCube and SectionPlane it makes up the three section setters;
        /// CadGetCurProjectionSectionType is the reading side, with an int result and a plane count
        /// through out.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionSectionNone();

        /// <summary>
        /// iPlane selects a plane by int and matches the iPlane argument of
        /// CadGetCurProjectionSectionPlane; no range check is made here.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionSectionPlane(
          int iPlane, [In] ref Vector pointInPlane, [In] ref Vector normal);

        /// <summary>
        /// closeCutFaces crosses as a four-byte BOOL; CadGetCurProjectionSectionStyleWF returns it
        /// as an out bool with the two style names in buffers.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionSectionStyleW(
          bool closeCutFaces, string cutFaceMatstyle, string cutFaceLinestyle);

        /// <summary>
        /// One BOOL in; CadGetCurProjectionBlackAndWhite returns the state as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionBlackAndWhite(bool enable);

        /// <summary>
        /// dimension is a plain int here, whereas CadSetWndDimension takes a WndDimension enum.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionDefault(int dimension);

        /// <summary>
        /// Takes a Detail value; CadGetCurProjectionDetail returns plain int, so reading back needs
        /// a cast.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionDetail(Detail cpdetail);

        /// <summary>
        /// Same BOOL-in shape as CadCurProjectionBlackAndWhite; the getter again returns int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionExpandView(bool expand);

        /// <summary>
        /// lo and hi plus an angle; CadGetCurProjectionExtent returns lo and hi but no angle, so
        /// the angle cannot be read back through that call.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionExtent(
          [In] ref Vector lo, [In] ref Vector hi, double angle);

        /// <summary>
        /// Parameterless; copies from whatever photo is current natively.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionFromCurPhoto();

        /// <summary>
        /// Parameterless, like the other FromSet calls.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionFromSetWnd();

        /// <summary>
        /// Takes ShowGraffiti, yet CadGetCurProjectionGraffiti returns plain int, so reading back
        /// needs a cast before comparing.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionGraffiti(ShowGraffiti flags);

        /// <summary>
        /// eye then look, both by address; CadGetCurProjectionLOS returns them through out in the
        /// same order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionLOS(
          [In] ref Vector eye, [In] ref Vector look);

        /// <summary>
        /// One double by value; the getter returns it through an out double.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionPerspAngle(double angle);

        /// <summary>
        /// HideMode is also the argument type of CadSetWndHide, so one value can be used with
        /// either call.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionRenderStyle(HideMode style);

        /// <summary>
        /// rotation and roll are adjacent doubles; CadGetCurProjectionRotation returns them through
        /// out parameters in the same order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionRotation(double rotation, double roll);

        /// <summary>
        /// Takes ProjDirn; the getter returns int, so a cast is needed to compare.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionStandardDirection(ProjDirn dirn);

        /// <summary>
        /// Takes Proj; CadGetCurProjectionType returns int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionType(Proj projType);

        /// <summary>
        /// Parameterless; acts on the current projection only.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionViewAxesXY();

        /// <summary>
        /// limit is a ViewFix enum value; lo and hi go by address.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionViewBox(
          [In] ref Vector lo, [In] ref Vector hi, ViewFix limit);

        /// <summary>
        /// Four doubles in order xlo, ylo, xhi, yhi; CadZoomArea and CadGetZoomArea use left, top,
        /// right, bottom instead, so values must not be carried between the two orders unchanged.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCurProjectionZoomExtent(
          double xlo, double ylo, double xhi, double yhi);

        /// <summary>
        /// Shares its empty signature with CadCutSelectionNoOLE; only the entry point differs.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCutSelection();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadCutSelectionNoOLE();

        /// <summary>
        /// The Save choice travels with the link, as in CadDisownLayer.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDeleteLayer(int llink, Save saveFlag);

        /// <summary>
        /// Link name and connection string both cross as UTF-16; CadGetDatabaseLinkWF reads the
        /// connection back by name and CadDeleteDatabaseLinkW removes it.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDatabaseLinkW(string nameOfLink, string connection);

        /// <summary>
        /// Takes the same aliasType and name as CadAliasDefinitionW but no path, removing by key.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDeleteAliasDefinitionW(
          AliasName aliasType, string nameOfAlias);

        /// <summary>
        /// Only the link name is needed to remove the link that CadDatabaseLinkW made.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDeleteDatabaseLinkW(string nameOfLink);

        /// <summary>
        /// Same llink and olink pair as CadCurObject.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDeleteObject(int llink, int olink);

        /// <summary>
        /// Takes the phase number and a Save choice, where CadCurPhaseLink pairs a Save with a link
        /// instead.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDeletePhase(int phaseNum, Save saveFlag);

        /// <summary>
        /// Full int triple in llink, olink, plink order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDeletePrimitive(int llink, int olink, int plink);

        /// <summary>
        /// Parameterless; acts on whatever selection exists natively.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDeleteSelection();

        /// <summary>
        /// Style selects the family; CadStyleScanWF and CadStyleScanNextWF take the same Style
        /// value to list names.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDeleteStyleW(Style styleType, string sName);

        /// <summary>
        /// Takes a window name as UTF-16; no handle is involved.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDeleteWndNameW(string windowName);

        /// <summary>
        /// Parameterless counterpart to CadSelectAll.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDeselectAll();

        /// <summary>
        /// Opposite by name of CadOwnLayer, which takes only the link; CadIsCurLayOwned returns the
        /// ownership state as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDisownLayer(int llink, Save saveFlag);

        /// <summary>
        /// Takes a Save choice only, no layer link.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDisownSetWndLayers(Save saveFlag);

        /// <summary>
        /// Unlike CadDocActivatePrj, it takes a writable buffer; give the StringBuilder a Capacity
        /// no smaller than docName_max, because the marshaller sizes the native buffer from
        /// Capacity while the native side sees only the number.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDocActivateWF(StringBuilder docName_sb, int docName_max);

        /// <summary>
        /// Parameterless activation; no text comes back.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDocActivatePrj();

        /// <summary>
        /// Same Save argument as CadCloseFile.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDocClose(Save drgSave);

        /// <summary>
        /// byName chooses how docNameOrID is read, so one string carries either a name or an ID;
        /// both cross as UTF-16.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDocFindW(bool byName, string docNameOrID);

        /// <summary>
        /// CadDocFirstWF and CadDocNextWF share one signature; First begins the walk, and Next,
        /// lacking a position argument, continues from state kept natively.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDocFirstWF(StringBuilder docID_sb, int docID_max);

        /// <summary>
        /// Reads into a buffer; the capacity argument is independent of the builder, so the two
        /// must be kept in step by the caller.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDocGetCurIDWF(StringBuilder docID_sb, int docID_max);

        /// <summary>
        /// Same buffer and capacity pattern; a StringBuilder of capacity 260 goes with docName_max
        /// 260.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDocGetCurNameWF(StringBuilder docName_sb,
          int docName_max);

        /// <summary>
        /// Differs from CadDocGetCurIDWF only by entry point.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDocGetIDWF(StringBuilder docID_sb, int docID_max);

        /// <summary>
        /// Differs from CadDocGetCurNameWF only by entry point.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDocGetNameWF(StringBuilder docName_sb,
          int docName_max);

        /// <summary>
        /// Returns the view type as a raw int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDocGetViewType();

        /// <summary>
        /// Continuation of CadDocFirstWF; same buffer rules.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDocNextWF(StringBuilder docID_sb, int docID_max);

        /// <summary>
        /// Parameterless, like CadAxesResynch.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDocResynch();

        /// <summary>
        /// Saves with no file name; CadSaveAsW takes one.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDocSave();

        /// <summary>
        /// C# treats viewID as assigned once the call returns, whatever the native side did, so the
        /// int result should be checked before trusting it.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDocViewFirst(out int viewID);

        /// <summary>
        /// Continues the view walk begun by CadDocViewFirst; same out rule.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDocViewNext(out int viewID);

        /// <summary>
        /// Combines an out Vector, a buffer and capacity pair, and seven more inputs; fromPt is
        /// [In] by address while toPos is filled natively. useFence is a DragFence enum value, not
        /// a bool, though it sits beside one.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDragSelectionWF(
          out Vector toPos, StringBuilder snap_sb, int snap_max, string prompt,
          Snap snapType, [In] ref Vector fromPt, bool useSelection,
          DragFence useFence, string dragOptions);

        /// <summary>
        /// Parameterless.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDrawExtent();

        /// <summary>
        /// Parameterless.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadDrawLastView();

        /// <summary>
        /// One UTF-16 string; CadPromptW has the same shape.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadEchoW(string echoStr);

        /// <summary>
        /// Three Vectors by address in order centre, major axis, minor axis; all share a type, so a
        /// swap compiles.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadEllipse(
          [In] ref Vector centre, [In] ref Vector majorAxis, [In] ref Vector minorAxis);

        /// <summary>
        /// enable crosses as a four-byte BOOL.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadEnableMenuCommandW(string menuName, bool enable);

        /// <summary>
        /// Two enums by value; it is the only member in the error group that takes arguments
        /// describing an error rather than reading one back.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadErrorOccurred(AppErrorType errType, AppError errCode);

        /// <summary>
        /// Two Save values, the first for drawings and the second for preferences; both share one
        /// enum type, so swapping them compiles.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadExit(Save drgSave, Save prefSave);

        /// <summary>
        /// CadExpandViewIsActive reports the state as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadExpandView();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadExpandViewIsActive();

        /// <summary>
        /// fileName and formatOptions cross as UTF-16 strings passed through unchanged.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadExportViewW(string fileName, string formatOptions);

        /// <summary>
        /// filename then llink and olink; the Ext family passes the file as a string and the links
        /// as ints.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadExtCopyObjectW(string filename, int llink, int olink);

        /// <summary>
        /// Names and links come interleaved, lname with llink and oname with olink;
        /// CadExtSplatInstanceW, CadExtTransformInstanceW and CadSetCurInstanceW use the same
        /// interleaving.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadExtInstanceObjectW(
          string filename, string lname, int llink, string oname, int olink);

        /// <summary>
        /// Two positions by address, from then to.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadExtrudeSel(
          [In] ref Vector fromPos, [In] ref Vector toPos);

        /// <summary>
        /// scaleVal and copy follow two Vectors; copy crosses as a four-byte BOOL.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadExtrudeSelBy(
          [In] ref Vector extruVec, [In] ref Vector scalePos,
          double scaleVal, bool copy);

        /// <summary>
        /// Three Vectors by address then a BOOL; all three share a type, so order is unchecked.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadExtrudeSelToPlane(
          [In] ref Vector alongVec, [In] ref Vector planePos,
          [In] ref Vector planeNormal, bool copy);

        /// <summary>
        /// Same five-argument interleaving as CadExtInstanceObjectW.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadExtSplatInstanceW(
          string filename, string lname, int llink, string oname, int olink);

        /// <summary>
        /// Same shape as CadExtCopyObjectW.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadExtSplatObjectW(
          string filename, int llink, int olink);

        /// <summary>
        /// axes is a plain ref Axes, so the native side may write back into the caller's struct.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadExtTransformInstanceW(
          string filename, string lname, int llink, string oname, int olink,
          ref Axes axes);

        /// <summary>
        /// Same writeable ref Axes as the instance form, with no layer or object names.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadExtTransformObjectW(
          string filename, int llink, int olink, ref Axes axes);

        /// <summary>
        /// CadFaceScanLoop and CadFaceNextLoop follow the same scan-then-next pattern as the clump
        /// face pair, with no arguments.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadFaceNextLoop();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadFaceScanLoop();

        /// <summary>
        /// Parameterless; acts on the current selection.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadFragmentSel();

        /// <summary>
        /// argPos is filled through out and the snap text through the StringBuilder; prompt is the
        /// only string sent in.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetArgWF(
          out Vector argPos, StringBuilder snap_sb, int snap_max, string prompt,
          Snap snapType);

        /// <summary>
        /// Reads back what CadAliasDefinitionW writes: the path through the buffer and expandable
        /// through an out bool, marshalled as a four-byte BOOL.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetAliasDefinitionWF(
          AliasName aliasType, string nameOfAlias, StringBuilder path_sb, int path_max,
          out bool expandable);

        /// <summary>
        /// sourceAxes is input only while destAxes is a plain ref; itemArray is a raw PriTriple
        /// pointer whose count is nItems, so the pinned array must hold at least that many.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetArgDragWF(
          out Vector argPos, StringBuilder snap_sb, int snap_max, string allowSnaps,
          string prompt, Snap snapType, string options,
          [In] ref Axes sourceAxes, ref Axes destAxes, int nItems, PriTriple* itemArray);

        /// <summary>
        /// Read counterpart of CadAttValW: the mnemonic goes in and the value comes back in
        /// attr_sb.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetAttValWF(
          string mnemonic, StringBuilder attr_sb, int attr_max);

        /// <summary>
        /// The out bool comes first and the menu name second, the reverse of
        /// CadSetCheckMenuCommandW's name-then-bool order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCheckMenuCommandW(out bool check, string menuName);

        /// <summary>
        /// Reads back the pair CadClumpCurFace sets, in the same order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetClumpCurFace(out int faceNum, out int loopNum);

        /// <summary>
        /// Reads into a buffer; CadSetClumpFaceMaterialW writes the same value as a plain string.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetClumpFaceMaterialWF(
          StringBuilder material_sb, int material_max);

        /// <summary>
        /// Same buffer pattern; CadSetClumpMaterialW is the write side.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetClumpMaterialWF(
          StringBuilder material_sb, int material_max);

        /// <summary>
        /// Returns its count as the int result.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetClumpNP();

        /// <summary>
        /// Returns a count as int, with no out argument.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetClumpNumFaces();

        /// <summary>
        /// Reads one point by int index into an out Vector; CadGetClumpPts reads many at once.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetClumpPt(int i, out Vector pos);

        /// <summary>
        /// Whatever count a caller uses, for example from CadGetClumpNP, the pinned Vector array
        /// must hold at least nPoints entries, because the pointer carries no length.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetClumpPts(int nPoints, Vector* pointArray);

        /// <summary>
        /// Three buffer and capacity pairs interleaved with two out ints, eight arguments in all;
        /// each _max must match its own builder, since passing one builder's size for another is
        /// not caught.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurInstanceWF(
          StringBuilder filename_sb, int filename_max, StringBuilder lname_sb,
          int lname_max, out int llink, StringBuilder oname_sb, int oname_max, out int olink);

        /// <summary>
        /// Buffer pattern; the type name comes back as text.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurLayTypeWF(StringBuilder asyType_sb,
          int asyType_max);

        /// <summary>
        /// Reads what CadCurLayLabelW sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurLayLabelWF(StringBuilder layLabel_sb,
          int layLabel_max);

        /// <summary>
        /// Returns the link as the int result; saving it before switching layers allows a later
        /// restore.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurLayLink();

        /// <summary>
        /// Reads what CadCurLayNameW sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurLayNameWF(
          StringBuilder layName_sb, int layName_max);

        /// <summary>
        /// The 3D form returns two Vectors, whereas CadGetCurObjExtent returns four separate
        /// doubles.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurObj3DExtent(out Vector pt1, out Vector pt2);

        /// <summary>
        /// Area comes through an out double; the int result is separate and should be checked
        /// first.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurObjArea(out double area);

        /// <summary>
        /// Reads what CadCurObjAxes writes.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurObjAxes(out Vector orient);

        /// <summary>
        /// Four doubles in order xlo, ylo, xhi, yhi through out parameters.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurObjExtent(
          out double xlo, out double ylo, out double xhi, out double yhi);

        /// <summary>
        /// Reads what CadCurObjHook writes.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurObjHook(out Vector hook);

        /// <summary>
        /// One out double.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurObjLen(out double objLen);

        /// <summary>
        /// Reads what CadCurObjLightW sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurObjLightWF(
          StringBuilder light_sb, int light_max);

        /// <summary>
        /// Returns the current object link as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurObjLink();

        /// <summary>
        /// Reads what CadCurObjNameW sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurObjNameWF(StringBuilder objName_sb,
          int objName_max);

        /// <summary>
        /// One out double for the scale.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurObjScale(out double objScale);

        /// <summary>
        /// Differs from CadGetCurObjArea only by entry point; both return an out double.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurObjSurfArea(out double objArea);

        /// <summary>
        /// Type name as text into a buffer.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurObjTypeWF(StringBuilder objType_sb,
          int objType_max);

        /// <summary>
        /// One out double for the volume.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurObjVolume(out double objVolume);

        /// <summary>
        /// phaseDetail names which detail to read; the answer is text in value_sb, unlike the typed
        /// getters below that return ints.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPhaseWF(
          string phaseDetail, StringBuilder value_sb, int value_max);

        /// <summary>
        /// Returns the colour as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPhaseColour();

        /// <summary>
        /// Reads what CadCurPhaseCStyleW sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPhaseCStyleWF(
          StringBuilder cstyleName_sb, int cstyleName_max);

        /// <summary>
        /// Reads what CadCurPhaseIncW sets; a long list needs a builder and capacity large enough
        /// to hold it.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPhaseIncWF(StringBuilder incList_sb, int incList_max);

        /// <summary>
        /// Reads what CadCurPhaseLabelW sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPhaseLabelWF(
          StringBuilder phaseLabel_sb, int phaseLabel_max);

        /// <summary>
        /// Returns the link as int, for saving before CadCurPhaseLink switches.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPhaseLink();

        /// <summary>
        /// Reads what CadCurPhaseLStyleW sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPhaseLStyleWF(
          StringBuilder lstyleName_sb, int lstyleName_max);

        /// <summary>
        /// Name as text; there is no matching name setter among these bindings.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPhaseNameWF(
          StringBuilder phaseName_sb, int phaseName_max);

        /// <summary>
        /// Returns the number as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPhaseNum();

        /// <summary>
        /// Returns the pen as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPhasePen();

        /// <summary>
        /// Returns int while CadCurPhaseStatus takes PhStat, so cast before comparing.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPhaseStatus();

        /// <summary>
        /// Same two-Vector shape as CadGetCurObj3DExtent.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPri3DExtent(out Vector pt1, out Vector pt2);

        /// <summary>
        /// One out double.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPriArea(out double area);

        /// <summary>
        /// i picks one entry, and the axis and bulge for it come back together, while
        /// CadGetPolylinePts returns many at once through arrays.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPriBulge(int i, out Vector axis, out double bulge);

        /// <summary>
        /// Buffer pattern for the expanded text.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPriExpandedTextWF(
          StringBuilder expText_sb, int expText_max);

        /// <summary>
        /// options is sent in while the text comes back; the builder and capacity precede the
        /// options string.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPriFormattedTextWF(
          StringBuilder priText_sb, int priText_max, string options);

        /// <summary>
        /// One out double.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPriLen(out double priLen);

        /// <summary>
        /// Reads the style CadCurPriLinestyleW sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPriLinestyleWF(
          StringBuilder style_sb, int style_max);

        /// <summary>
        /// Returns the current primitive link as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPriLink();

        /// <summary>
        /// Returns a count as the int result.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPriNP();

        /// <summary>
        /// phaseArray must point at pinned int storage of at least maxPhases entries; statusEHVI is
        /// sent as text and not checked here.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetCurPriPhasesW(
          string statusEHVI, int maxPhases, int* phaseArray);

        /// <summary>
        /// One point by int index into an out Vector.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPriPt(int i, out Vector vec);

        /// <summary>
        /// Same pinned-array rule as CadGetClumpPts: the array must hold nPoints Vectors.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetCurPriPts(int nPoints, Vector* pointArray);

        /// <summary>
        /// Reads what CadCurPriSmooth writes.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPriSmooth(out double smooth);

        /// <summary>
        /// Separate from CadGetCurPriLinestyleWF by entry point only.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPriStyleWF(
          StringBuilder style_sb, int style_max);

        /// <summary>
        /// One out double.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPriSurfArea(out double priArea);

        /// <summary>
        /// Plain text read; see CadGetCurPriExpandedTextWF and CadGetCurPriFormattedTextWF for the
        /// other forms.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPriTextWF(
          StringBuilder priText_sb, int priText_max);

        /// <summary>
        /// Reads what CadCurPriTextAxes writes, in the same order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPriTextAxes(out Axes axes, out double yFactor);

        /// <summary>
        /// setting names which property to read; the value returns as text.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPriTextPropertyWF(
          string setting, StringBuilder value_sb, int value_max);

        /// <summary>
        /// Type name as text.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPriTypeWF(
          StringBuilder priType_sb, int priType_max);

        /// <summary>
        /// One out double.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPriVolume(out double priVolume);

        /// <summary>
        /// Reads what CadCurPriWrap writes.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPriWrap(out double wrap);

        /// <summary>
        /// Reads what CadCurPrjLabelW sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurPrjLabelWF(
          StringBuilder prjLabel_sb, int prjLabel_max);

        /// <summary>
        /// Returns int; CadCurProjectionBlackAndWhite sets it with a bool.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurProjectionBlackAndWhite();

        /// <summary>
        /// Returns int; cast to Detail to compare.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurProjectionDetail();

        /// <summary>
        /// Returns int for a state set by bool.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurProjectionExpandView();

        /// <summary>
        /// Returns lo and hi only; the angle given to CadCurProjectionExtent has no read-back here.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurProjectionExtent(out Vector lo, out Vector hi);

        /// <summary>
        /// Returns int; cast to ShowGraffiti to compare.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurProjectionGraffiti();

        /// <summary>
        /// Reads eye and look in the order CadCurProjectionLOS takes them.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurProjectionLOS(out Vector eye, out Vector look);

        /// <summary>
        /// One out double.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurProjectionPerspAngle(out double angle);

        /// <summary>
        /// Returns int; cast to HideMode to compare.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurProjectionRenderStyle();

        /// <summary>
        /// Reads rotation then roll in the setter's order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurProjectionRotation(
          out double rotation, out double roll);

        /// <summary>
        /// Four out Vectors in the setter's order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurProjectionSectionCube(
          out Vector centre, out Vector halfX, out Vector halfY, out Vector halfZ);

        /// <summary>
        /// iPlane goes in by value and the plane comes back through two out Vectors.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurProjectionSectionPlane(
          int iPlane, out Vector pointInPlane, out Vector normal);

        /// <summary>
        /// Two buffer pairs follow the out bool; the material style and line style each have their
        /// own capacity.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurProjectionSectionStyleWF(out bool closeCutFaces,
          StringBuilder cutFaceMatstyle_sb, int cutFaceMatstyle_max,
          StringBuilder cutFaceLinestyle_sb, int cutFaceLinestyle_max);

        /// <summary>
        /// Reads by link name what CadDatabaseLinkW stored.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetDatabaseLinkWF(
          string nameOfLink, StringBuilder connection_sb, int connection_max);

        /// <summary>
        /// The type comes back as the int result and the plane count through out.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurProjectionSectionType(out int numPlanes);
        
        /// <summary>
        /// Returns int; cast to ProjDirn to compare.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurProjectionStandardDirection();

        /// <summary>
        /// Returns int; cast to Proj to compare.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurProjectionType();

        /// <summary>
        /// Same xlo, ylo, xhi, yhi order as the setter.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetCurProjectionZoomExtent(
          out double xlo, out double ylo, out double xhi, out double yhi);

        /// <summary>
        /// File name as text; CadLoadEntityTableW is the matching load call.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetEntityMapNameWF(
          StringBuilder filename_sb, int filename_max);

        /// <summary>
        /// errorList is raw int storage sized by maxErrorList; a count from CadGetNumErrorsOccurred
        /// is a natural size. Example: a count of 3 means pinning an int[3] and passing 3.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetErrorsOccurred(int* errorList,
        int maxErrorList);

        /// <summary>
        /// Returns the count as the int result.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetNumErrorsOccurred();

        /// <summary>
        /// Error text into a buffer.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetErrorTextWF(StringBuilder msgstring_sb,
          int msgstring_max);

        /// <summary>
        /// One out Vector.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetExtentOrigin(out Vector org);

        /// <summary>
        /// One out double.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetExtentSize(out double extSize);

        /// <summary>
        /// Returns a count as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetFaceLoopNP();

        /// <summary>
        /// Pinned Vector array of at least nPoints entries.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetFaceLoopPts(int nPoints, Vector* pointArray);

        /// <summary>
        /// Pinned int array of at least nVertices entries.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetFaceLoopVertices(
          int nVertices, int* vertexArray);

        /// <summary>
        /// Returns a count as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetFaceNumLoops();

        /// <summary>
        /// nEvent is sent by value; the result comes back as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetFreeMenuEvent(int nEvent);

        /// <summary>
        /// Same shape as CadGetFreeMenuEvent, bound separately.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetFreeToolbarEvent(int nEvent);

        /// <summary>
        /// Returns int for one InfoBar button; CadInfoBarButton sets it with a bool.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetInfoBarButton(InfoBar button);

        /// <summary>
        /// The pointer is the only argument and no count accompanies it, so the caller's pinned
        /// array must be as large as the native side writes.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetJustPts(Vector* pointArray9);

        /// <summary>
        /// Returns the layer through the int result, whereas CadGetLayerOfParent also returns olink
        /// through out.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetLayerOfChild(int llink, int olink);

        /// <summary>
        /// llink in, olink out, layer as the int result.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetLayerOfParent(int llink, out int olink);

        /// <summary>
        /// Returns int; CadMaterialSubs sets it with a MatSubs value.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetMaterialSubs();

        /// <summary>
        /// Two out ints in width then height order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetMDISize(out int width, out int height);

        /// <summary>
        /// Nine arguments: four out values, then a buffer pair for the prompt and another for the
        /// word list; CadMnemDefLVW writes the same fields in the same order with plain strings.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetMnemDefLVWF(
          string mnem, out AttributeType attType, out int maxNumList, out int min,
          out int max, StringBuilder prompt_sb, int prompt_max, StringBuilder wordlist_sb,
          int wordlist_max);

        /// <summary>
        /// All mnemonics come back in one buffer, so its capacity must allow for the combined text.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetMnemonicsWF(StringBuilder mnem_sb, int mnem_max);

        /// <summary>
        /// Returns a count as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetNumMnemDefs();

        /// <summary>
        /// Returns a count as int, usable as nObjs for CadGetObjSelections.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetNumSelObj();

        /// <summary>
        /// Returns a count as int, usable as nPrims for CadGetPriSelections.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetNumSelPrim();

        /// <summary>
        /// Returns a count as int for indexing CadGetSnapHit.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetNumSnapHits();

        /// <summary>
        /// Five out ints in fixed order: attribute, character, line, light, material.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetNumStyles(
          out int nAtt, out int nChar, out int nLine, out int nLight, out int nMat);

        /// <summary>
        /// One out Axes; CadObjectAxes is the write side by ref.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetObjectAxes(out Axes axes);

        /// <summary>
        /// Count and link members come in matching pairs, Count with Links, CountArea with
        /// LinksArea and so on, taking the same filters, so a count can be taken before sizing the
        /// link array.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetObjectCountW(string wildcard);

        /// <summary>
        /// The area is given as left, top, right, bottom, the order CadObjectScanAreaW also uses.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetObjectCountAreaW(
          string scanEH, string wildcard, double left, double top, double right,
          double bottom);

        /// <summary>
        /// The polygon itself is not among the arguments, only the ScanPoly value and the two
        /// filters.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetObjectCountPolyW(
          ScanPoly scan, string scanEH, string wildcard);

        /// <summary>
        /// The int triple names the primitive whose outline is used, after the ScanPoly value and
        /// filters.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetObjectCountPrimPolyW(
          ScanPoly scan, string scanEH, string wildcard, int llink, int olink, int plink);

        /// <summary>
        /// Two Vectors by address bound the volume.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetObjectCountVolumeW(
          string scanEH, string wildcard,
          [In] ref Vector pt1, [In] ref Vector pt2);

        /// <summary>
        /// linkArray comes first and maxLinks last, with the wildcard between; the pinned int
        /// storage must hold at least maxLinks entries. Example: an int[5] pinned with fixed and
        /// maxLinks 5 gives room for five ints.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetObjectLinksW(
          int* linkArray, string wildcard, int maxLinks);

        /// <summary>
        /// Same pointer-first order; the area doubles follow maxLinks.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetObjectLinksAreaW(
          int* linkArray, string scanEH, string wildcard, int maxLinks, double left,
          double top, double right, double bottom);

        /// <summary>
        /// Pointer first, then ScanPoly, filters and maxLinks.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetObjectLinksPolyW(
          int* linkArray, ScanPoly scan, string scanEH, string wildcard, int maxLinks);

        /// <summary>
        /// Adds the int triple after maxLinks.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetObjectLinksPrimPolyW(
          int* linkArray, ScanPoly scan, string scanEH, string wildcard, int maxLinks,
          int llink, int olink, int plink);

        /// <summary>
        /// Two Vectors by address close the argument list.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetObjectLinksVolumeW(
          int* linkArray, string scanEH, string wildcard, int maxLinks,
          [In] ref Vector pt1, [In] ref Vector pt2);

        /// <summary>
        /// Count first and pointer second, the reverse of the Links family; ObjPair storage must be
        /// pinned and hold nObjs entries.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetObjSelections(int nObjs, ObjPair* objArray);

        /// <summary>
        /// Returns int; CadOptWindowStatus sets it with OptWindow.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetOptWindowStatus();

        /// <summary>
        /// No count accompanies the pointer; the same pointer-only shape as CadSetPhotoCorners.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetPhotoCorners(Vector* pointArray4);

        /// <summary>
        /// Four out doubles in xlo, ylo, xhi, yhi order, matching CadSetPhotoExtent.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPhotoExtent(
          out double xlo, out double ylo, out double xhi, out double yhi);

        /// <summary>
        /// Reads what CadSetPhotoEye sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPhotoEye(out Vector eye);

        /// <summary>
        /// Reads what CadSetPhotoLook sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPhotoLook(out Vector look);

        /// <summary>
        /// Three out values in the order CadSetPhotoQuality takes them.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPhotoQuality(
          out Quality quality, out double angle, out double rotation);

        /// <summary>
        /// Reads what CadSetPhotoSourceW sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPhotoSourceWF(
          StringBuilder photoSource_sb, int photoSource_max);

        /// <summary>
        /// Two out doubles, width then height.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPlotPaperSize(out double width, out double height);

        /// <summary>
        /// plotColour comes back as out bool, while CadPlotOverrides takes it as int, so a read
        /// value needs converting before it is passed on.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPlotSettings(
          out PaperOrient plotOrient, out int plotLength, out int plotWidth,
          out int plotDPI, out bool plotColour);

        /// <summary>
        /// start offsets the read and nPoints counts it, so each of the three pinned arrays needs
        /// nPoints slots regardless of start. Example: start 2 with nPoints 3 needs Vector[3],
        /// double[3] and Vector[3].
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetPolylinePts(int start, int nPoints,
          Vector* pointArray, double* bulgeArray, Vector* axisArray);

        /// <summary>
        /// Reads one preference by name as text; CadPrefWF is the write side.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefWF(
          string name, StringBuilder value_sb, int value_max);

        /// <summary>
        /// Returns the colour as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefBackgroundCol();

        /// <summary>
        /// Returns int; CadPrefBackup sets it with Backup.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefBackup();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefBIFFormat();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefBIFRetainItems();

        /// <summary>
        /// Path as text.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefBlankManFileWF(StringBuilder path_sb,
          int path_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefBmpDibEditorWF(StringBuilder fileName_sb,
          int fileName_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefCheckOnOpen();

        /// <summary>
        /// Three out ints for red, green and blue; the Ex form adds alpha.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefColour(
          int colourIndex, out int red, out int green, out int blue);

        /// <summary>
        /// Same as CadGetPrefColour with a fifth out int, alpha.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefColourEx(
          int colourIndex, out int red, out int green, out int blue, out int alpha);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefCVFFilesWF(StringBuilder directory_sb,
          int directory_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDefLayNameWF(StringBuilder layName_sb,
          int layName_max);

        /// <summary>
        /// Returns int; the setter takes a bool.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDefLight();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDefObjNameWF(StringBuilder objName_sb,
          int objName_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimAngleCstyleWF(StringBuilder style_sb,
          int style_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimAngleLstyleWF(StringBuilder style_sb,
          int style_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimArcLenCstyleWF(StringBuilder style_sb,
          int style_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimArcLenLstyleWF(StringBuilder style_sb,
          int style_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimChainCstyleWF(StringBuilder style_sb,
          int style_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimChainLstyleWF(StringBuilder style_sb,
          int style_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimDatumCstyleWF(StringBuilder style_sb,
          int style_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimDatumLstyleWF(StringBuilder style_sb,
          int style_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimDistCstyleWF(StringBuilder style_sb,
          int style_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimDistLstyleWF(StringBuilder style_sb,
          int style_max);

        /// <summary>
        /// Returns int for a state set by bool.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimFixedLeaders();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimObjScale();

        /// <summary>
        /// One out double.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimOvershoot(out double overshoot);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimRadiusCstyleWF(StringBuilder style_sb,
          int style_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimRadiusLstyleWF(StringBuilder style_sb,
          int style_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimRunCstyleWF(
          StringBuilder style_sb, int style_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimRunLstyleWF(
          StringBuilder style_sb, int style_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimThousands();

        /// <summary>
        /// One out double.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDimUndershoot(out double undershoot);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDWFCompress();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDXFBinary();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDXFExplodeWF(StringBuilder wildcard_sb,
          int wildcard_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDXFLineTypeFileWF(StringBuilder fileName_sb, int fileName_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDXFPlaces();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDXFTextStyleFileWF(StringBuilder fileName_sb, int fileName_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDXFVersion();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefDynamicPointerPos();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefEpixEditorWF(StringBuilder fileName_sb,
          int fileName_max);

        /// <summary>
        /// CadGetPrefFirstTemplateWF and CadGetPrefNextTemplateWF each fill two buffer pairs, name
        /// then file; Next has no position argument.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefFirstTemplateWF(
          StringBuilder name_sb, int name_max, StringBuilder file_sb,
          int file_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefFloatingPromptBar();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefGreeking();

        /// <summary>
        /// Seven out values in the order CadPrefGuideStyle takes them.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefGuideStyle(
          out GuideStyle pattern, out int width, out int colourIndex, out int red,
          out int green, out int blue, out int alpha);

        /// <summary>
        /// angles are Vectors, not doubles; the pinned array must hold numberOfAngles entries.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetPrefGuides(int numberOfAngles,
          Vector* angles);

        /// <summary>
        /// Four out values in the setter's order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefHitRadius(
          out HitRadius method, out int normalHitRadius, out int bHitGeneral,
          out int bHitTextOnly);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefImagesDirWF(StringBuilder imgDir_sb,
          int imgDir_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefJpegEditorWF(StringBuilder fileName_sb,
          int fileName_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefLayAssistApplic();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefLayAssistCfgWF(StringBuilder fileName_sb,
          int fileName_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefLayNamesUnique();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefMeasureDialogues();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefMenuCfgWF(StringBuilder fileName_sb,
          int fileName_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefNextTemplateWF(
          StringBuilder name_sb, int name_max, StringBuilder file_sb,
          int file_max);

        /// <summary>
        /// Two out doubles, normal then shifted.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefNudgeMoveBy(out double move,
          out double shiftMove);

        /// <summary>
        /// Returns int; the setter takes NudgeParam.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefNudgeMoveMode();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefNudgeMovePercent(out double move,
          out double shiftMove);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefNudgeSwing(out double ang, out double shiftAng);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefNudgeZoom(out double zoom, out double shiftZoom);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefObjAssistApplic();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefObjAssistCfgWF(StringBuilder fileName_sb,
          int fileName_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefOpenAs();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefPLOHatchSpacing(out double spacing);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefPLOPens();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefPLOSize(out double width, out double height);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefProjectDefaultWF(StringBuilder directory_sb,
          int directory_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefRasterCache();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefRasterOpt1();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefRasterOpt2();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefRenderConversion();

        /// <summary>
        /// Four out values in the setter's order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefRenderImageSize(
          out RenderSize imgSize,
          out bool fixAspect, out int imgW, out int imgH);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefRightBtn();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefSelectCol();

        /// <summary>
        /// Takes the SetNameType to query and returns int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefSetName(SetNameType sn_type);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefShowSnapErrors();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefShowTextFormulas();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefShowZeroInches();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefSnapCycle();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefSnapHiddenLine();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefSnapsAsWords();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefStarAttrib();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefTemplatesWF(StringBuilder directory_sb,
          int directory_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefTextDirWF(StringBuilder txtDir_sb,
          int txtDir_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefTiffEditorWF(StringBuilder fileName_sb,
          int fileName_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefViewC2D3D();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefViewC3dHoriz();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefViewC3dVert();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefViewCChgCentre();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefViewCExpanded();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefViewCNew();

        /// <summary>
        /// Takes PrefViewControl and returns the visibility as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefViewControl(PrefViewControl buttonID);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefViewCOrient();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefViewCPrevious();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefViewCToBack();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefViewCZoomBar();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefViewCZoomExtents();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefViewCZoomIn();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefViewCZoomOut();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefViewCZoomPopup();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefViewCZoomRect();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrefViewCZoomSel();

        /// <summary>
        /// Returns a count as int, usable as maxLinks for CadGetPriLinks.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPriCount();

        /// <summary>
        /// Pointer first, count second; the pinned int storage must hold maxLinks entries.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetPriLinks(int* linkArray, int maxLinks);

        /// <summary>
        /// Reads what CadPrincipalWndNameW sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrincipalWndNameWF(
          StringBuilder wndName_sb, int wndName_max);

        /// <summary>
        /// printOption names the setting; CadPrinterSetupW writes it.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetPrinterSetupWF(string printOption,
          StringBuilder value_sb, int value_max);

        /// <summary>
        /// Count first, pointer second, like CadGetObjSelections; the pinned PriTriple array must
        /// hold nPrims entries.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetPriSelections(int nPrims, PriTriple* primArray);

        /// <summary>
        /// Takes a name and returns int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetProfileW(string name);

        /// <summary>
        /// Two out ints; CadRenderFileSize is the setter.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetRenderFileSize(out int width, out int height);

        /// <summary>
        /// Returns int; cast to RenderOrient to compare.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetRenderOrientation();

        /// <summary>
        /// Returns int; cast to RenderQuality to compare.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetRenderQuality();

        /// <summary>
        /// Pointer then count, the reverse of CadSetScanPoly's count then pointer; the types
        /// differ, so a swap fails to compile.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetScanPoly(Vector* pointArray, int nPoints);

        /// <summary>
        /// Returns the mode as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSelectMode();

        /// <summary>
        /// Count then pointer, matching CadSetSelPoly.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetSelPoly(int nPoints, Vector* pointArray);

        /// <summary>
        /// Returns a count as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSelPolyNP();

        /// <summary>
        /// Returns the session count as int, usable as maxSessionIDs.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSessionCount();

        /// <summary>
        /// Pinned int storage of at least maxSessionIDs entries.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadGetSessionIDs(int* sessionIDArray,
          int maxSessionIDs);

        /// <summary>
        /// aliasType picks which alias to read into the buffer.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetAliasWF(
          AliasName aliasType, StringBuilder nameOfAlias_sb, int nameOfAlias_max);

        /// <summary>
        /// Returns the units text only; the decimal places given to CadSetAngleW have no read-back
        /// here.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetAngleWF(StringBuilder units_sb,
          int units_max);

        /// <summary>
        /// One out Axes; CadSetAxes is the write side.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetAxes(out Axes axes);

        /// <summary>
        /// [Out] adds nothing beyond what out already tells the marshaller; this behaves like the
        /// plain out Vector getters around it.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetAxesAngle([Out] out Vector orient);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetAxesOrg(out Vector org);

        /// <summary>
        /// One out double.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetAxesScale(out double axesScale);

        /// <summary>
        /// Returns int for a state set by bool.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetAxesShow();

        /// <summary>
        /// Reads what CadSetCharStyleW sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetCharStyleWF(
          StringBuilder cstyle_sb, int cstyle_max);

        /// <summary>
        /// Returns the colour as int; the Ex form returns all channels through out.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetColour();

        /// <summary>
        /// Five out ints, index then red, green, blue and alpha.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetColourEx(
          out int colourIndex, out int red, out int green, out int blue, out int alpha);

        /// <summary>
        /// Text into a buffer.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetDataWF(StringBuilder project_sb,
          int project_max);

        /// <summary>
        /// The GetSetEdit readers each mirror a SetEdit writer by name.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetEditLineStyleWF(StringBuilder lstyle_sb,
          int lstyle_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetEditMaterialWF(StringBuilder material_sb,
          int material_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetEditColourWF(StringBuilder colour_sb,
          int colour_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetEditObjWF(StringBuilder objName_sb,
          int objName_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetEditTextWF(StringBuilder cstyle_sb,
          int cstyle_max);

        /// <summary>
        /// Returns int; CadSetFacet is the setter.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetFacet();

        /// <summary>
        /// Two out doubles; the grid state set by CadSetGrid has no read-back here.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetGrid(out double xgrid, out double ygrid);

        /// <summary>
        /// Two out doubles and an options buffer, matching CadSetGridExW.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetGridExWF(
          out double xgrid, out double ygrid, StringBuilder options_sb, int options_max);

        /// <summary>
        /// Reads what CadSetJustW sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetJustWF(StringBuilder just_sb, int just_max);

        /// <summary>
        /// Returns a link as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetLayLink();

        /// <summary>
        /// Reads what CadSetLightW sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetLightWF(StringBuilder light_sb, int light_max);

        /// <summary>
        /// Reads what CadSetLineStyleW sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetLineStyleWF(StringBuilder lstyle_sb,
          int lstyle_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetMaterialWF(StringBuilder material_sb,
          int material_max);

        /// <summary>
        /// Returns a link as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetObjLink();

        /// <summary>
        /// Returns the units text; the decimal places given to CadSetUnitsW are not returned.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetUnitsWF(StringBuilder units_sb, int units_max);

        /// <summary>
        /// One out double.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetWndAngle(out double wndAngle);

        /// <summary>
        /// Reads what CadSetWndDefaultViewW sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetWndDefaultViewNameWF(
          StringBuilder viewName_sb, int viewName_max);

        /// <summary>
        /// Returns int; the setter takes WndDimension.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetWndDimension();

        /// <summary>
        /// Four out doubles in the setter's order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetWndExtent(
          out double xlo, out double ylo, out double xhi, out double yhi);

        /// <summary>
        /// Reads what CadSetWndEye sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetWndEye(out Vector eyePos);

        /// <summary>
        /// Returns the handle as int; CadSetWndHandle takes an int too.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetWndHandle();

        /// <summary>
        /// Returns int; the setter takes HideMode.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetWndHide();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetWndLabelWF(
          StringBuilder wndLabel_sb, int wndLabel_max);

        /// <summary>
        /// Reads what CadSetWndLook sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetWndLook(out Vector lookAt);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetWndNameWF(
          StringBuilder wndName_sb, int wndName_max);

        /// <summary>
        /// arg names what to read; CadSetWndPaperW writes with a single string.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetWndPaperWF(
          string arg, StringBuilder value_sb, int value_max);

        /// <summary>
        /// Four out ints, left, top, right, bottom.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetWndPos(
          out int left, out int top, out int right, out int bottom);

        /// <summary>
        /// Two out ints; CadSetWndPreviousView takes a single int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetWndPreviousViews(out int nViews, out int iPrev);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetWndProjection();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetWndQuality();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetWndShowIntersect();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSetWndShowSmooth();

        /// <summary>
        /// hitNumber picks one hit into an out Hit; CadGetNumSnapHits gives the count to loop over.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSnapHit(int hitNumber, out Hit hit);

        /// <summary>
        /// Reads what CadSetSnapPos sets.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSnapPos(out Vector pos);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetStyleMapNameWF(
          StringBuilder filename_sb, int filename_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetStylePathWF(StringBuilder path_sb, int path_max);

        /// <summary>
        /// Two out ints, major then minor.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetSystemType(out int majVer, out int minVer);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetTitleWF(StringBuilder cadTitle_sb, int cadTitle_max);

        /// <summary>
        /// Returns int; the setter takes ViewNudge.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetViewNudgeMode();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetViewPaperSize(out double width, out double height);

        /// <summary>
        /// The builder and capacity come first and the name last, unlike most getters where inputs
        /// lead.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetXMLAttrstyleWF(StringBuilder defn_sb,
          int defn_max, string name);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetXMLCharstyleWF(StringBuilder defn_sb, int defn_max,
          string name);

        /// <summary>
        /// No name argument; only the buffer pair.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetXMLCurProjectionWF(StringBuilder xml_sb, int xml_max);

        /// <summary>
        /// element goes last, after the buffer pair.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetXMLDoctypeWF(StringBuilder doctype_sb,
          int doctype_max, string element);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetXMLLightstyleWF(StringBuilder defn_sb,
          int defn_max, string name);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetXMLLinestyleWF(StringBuilder defn_sb,
          int defn_max, string name);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetXMLMatstyleWF(StringBuilder defn_sb,
          int defn_max, string name);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetXMLSchemaWF(StringBuilder defn_sb, int defn_max,
          string name);

        /// <summary>
        /// Four out doubles, left, top, right, bottom.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadGetZoomArea(
          out double left, out double top, out double right, out double bottom);

        /// <summary>
        /// One double by value.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadHatchSel(double spacing);

        /// <summary>
        /// Takes a ConfirmFileImport value after the file name.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadImportFileW(
          string fileName, ConfirmFileImport prompt);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadImportThingW(string fileName);

        /// <summary>
        /// Takes an InfoBar button and a BOOL.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadInfoBarButton(InfoBar button, bool setting);

        /// <summary>
        /// Three strings with no types to tell them apart; order is the only guard.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadInsertMenuCommandW(
          string InsBefore, string NewItem, string cmdline);

        /// <summary>
        /// Returns the state as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadIsCurLayOwned();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadIsCurLayTemp();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadIsCurObjSelected();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadIsCurPriMirrored();

        /// <summary>
        /// Returns the state as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadIsCurPrimReadonly();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadIsCurPriSelected();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadIsEntityTableLoaded();

        /// <summary>
        /// Two strings; the answer is the int result.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadIsObjectIncludedW(string objname,
          string inclusionlist);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadIsStyleTableLoaded();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadKillInteractiveCmd();

        /// <summary>
        /// llink in and the path out as text; CadLayerLinkFromPathW does the reverse, returning the
        /// link as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadLayerPathFromLinkWF(
          int llink, StringBuilder layPath_sb, int layPath_max);

        /// <summary>
        /// Takes the path and returns the link as int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadLayerLinkFromPathW(string layPath);

        /// <summary>
        /// Continues the scan started by CadLayerScanStartWF; it takes no wildcard, so the filter
        /// is given only to the start call.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadLayerNextWF(
          StringBuilder layername_sb, int layername_max, out int llink);

        /// <summary>
        /// Fills the first name and link as it starts, so the first result comes from this call,
        /// not from CadLayerNextWF.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadLayerScanStartWF(
          string scanWild, StringBuilder layername_sb, int layername_max, out int llink);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadLinesFromCurPhoto();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadLinesFromCurText();

        /// <summary>
        /// CadMoveTo, CadLineTo, CadArcTo and CadBulgeTo take no handle, so any path they build
        /// lives on the native side.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadLineTo([In] ref Vector pos);

        /// <summary>
        /// CadUnloadEntityTable and CadIsEntityTableLoaded are its companions by name.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadLoadEntityTableW(string filename);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadLoadFormatFileW(string filename);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadLoadMenuW(string filename, string section);

        /// <summary>
        /// CadUnloadStyleTable and CadIsStyleTableLoaded are its companions by name.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadLoadStyleTableW(string filename);

        /// <summary>
        /// pos is a plain ref, so the native side may write a located position back into it.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadLocateHitW(ref Vector pos, string hitcode, bool editflag);

        /// <summary>
        /// Takes MatSubs; CadGetMaterialSubs returns int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadMaterialSubs(MatSubs matSubs);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadMnemDefDelW(string mnem);

        /// <summary>
        /// Seven arguments in the order CadGetMnemDefLVWF returns them.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadMnemDefLVW(
          string mnem, AttributeType attType, int maxNumList, int min, int max,
          string prompt, string wordlist);

        /// <summary>
        /// Same shape as CadLineTo.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadMoveTo([In] ref Vector pos);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadNameSetWndW(string newname);

        /// <summary>
        /// Plain ref Axes, so values may come back through it.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadObjectAxes(ref Axes axes);

        /// <summary>
        /// copy crosses as a four-byte BOOL.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadObjectGet(int llink, int olink, bool copy);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadObjectList();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadObjectNext();

        /// <summary>
        /// scanEH is sent as text; CadObjectNext continues the scan with no arguments.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadObjectScanW(string scanEH);

        /// <summary>
        /// Same left, top, right, bottom order as CadGetObjectCountAreaW.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadObjectScanAreaW(
          string scanEH, string wild,
          double left, double top, double right, double bottom);

        /// <summary>
        /// Unique here in taking a layer link and a ScanMode plus lo and hi by address; its string
        /// is named scanE, not scanEH.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadObjectScanLayerW(
          int llink, string scanE, string wild, ScanMode extentType, [In] ref Vector lo,
          [In] ref Vector hi);

        /// <summary>
        /// Same ScanPoly and filter arguments as CadGetObjectCountPolyW.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadObjectScanPolyW(
          ScanPoly scan, string scanEH, string wild);

        /// <summary>
        /// Adds the int triple after the filters.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadObjectScanPrimPolyW(
          ScanPoly scan, string scanEH, string wild, int llink, int olink, int plink);

        /// <summary>
        /// Two Vectors by address bound the volume.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadObjectScanVolumeW(
          string scanEH, string wild,
          [In] ref Vector pt1, [In] ref Vector pt2);

        /// <summary>
        /// replaceFlag crosses as a four-byte BOOL.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadOpenBifInLayerW(
          string fileName, int llink, bool replaceFlag);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadOpenFileW(string fileName);

        /// <summary>
        /// isReadOnly crosses as a four-byte BOOL.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadOpenMANFileW(string manFile, bool isReadOnly);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadOpenProjectW(string prjName);
        /// <summary>
        /// Adds viewName to the CadOpenWndW arguments.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadOpenWndNamedViewW(
          string wndFile, bool isReadOnly, string viewName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadOpenWndW(string wndFile, bool isReadOnly);

        /// <summary>
        /// Same arguments as CadOpenWndW, different entry point.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadOpenWndFromCurProjectionW(
          string wndFile, bool isReadOnly);

        /// <summary>
        /// Takes OptWindow; CadGetOptWindowStatus returns int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadOptWindowStatus(OptWindow options);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadOwnLayer(int llink);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPaste();

        /// <summary>
        /// Takes a PasteFormat value.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPasteSpecial(PasteFormat desiredFormat);

        /// <summary>
        /// plotColour is an int here but an out bool in CadGetPlotSettings, and plotQuality sits
        /// where that call returns plotDPI.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPlotOverrides(
          PrintFlag plotBits, PaperOrient plot_Orient, int plotLength, int plotWidth,
          int plotQuality, int plotColour);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPlotResetToDefault();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPlotSetup();

        /// <summary>
        /// One double by value.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPlotView(double scaleFactor);

        /// <summary>
        /// Options as one UTF-16 string.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPlotViewExW(string options);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPlotWnd();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPointInPoly([In] ref Vector pos);

        /// <summary>
        /// Adds the int triple after pos.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPointInPrimPoly([In] ref Vector pos, int llink, int olink, int plink);

        /// <summary>
        /// Same three-array, one-count contract as CadCurPriPolyline.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadPolyline(
          int nPoints, Vector* pointArray, double* bulgeArray, Vector* axisArray);

        /// <summary>
        /// expressions goes in and setback text comes back through the buffer pair.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefWF(string expressions, StringBuilder setback_sb, int setback_max);

        /// <summary>
        /// CadPrefRemoveTemplateW removes by name only.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefAddTemplateW(string name, string file);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefBackgroundCol(int colour);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefBackup(Backup setting);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefBIFFormat(BifFormat format);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefBIFRetainItems(bool retain);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefBlankManFileW(string path);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefBmpDibEditorW(string fileName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefCheckOnOpen(bool check);

        /// <summary>
        /// colour, red, green, blue as four ints.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefColour(
          int colour, int red, int green, int blue);

        /// <summary>
        /// The fifth int is named index, where CadGetPrefColourEx names that position alpha; it is
        /// passed by position either way.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefColourEx(
          int colourIndex, int red, int green, int blue, int index);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefCopyProjectColours(bool toDefault);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefCVFFilesW(string directory);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDefLayNameW(string layName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDefLight(bool defLight);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDefObjNameW(string objName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimAngleCstyleW(string style);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimAngleLstyleW(string style);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimArcLenCstyleW(string style);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimArcLenLstyleW(string style);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimChainCstyleW(string style);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimChainLstyleW(string style);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimDatumCstyleW(string style);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimDatumLstyleW(string style);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimDistCstyleW(string style);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimDistLstyleW(string style);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimFixedLeaders(bool setting);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimObjScale(bool setting);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimOvershoot(double overshoot);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimRadiusCstyleW(string style);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimRadiusLstyleW(string style);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimRunCstyleW(string style);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimRunLstyleW(string style);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimThousands(bool useThousandSeparator);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDimUndershoot(double undershoot);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDWFCompress(bool compress);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDXFBinary(bool binary);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDXFExplodeW(string wildcard);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDXFLineTypeFileW(string fileName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDXFPlaces(int places);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDXFTextStyleFileW(string fileName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDXFVersion(DXFVersion version);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefDynamicPointerPos(bool dynamic);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefEpixEditorW(string fileName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefFloatingPromptBar(bool floating);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefGreeking(int greeking);

        /// <summary>
        /// Seven values in the order CadGetPrefGuideStyle returns them.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefGuideStyle(
          GuideStyle pattern, int width, int colourIndex, int red, int green, int blue,
          int alpha);

        /// <summary>
        /// Same pinned Vector array contract as CadGetPrefGuides.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadPrefGuides(int numberOfAngles, Vector* angles);

        /// <summary>
        /// Four values in the getter's order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefHitRadius(
          HitRadius method, int normalHitRadius, int bHitGeneral, int bHitTextOnly);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefImagesDirW(string imgDir);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefJpegEditorW(string fileName);

        /// <summary>
        /// CadPrefLayNamesUnique also takes NameAssist.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefLayAssistApplic(NameAssist applic);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefLayAssistCfgW(string fileName);

        /// <summary>
        /// Shares the NameAssist type with CadPrefLayAssistApplic.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefLayNamesUnique(NameAssist setting);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefMeasureDialogues(bool dialogue);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefMenuCfgW(string fileName);

        /// <summary>
        /// Two doubles, normal then shifted, like the other nudge setters.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefNudgeMoveBy(double move, double shiftMove);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefNudgeMoveMode(NudgeParam mode);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefNudgeMovePercent(double move, double shiftMove);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefNudgeSwing(double ang, double shiftAng);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefNudgeZoom(double zoom, double shiftZoom);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefObjAssistApplic(NameAssist applic);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefObjAssistCfgW(string fileName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefOpenAs(bool openAsIcons);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefPLOHatchSpacing(double spacing);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefPLOPens(int nPens);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefPLOSize(double width, double height);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefProjectDefaultW(string directory);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefRasterCache(int percentage);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefRasterOpt1(bool useOpt);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefRasterOpt2(bool useOpt);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefRemoveTemplateW(string name);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefRenderConversion(RenderConversion conversion);

        /// <summary>
        /// Four values in the getter's order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefRenderImageSize(
          RenderSize imgSize, bool fixAspect, int imgW, int imgH);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefRightBtn(RightButton rightBtn);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefSelectCol(int colour);

        /// <summary>
        /// Takes a SetNameType and a SetNameFacet.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefSetName(SetNameType sn_type, SetNameFacet sn_value);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefShowSnapErrors(bool show);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefShowTextFormulas(bool show);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefShowZeroInches(bool show);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefSnapCycle(SnapCycle key);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefSnapHiddenLine(bool respect);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefSnapsAsWords(bool snapAsWord);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefStarAttrib(bool showStarAttrib);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefTemplatesW(string directory);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefTextDirW(string txtDir);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefTiffEditorW(string fileName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefViewC2D3D(bool setting);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefViewC3dHoriz(bool setting);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefViewC3dVert(bool setting);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefViewCChgCentre(bool setting);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefViewCExpanded(bool setting);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefViewCNew(bool setting);

        /// <summary>
        /// Takes a PrefViewControl and a ButtonVis.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefViewControl(PrefViewControl buttonID, ButtonVis buttonVisib);

        /// <summary>
        /// Takes a ViewControlOrient value.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefViewCOrient(ViewControlOrient setting);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefViewCPrevious(bool setting);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefViewCToBack(bool setting);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefViewCZoomBar(bool setting);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefViewCZoomExtents(bool setting);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefViewCZoomIn(bool setting);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefViewCZoomOut(bool setting);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefViewCZoomPopup(bool setting);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefViewCZoomRect(bool setting);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrefViewCZoomSel(bool setting);

        /// <summary>
        /// copy crosses as a four-byte BOOL.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrimitiveGet(int llink, int olink, int plink, bool copy);

        /// <summary>
        /// Continues the scan begun by CadPrimScanW; no arguments.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrimNext();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrimScanW(string scanEH);

        /// <summary>
        /// Takes scanEH and area doubles but no wildcard.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrimScanAreaW(
          string scanEH, double left, double top, double right, double bottom);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrimScanPolyW(ScanPoly scan, string scanEH);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrimScanPrimPolyW(
          ScanPoly scan, string scanEH, int llink, int olink, int plink);

        /// <summary>
        /// Takes a Snap value where CadObjectScanVolumeW takes scanEH and wildcard strings.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrimScanVolume(
          Snap typeCode, [In] ref Vector pt1, [In] ref Vector pt2);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrincipalWndNameW(string windowName);

        /// <summary>
        /// Writes what CadGetPrinterSetupWF reads.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPrinterSetupW(string printOption, string value);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadPromptW(string promptStr);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadQuadFaces();

        /// <summary>
        /// CadSaveProfileW is its counterpart.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRecallProfileW(string fileName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRecallView();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRedo();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRefreshInstances();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRegenText();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRemoveHoles();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRemoveMenuCommandW(string menuName);

        /// <summary>
        /// CadGetRenderFileSize is the read side.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRenderFileSize(int imageWidth, int imageHeight);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRenderOrientation(RenderOrient orient);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRenderQuality(RenderQuality quality);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRenderRefresh();

        /// <summary>
        /// Three ints after the file name, width, height, depth.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRenderToFileW(
          string filename, int width, int height, int depth);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRenderUpdateAll();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRenderUpdateEnv();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRenderUpdateGeometry();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRenderUpdateLights();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRenderUpdateView();

        /// <summary>
        /// depth is an int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRenderViewSaveW(string filename, int depth);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRenSelectionW(string objName);

        /// <summary>
        /// Takes the AliasName type only.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadResetAlias(AliasName aliasType);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadResetLayer();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadResetObject();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadResetPrim();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRestoreMenuState();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadReverseSel();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRevolveSel();

        /// <summary>
        /// Two doubles, start then end.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRevolveSelAngle(double startAngle, double endAngle);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRevolveSelPos([In] ref Vector pos, double angle);

        /// <summary>
        /// Nine arguments: startPt and extraPt by address, arcMode an RBandArc value, bulge last.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRubberBandArcWF(
          out Vector argPos, StringBuilder snap_sb, int snap_max, string prompt, Snap snapType,
          [In] ref Vector startPt, RBandArc arcMode, [In] ref Vector extraPt, double bulge);

        /// <summary>
        /// Centre by address after the prompt and snap type.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRubberBandCircleWF(
          out Vector argPos, StringBuilder snap_sb, int snap_max, string prompt, Snap snapType,
          [In] ref Vector centre);

        /// <summary>
        /// startPt by address and lineOptions as text.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRubberBandLineWF(
          out Vector argPos, StringBuilder snap_sb, int snap_max, string prompt,
          Snap snapType, [In] ref Vector startPt, string lineOptions);

        /// <summary>
        /// startPt must be a real variable even when startPtGiven is false, since ref accepts no
        /// null.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRubberBandNP(
          int nPoints, bool startPtGiven, [In] ref Vector startPt);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRubberBandRect();

        /// <summary>
        /// startPt by address and rectOptions as text.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRubberBandRectangleWF(
          out Vector argPos, StringBuilder snap_sb, int snap_max, string prompt, Snap snapType,
          [In] ref Vector startPt, string rectOptions);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadRubberFence();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSaveAsW(string fileName);
        /// <summary>
        /// width and height as ints.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSaveAsBmpW(string fileName, int width, int height);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSaveAsEpixW(string fileName, int width, int height);

        /// <summary>
        /// selectionOnlyFlag crosses as a four-byte BOOL.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSaveAsWRLW(string fileName, bool selectionOnlyFlag);

        /// <summary>
        /// Takes a layer link.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSaveLayer(int llink);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSavePreferences();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSaveProfileW(string fileName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSaveSetWndLayers();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSaveSetWndOnly();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSaveView();

        /// <summary>
        /// Takes a Schedule value.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSchedule(Schedule selectOption);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSelectAdd();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSelectAll();

        /// <summary>
        /// copy crosses as a four-byte BOOL.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSelectionGet(bool copy);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSelectObject();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSelectPoly(SelectionPoly selMode);
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSelectPrim();

        /// <summary>
        /// Takes a SelectionPoly value and an int triple.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSelectPrimPoly(SelectionPoly selMode, int llink, int olink, int plink);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSelectRemove();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSendToBack();

        /// <summary>
        /// Takes an AliasName and a name.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetAliasW(AliasName aliasType, string nameOfAlias);

        /// <summary>
        /// units as text and dp as an int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetAngleW(string units, int dp);

        /// <summary>
        /// axes is a plain ref and wrt an AxesRelative value.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetAxes(ref Axes axes, AxesRelative wrt);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetAxesAngle([In] ref Vector orient);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetAxesOrg([In] ref Vector org);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetAxesScale(double axesScale);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetAxesShow(bool show);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetCharStyleW(string cstyle);

        /// <summary>
        /// Name first and bool second, the reverse of the getter.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetCheckMenuCommandW(string menuName, bool check);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetClumpFaceMaterialW(string material);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetClumpMaterialW(string material);

        /// <summary>
        /// i indexes one point; pos goes by address.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetClumpPt(int i, [In] ref Vector pos);

        /// <summary>
        /// The pinned Vector array must hold nPoints entries.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadSetClumpPts(
          int nPoints, Vector* pointArray);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetColour(int colour);

        /// <summary>
        /// Five ints in the order CadGetSetColourEx returns them.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetColourEx(
          int colourIndex, int red, int green, int blue, int alpha);

        /// <summary>
        /// Same interleaving as CadExtInstanceObjectW.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetCurInstanceW(
          string filename, string lname, int llink, string oname, int olink);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetCursorFromFileW(string filename);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetEditLineStyleW(string lstyle);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetEditMaterialW(string material);
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetEditColourW(string colour);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetEditObjW(string objName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetEditTextW(string cstyle);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetFaceMaterialW(string material);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetFacet(int n);

        /// <summary>
        /// Takes a GridStatus value and two doubles.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetGrid(GridStatus gridState, double xgrid,
          double ygrid);

        /// <summary>
        /// options is a free-form string.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetGridExW(double xgrid, double ygrid, string options);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetJustW(string just);

        /// <summary>
        /// Takes a layer link.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetLayer(int llink);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetLightW(string light);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetLineStyleW(string lstyle);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetMousePos([In] ref Vector pos);

        /// <summary>
        /// Same llink and olink pair as CadCurObject.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetObject(int llink, int olink);

        /// <summary>
        /// Pointer only; no count accompanies it.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadSetPhotoCorners(Vector* pointArray4);

        /// <summary>
        /// Four doubles in xlo, ylo, xhi, yhi order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetPhotoExtent(
          double xlo, double ylo, double xhi, double yhi);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetPhotoEye([In] ref Vector eyePos);

        /// <summary>
        /// Takes PhotoKeep.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetPhotoFromCurProjection(PhotoKeep constrain);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetPhotoLook([In] ref Vector lookPos);

        /// <summary>
        /// Three values in the getter's order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetPhotoQuality(Quality quality, double angle,
          double rotation);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetPhotoSourceW(string photoSource);

        /// <summary>
        /// Full int triple.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetPrimitive(int llink, int olink, int plink);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetProfileW(string name);

        /// <summary>
        /// Count then pointer; the pinned array must hold nPoints Vectors.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadSetScanPoly(int nPoints, Vector* pointArray);

        /// <summary>
        /// Same count-then-pointer order as CadGetSelPoly.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static unsafe extern int CadSetSelPoly(int nPoints, Vector* pointArray);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetSnapBitmapW(string options);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetSnapPos([In] ref Vector pos);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetSolidMaterialW(string material);

        /// <summary>
        /// units as text and dp as an int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetUnitsW(string units, int dp);

        /// <summary>
        /// Takes ViewNudge; the getter returns int.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetViewNudgeMode(ViewNudge mode);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndAngle(double viewAngle);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndDefaultViewW(string viewName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndDeleteNamedViewW(string viewName);

        /// <summary>
        /// Takes WndDimension.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndDimension(WndDimension dimWnd);

        /// <summary>
        /// Four doubles in the getter's order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndExtent(
          double xlo, double ylo, double xhi, double yhi);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndEye([In] ref Vector eyePos);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndFromCurProjection();
        /// <summary>
        /// Takes the handle as an int, as CadGetSetWndHandle returns it.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndHandle(int cadHwnd);

        /// <summary>
        /// Takes HideMode.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndHide(HideMode hidden);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndLabelW(string wndLabel);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndLook([In] ref Vector lookAt);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndNameW(string wndName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndPaperW(string args);

        /// <summary>
        /// Four ints in the getter's order.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndPos(int left, int top, int right, int bottom);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndPreviousView(int prev);

        /// <summary>
        /// Takes WndProjection.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndProjection(WndProjection prjWnd);

        /// <summary>
        /// Takes Quality.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndQuality(Quality wndQual);

        /// <summary>
        /// Old name then new name, both strings.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndRenameViewW(string oldName, string newName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndRestoreNamedViewW(string viewName);

        /// <summary>
        /// CadSetWndSaveAxes is its counterpart.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndRestoreAxes();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndShowIntersect(bool show);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndSaveAxes();

        /// <summary>
        /// Takes SmoothFade.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndShowSmooth(SmoothFade fade);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndViewFromCurProjectionW(string viewName);
        /// <summary>
        /// Takes the wildcard and fills the first view name.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndViewScanStartWF(
          string wildcard, StringBuilder viewName_sb, int viewName_max);

        /// <summary>
        /// No wildcard; continues the view scan.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetWndViewNextWF(StringBuilder viewName_sb,
          int viewName_max);

        /// <summary>
        /// Takes the definition as one string; the name the getter takes is not a separate argument
        /// here.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetXMLAttrstyleW(string defn);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetXMLCharstyleW(string defn);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetXMLCurProjectionW(string xml);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetXMLLightstyleW(string defn);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetXMLLinestyleW(string defn);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetXMLMatstyleW(string defn);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSetXMLSchemaW(string defn);

        /// <summary>
        /// Takes a Slice value.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSliceSel(Slice delFlag);

        /// <summary>
        /// Takes a Snip value.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSnipSel(Snip delFlag);

        /// <summary>
        /// Add, Intersect and Subtract take only the triple; the Selection and Workpiece forms add
        /// a copy flag.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSolidAdd(int llink, int olink, int plink);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSolidAddWorkpiece(int llink, int olink, int plink, bool copy);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSolidCheckClash(int llink, int olink, int plink);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSolidIntersect(int llink, int olink, int plink);

        /// <summary>
        /// copy crosses as a four-byte BOOL.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSolidIntersectSelection(int llink, int olink, int plink, bool copy);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSolidSubtract(int llink, int olink, int plink);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSolidSubtractSelection(int llink, int olink, int plink, bool copy);
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSolidSubtractWorkpiece(int llink, int olink, int plink, bool copy);

        /// <summary>
        /// Takes a StartFileType and an int timeout.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadStartMicroGDS(StartFileType fileType, int timeout);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadStylePathW(string path);

        /// <summary>
        /// Takes a Style value and fills the first name.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadStyleScanWF(
          Style styleType, StringBuilder sName_sb, int sName_max);

        /// <summary>
        /// Same Style value; continues the scan.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadStyleScanNextWF(
          Style styleType, StringBuilder sName_sb, int sName_max);

        /// <summary>
        /// wholePri crosses as a four-byte BOOL.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadSweepSel(
          [In] ref Vector pathStart, [In] ref Vector pathEnd, bool wholePri);

        /// <summary>
        /// Takes a Docking value and two int positions.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarCustomCreateW(
          string tbName, Docking dock, string tbNameBeside, int xpos, int ypos);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarDeleteW(string tbName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarEnableItemW(string tbName, string tagName,
          bool enable);

        /// <summary>
        /// Out bool first, then toolbar and tag names.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarGetCheckButtonW(out bool check, string tbName,
          string tagName);

        /// <summary>
        /// Buffer pair first, then the two names.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarGetEditItemTextWF(
          StringBuilder editText_sb, int editText_max, string tbName, string tagName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarGetItemCountW(out int count, string tbName);

        /// <summary>
        /// Buffer pair and four out values precede the two names.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarGetItemInfoWF(
          StringBuilder cmdLine_sb, int cmdLine_max, out int index, out TBar controlType,
          out int menuItem, out int userData, string tbName, string tagName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarGetListCountW(out int count, string tbName,
          string tagName);

        /// <summary>
        /// Out int first, then two names.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarGetListCurSelW(out int selct, string tbName,
          string tagName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarInsertButtonW(
          string tbName, int insertBefore, string tagName, int resourceId);

        /// <summary>
        /// Eight arguments ending with a bitmap file name.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarInsertButtonFromFileW(
          string tbName, int insertBefore, string tagName, string cmdLine,
          TBarButton buttonType, string toolTip, int userData, string bitmapFilename);

        /// <summary>
        /// Eleven arguments ending with resource and bitmap ints.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarInsertButtonFromResourceW(
          string tbName, int insertBefore, string tagName, string cmdLine,
          TBarButton buttonType, string toolTip, int userData, string exeFilename,
          int resourceId, int buttonWidth, int bitmapIndex);

        /// <summary>
        /// Eleven arguments; unusedZero is passed as given.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarInsertControlW(
          string tbName, int insertBefore, string tagName, TBar controlType, int width,
          int height, string contents, int unusedZero, int eventId, string toolTip,
          int userData);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarInsertFlyoutW(string tbName, int insertBefore,
          string tagName, string flyoutName);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarInsertStatusW(
          string tbName, int insertBefore, string tagName, TBar controlType, int width,
          int height);

        /// <summary>
        /// Name first and out bool second, the reverse of CadTBarGetCheckButtonW.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarIsVisibleW(string tbName, out bool visibleFlag);

        /// <summary>
        /// Continues the item scan with no toolbar name.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarItemNextWF(
          StringBuilder tagName_sb, int tagName_max);

        /// <summary>
        /// Takes the toolbar name and fills the first tag.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarItemScanWF(
          StringBuilder tagName_sb, int tagName_max, string tbName);

        /// <summary>
        /// Continues the toolbar scan.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarNextWF(StringBuilder tbName_sb, int tbName_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarRemoveItemW(string tbName, string tagName);

        /// <summary>
        /// Starts the toolbar scan with no filter.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarScanWF(StringBuilder tbName_sb, int tbName_max);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarSetCheckButtonW(string tbName, string tagName,
          bool check);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarSetItemTextW(string tbName, string tagName,
          string contents);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarSetListCurSelW(string tbName, string tagName,
          int selct);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTBarVisibleW(string tbName, bool visibleFlag);

        // FormatOptions are documented in Appendix E of the MicroGDS Programmers Reference
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTraceAreaW([In] ref Vector pos, string offsets,
          int timeout, string inc, string options);

        /// <summary>
        /// from and moveTo are plain ref Axes, so both may be written back; C# allows one variable
        /// for both.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTransformCurObject(bool copy, ref Axes from,
          ref Axes moveTo);

        /// <summary>
        /// Same Axes contract as CadTransformCurObject.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTransformCurPrimitive(bool copy, ref Axes from,
          ref Axes moveTo);

        /// <summary>
        /// Same Axes contract as CadTransformCurObject.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTransformSelection(bool copy, ref Axes from,
          ref Axes moveTo);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadTriangulate();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadUnclumpSelection();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadUndo();

        /// <summary>
        /// CadUndoEnable is its counterpart.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadUndoDisable();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadUndoEnable();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadUndoSetMarker();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadUnloadEntityTable();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadUnloadStyleTable();

        /// <summary>
        /// whereAdd picks the position and redraw crosses as a BOOL.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadVertexAdd(int whereAdd, [In] ref Vector pos,
          bool redraw);

        /// <summary>
        /// vertex is an int index.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadVertexDelete(int vertex, bool redraw);

        /// <summary>
        /// vertex index, pos by address, redraw as a BOOL.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadVertexMove(int vertex, [In] ref Vector pos,
          bool redraw);

        /// <summary>
        /// Takes an Arrange value.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadWindowArrange(Arrange arrangement);

        /// <summary>
        /// Four doubles, left, top, right, bottom.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadWindowRedraw(
          double left, double top, double right, double bottom);

        /// <summary>
        /// Continues the window scan.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadWndNextWF(StringBuilder wndname_sb, int wndname_max);

        /// <summary>
        /// Takes the wildcard and fills the first name.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadWndScanStartWF(
          string wildName, StringBuilder wndname_sb, int wndname_max);

        /// <summary>
        /// Four doubles then an int padding.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadZoomArea(
          double left, double top, double right, double bottom, int padding);

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadZoomExtents();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadZoomSelection();

        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadUpdateViewThumbnail();

        /// <summary>
        /// Takes a ScreenUpdate value.
        /// </summary>
        [DllImport("mgdslink11.dll", CharSet = CharSet.Unicode)]
        public static extern int CadScreenUpdateMode(ScreenUpdate updateMode);

        #endregion
    }
}
