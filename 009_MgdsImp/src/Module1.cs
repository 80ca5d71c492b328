/*
 * Connects managed code to a native library. It declares native entry points for geometry, views,
 * strings, overlays, selections, phases, snaps and error objects. It also supplies the managed
 * load and unload sequence whose error texts speak of the C++ module failing to load. Loading goes
 * through InitializeLanguageSupport, which stores a stage message in a GCHandle slot, increments
 * ei and runs uw; a failure unwinds through CleanupAfterLoadFailure and reports the stored
 * message. Many helpers read the first 8 bytes of an opaque block as a GCHandle, so each slot must
 * be allocated before it is set or read and freed only once. Other helpers convert points and
 * vectors to and from the Adk types and map wParam bits to Windows Forms keys and buttons.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ConstrainedExecution;
using System.Security;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Threading;
using Dravarel.Adk;
using Dravarel.MgdsImp;
using Dravarel.Adk.UI;

internal partial class Module1
{
	/// <summary>
	/// FixedAddressValueType keeps this static at one address for the life of the app domain, so
	/// native code can hold a pointer to it. The same holds for every field below.
	/// ResetStartupProgress puts it back to NotCalled.
	/// </summary>
	[FixedAddressValueType]
	internal static c.Progress.State StartupProgress;

	/// <summary>
	/// Only ResetShutdownFlag writes this field here, setting it to false.
	/// </summary>
	[FixedAddressValueType]
	internal static bool ShutdownStarted;

	/// <summary>
	/// Returned to NotCalled by ResetUnloadProgress.
	/// </summary>
	[FixedAddressValueType]
	internal static c.Progress.State UnloadProgress;

	/// <summary>
	/// Returned to NotCalled by ResetExitProgress.
	/// </summary>
	[FixedAddressValueType]
	internal static c.Progress.State ExitProgress;

	/// <summary>
	/// Once-only gate for OnDomainUnload. It is an int rather than a bool so that
	/// Interlocked.Exchange can swap 0 for 1 atomically, and only the caller that sees the old 0
	/// runs the exit callback. ResetExitCallbackFlag reopens the gate.
	/// </summary>
	[FixedAddressValueType]
	internal static int ExitCallbackRan;

	/// <summary>
	/// OnDomainUnload does nothing while this is 0. ResetExitHandlerFlag writes 0, which turns that
	/// path off until something stores a nonzero value again.
	/// </summary>
	[FixedAddressValueType]
	internal static int ExitHandlerRegistered;

	/// <summary>
	/// Returned to NotCalled by ResetInitProgress.
	/// </summary>
	[FixedAddressValueType]
	internal static c.Progress.State InitProgress;

	/// <summary>
	/// Capacity, in entries, of the app-domain exit list. _initatexit_app_domain sets it to 32,
	/// which matches its 256-byte buffer when each function pointer takes 8 bytes.
	/// </summary>
	[FixedAddressValueType]
	internal static ulong __exit_list_size_app_domain;

	/// <summary>
	/// Start of the app-domain exit list, stored in the form returned by _encode_pointer rather
	/// than as a raw address.
	/// </summary>
	[FixedAddressValueType]
	internal unsafe static delegate*<void>* __onexitbegin_app_domain;

	/// <summary>
	/// End of the used part of the exit list. _initatexit_app_domain copies the encoded begin value
	/// into it, so begin equal to end means the list holds no entries.
	/// </summary>
	[FixedAddressValueType]
	internal unsafe static delegate*<void>* __onexitend_app_domain;

	/// <summary>
	/// Counts EnsureModuleHandle calls that have not yet been matched by ReleaseModuleHandle.
	/// EnsureModuleHandle resets it to 0 when it has to create the handle, and ReleaseModuleHandle
	/// calls vn when it reaches 0.
	/// </summary>
	[FixedAddressValueType]
	internal static int AtexitRefCount;

	/// <summary>
	/// GetModuleHandleValue reads this as a GCHandle pointer when it is not null.
	/// EnsureModuleHandle sets it to null before calling vl.
	/// </summary>
	[FixedAddressValueType]
	internal unsafe static void* HostHandleCookie;

	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public extern static unsafe void* _getFiberPtrId();

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static void _amsg_exit(int p0);

	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public extern static void __security_init_cookie();

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static void Sleep(uint p0);

	/// <summary>
	/// Used by InitializeLanguageSupport to report a load failure. The text comes from the GCHandle
	/// slot of the LanguageSupport block, and the second argument is the caught exception, or null
	/// for a thrown object that is not an Exception.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static void ThrowModuleLoadException(string p0, Exception p1);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static void ThrowModuleLoadException(string p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static void ReportModuleLoadFailure();

	/// <summary>
	/// Called by CleanupAfterLoadFailure when the cleanup itself throws. It receives both the
	/// exception that started the cleanup and the one raised during it.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static void ThrowNestedModuleLoadException(Exception p0, Exception p1);

	/// <summary>
	/// InitializeUninitializer passes an EventHandler wrapping OnDomainUnload here.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static void RegisterModuleUninitializer(EventHandler p0);

	/// <summary>
	/// DefaultDomainExit calls this only when el is set, and then resets the native startup state
	/// to uninitialized.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static void _cexit();

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static void terminate();

	/// <summary>
	/// Error, string and exception objects below follow one pattern: Construct and Copy take the
	/// destination storage first, and the matching Destroy call takes the same pointer.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static std.l* CopyStdError(std.l* p0, std.l* p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroyStdError(std.l* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static sbyte* GetStdErrorMessage(std.l* p0);

	/// <summary>
	/// Used by the Create*Adaptor helpers to get 40 bytes of native memory. Each of them checks for
	/// a null result before initializing the block.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void* @new(ulong p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void delete(void* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DeleteArray(void* p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static std.exception* CopyStdException(std.exception* p0, std.exception* p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroyStdException(std.exception* p0);

	/// <summary>
	/// _initatexit_m and _initatexit_app_domain pass their fresh exit-list buffers through this
	/// before storing them, so the fields hold encoded values and not raw addresses.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void* _encode_pointer(void* p0);

	/// <summary>
	/// Values stored after _encode_pointer, such as __onexitbegin_app_domain, must go through this
	/// before they can be used as addresses again.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void* _decode_pointer(void* p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void* _encoded_null();
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static int __FrameUnwindFilter(_EXCEPTION_POINTERS* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static Quark CreateQuark(char* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static char* GetQuarkName(Quark* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	[return: MarshalAs(UnmanagedType.U1)]
	public unsafe extern static bool AreEqual(Quark* p0, Quark* p1);
	/// <summary>
	/// Vector2D, Vector, Point2D and Point are opaque fixed-size blocks that only the native side
	/// can lay out. Each one is built in caller-supplied storage passed as the first argument and
	/// is read back through the Get accessors.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16I* ConstructVector2D(OpaqueBlock16I* p0, double p1, double p2);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static double GetVector2DX(OpaqueBlock16I* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static double GetVector2DY(OpaqueBlock16I* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock24B* ConstructVector(OpaqueBlock24B* p0);

	/// <summary>
	/// FromAdkVector calls this overload with the Adk X, Y and Z, ignores the return value and then
	/// reads the block it passed in, so construction happens in place.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock24B* ConstructVector(OpaqueBlock24B* p0, double p1, double p2, double p3);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static double GetVectorX(OpaqueBlock24B* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static double GetVectorY(OpaqueBlock24B* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static double GetVectorZ(OpaqueBlock24B* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock24B* CopyVector(OpaqueBlock24B* p0, OpaqueBlock24B* p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock24B* MultiplyVector(OpaqueBlock24B* p0, OpaqueBlock24B* p1, double p2);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock24B* DivideVector(OpaqueBlock24B* p0, OpaqueBlock24B* p1, double p2);
	/// <summary>
	/// FromAdkVector uses this length to reject vectors that are not of unit length.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static double GetVectorLength(OpaqueBlock24B* p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16H* ConstructPoint2D(OpaqueBlock16H* p0, double p1, double p2);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static double GetPoint2DX(OpaqueBlock16H* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static double GetPoint2DY(OpaqueBlock16H* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16H* midpoint(OpaqueBlock16H* p0, OpaqueBlock16H* p1, OpaqueBlock16H* p2);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock24A* ConstructPoint(OpaqueBlock24A* p0);

	/// <summary>
	/// FromAdkPoint calls this with coordinates already divided by 0.0001, so the three doubles are
	/// in the native unit and not in Adk units.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock24A* ConstructPoint(OpaqueBlock24A* p0, double p1, double p2, double p3);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void GetPointCoordinates(OpaqueBlock24A* p0, double* p1);
	/// <summary>
	/// GetPointX, GetPointY and GetPointZ return native-unit coordinates, which ToAdkPoint
	/// multiplies by 0.0001.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static double GetPointX(OpaqueBlock24A* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static double GetPointY(OpaqueBlock24A* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static double GetPointZ(OpaqueBlock24A* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock24B* GetPlaneNormal(Plane* p0, OpaqueBlock24B* p1);
	/// <summary>
	/// View helpers all take the native VIEW as the first argument. The getters that return Plane,
	/// Box or Vector blocks also take the destination block the caller supplies.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static Plane* GetViewPlane(VIEW* p0, Plane* p1, ulong p2);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void SetViewPlane(VIEW* p0, Plane* p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroyView(VIEW* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static ulong GetViewPlaneCount(VIEW* p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static VIEW_CUBE* GetViewCube(VIEW* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static VIEW_CUBE* GetConstViewCube(VIEW* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	[return: MarshalAs(UnmanagedType.U1)]
	public unsafe extern static bool IsPerspectiveView(VIEW* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	[return: MarshalAs(UnmanagedType.U1)]
	public unsafe extern static bool IsPlanView(VIEW* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	[return: MarshalAs(UnmanagedType.U1)]
	public unsafe extern static bool IsElevationView(VIEW* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static double GetViewScale(VIEW* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static double GetViewAngle(VIEW* p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void AddHandlableReference(VELVOVO.IHandlable* p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static int GetScreenWidth();

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static int GetScreenHeight();

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static ulong GetMemoryLimit();
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static ulong GetMemoryReserve();

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void ResetView(VIEW* p0);

	/// <summary>
	/// Two of the ConstructString overloads take a character pointer, one of them with an explicit
	/// length. AssignString replaces content with the same pointer and length pair.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static std.al* ConstructString(std.al* p0, char* p1, ulong p2);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static std.al* ConstructString(std.al* p0, char* p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroyString(std.al* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static char* GetStringChars(std.al* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static char* GetStringData(std.al* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static ulong GetStringLength(std.al* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public extern static int NarrowToInt(ulong p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static VIEW* ConstructView(VIEW* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void SetViewProjection(VIEW* p0, ViewProjType p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void SetViewScale(VIEW* p0, double p1);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	[return: MarshalAs(UnmanagedType.U1)]
	public unsafe extern static bool TryGetViewBox(VIEW* p0, OpaqueBlock32A* p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock32A* GetViewBox(VIEW* p0, OpaqueBlock32A* p1);
	/// <summary>
	/// FromAdkPoint throws ArgumentOutOfRangeException when this returns false for the freshly
	/// built point.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	[return: MarshalAs(UnmanagedType.U1)]
	public unsafe extern static bool withinWorld(OpaqueBlock24A* p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static double GetVectorAngle(OpaqueBlock24B* p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static Plane* ConstructPlane(Plane* p0, OpaqueBlock24B* p1, OpaqueBlock24A* p2);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock24A* GetPlaneOrigin(Plane* p0, OpaqueBlock24A* p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	[return: MarshalAs(UnmanagedType.U1)]
	public unsafe extern static bool IsStringEmpty(std.al* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void put_axes(AXES* p0, OpaqueBlock24B* p1, OpaqueBlock24B* p2, OpaqueBlock24B* p3);
	/// <summary>
	/// A Box is built from two Point2D blocks. GetBoxMin and GetBoxMax copy the corners back out
	/// into caller storage.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock32A* ConstructBox(OpaqueBlock32A* p0, OpaqueBlock16H* p1, OpaqueBlock16H* p2);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16H* GetBoxMin(OpaqueBlock32A* p0, OpaqueBlock16H* p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16H* GetBoxMax(OpaqueBlock32A* p0, OpaqueBlock16H* p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static void _invalid_parameter_noinfo();
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void get_axes(OpaqueBlock24A* p0, OpaqueBlock24B* p1, OpaqueBlock24B* p2, OpaqueBlock24B* p3, LOCATION* p4);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static double AdkPerspectiveAngleFixup(int p0, double p1, double p2, double p3);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static void throwIntCast();
	/// <summary>
	/// DestroyCommandFactory, DestroyCommand and DestroyCommandSettings all cast their argument to
	/// IHandlable and route it here.
	/// </summary>
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroyHandlable(VELVOVO.IHandlable* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static VELVOVO.IHandlable* CopyHandlable(VELVOVO.IHandlable* p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void ReleaseHandlable(VELVOVO.IHandlable* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static DMS2.Address* ConstructAddress(DMS2.Address* p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static DMS2.Address.PODTYPE* GetAddressPod(DMS2.Address* p0, DMS2.Address.PODTYPE* p1);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static ConstMGDSDocument* GetPointerDocument(KRPtrBase* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static DMS2.Address* GetPointerAddress(KRPtrBase* p0, DMS2.Address* p1);

	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void* DestroySubscription(EVSubscriptionBase* p0, uint p1);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public extern static CommandFlags CombineCommandFlags(CommandFlags p0, CommandFlags p1);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	[return: MarshalAs(UnmanagedType.U1)]
	public unsafe extern static bool IsCollectionEmpty(VELVOVO.CollectionBase* p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static VELVOVO.OpaqueBlock8J* GetSnapHits(SNAP* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroySnapHit(SNAP.Hit* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroySnap(SNAP* p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroyError(MAError* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static MAError* CopyError(MAError* p0, MAError* p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static MAErrorBase* CopyErrorBase(MAErrorBase* p0, MAErrorBase* p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static VELVOVO.VelvovoError* CopyVelvovoError(VELVOVO.VelvovoError* p0, VELVOVO.VelvovoError* p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static an* ConstructOverlayEntry(an* p0, OpaqueBlock16C* p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroyOverlayEntry(an* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void ResetOverlayEntry(an* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroyOverlayList(VELVOVO.OpaqueBlock8K* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16C* GetOverlayListFirst(VELVOVO.OpaqueBlock8K* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16C* GetOverlayListLast(VELVOVO.OpaqueBlock8K* p0);
	/// <summary>
	/// The adaptor pointer holder is built around a DisposedAdaptor and can later be reset to point
	/// at a different one. CreateDisposedAdaptor produces such adaptors.
	/// </summary>
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static std.ay* ConstructAdaptorPointer(std.ay* p0, CommandGlue.DisposedAdaptor* p1);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroyAdaptorPointer(std.ay* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void ResetAdaptorPointer(std.ay* p0, CommandGlue.DisposedAdaptor* p1);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static std.bc* ConstructHitList(std.bc* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroyHitList(std.bc* p0);
	/// <summary>
	/// Begin and End each fill a caller-supplied iterator over an overlay collection. Advance moves
	/// an iterator on, Equal compares two iterators, and Dereference yields a pointer to the
	/// NativeOverlay pointer it stands on.
	/// </summary>
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static std.bd.be* GetOverlayBegin(std.bd* p0, std.bd.be* p1);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static std.bd.be* GetOverlayEnd(std.bd* p0, std.bd.be* p1);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static bf* ConstructOverlayAccessor(bf* p0, OpaqueBlock16A* p1);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroyOverlayAccessor(bf* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void ReleaseOverlayAccessor(bf* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static NativeOverlay** DereferenceOverlayIterator(std.bd.be* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static std.bd.be* AdvanceOverlayIterator(std.bd.be* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	[return: MarshalAs(UnmanagedType.U1)]
	public unsafe extern static bool OverlayIteratorsEqual(std.bd.be* p0, std.bd.be* p1);
	/// <summary>
	/// Guards and accessors below are built over the overlay blocks returned by GetAddedOverlays
	/// and GetRemovedOverlays. Each has separate Destroy and Release entry points.
	/// </summary>
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static bi* ConstructOverlayGuard(bi* p0, OpaqueBlock16B* p1);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroyOverlayGuard(bi* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void ReleaseOverlayGuard(bi* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static std.bl* ConstructStringHolder(std.bl* p0, std.al* p1);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroyStringHolder(std.bl* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static std.al* GetHeldString(std.bl* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static std.al* GetHeldStringConst(std.bl* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroyStringBuffer(std.bm* p0);
	/// <summary>
	/// Builds an error from a native string and an int into caller storage. DestroyError takes the
	/// same pointer.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static MAError* ConstructError(MAError* p0, std.al* p1, int p2);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static VELVOVO.OpaqueBlock8K* ConstructOverlayList(VELVOVO.OpaqueBlock8K* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void _CxxThrowException(void* p0, _s__ThrowInfo* p1);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static unsafe int saveRustObject(VELVOVO.IHandlable* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static int _purecall();
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static unsafe int saveExceptionString(std.al* p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static std.bd* GetOverlays(NativeOverlaySet* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16A* GetAddedOverlays(NativeOverlaySet* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16B* GetRemovedOverlays(NativeOverlaySet* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16B* GetPromotedOverlays(NativeOverlaySet* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16C* GetDisposedOverlays(NativeOverlaySet* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static int CorBindToRuntimeEx(char* p0, char* p1, uint p2, _GUID* p3, _GUID* p4, void** p5);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static SNAP* ConstructSnap(SNAP* p0, VELVOVO.OpaqueBlock8J* p1, SNAP.Hit* p2);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16E* GetSnapPointer(SNAP* p0, OpaqueBlock16E* p1);

	/// <summary>
	/// Two ways to build a snap hit: from a link, a SnapResult and a hit list, or from a document
	/// and a point.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static SNAP.Hit* ConstructSnapHit(SNAP.Hit* p0, KRLink* p1, SnapResult p2, std.bc* p3);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static SNAP.Hit* ConstructSnapHit(SNAP.Hit* p0, ConstMGDSDocument* p1, OpaqueBlock24A* p2);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16I* ConstructVector2D(OpaqueBlock16I* p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static std.al* ConstructString(std.al* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static std.al* AssignString(std.al* p0, char* p1, ulong p2);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void ReleaseString(std.al* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static DMS2.Address* ConstructAddress(DMS2.Address* p0, DMS2.Address.PODTYPE p1);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static ushort GetPointerType(KRPtrBase* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static KRPtrBase* ConstructPointer(KRPtrBase* p0, ConstMGDSDocument* p1, DMS2.Address p2);

	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16D* ConstructSelectionEntry(OpaqueBlock16D* p0, KRPtrPod* p1);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroySelectionHolder(VELVOVO.OpaqueBlock8M* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static VELVOVO.OpaqueBlock8M* ConstructSelectionHolder(VELVOVO.OpaqueBlock8M* p0, Selection* p1);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static Selection* GetHeldSelection(VELVOVO.OpaqueBlock8M* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	[return: MarshalAs(UnmanagedType.U1)]
	public unsafe extern static bool IsPointerValid(KRPtrBase* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	[return: MarshalAs(UnmanagedType.U1)]
	public unsafe extern static bool IsPointerNull(KRPtrBase* p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void AddToSelection(Selection* p0, OpaqueBlock16D* p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void RemoveFromSelection(Selection* p0, OpaqueBlock16D* p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void ClearSelection(Selection* p0);
	/// <summary>
	/// Selection iteration uses caller-supplied const_iterator storage for Begin and End,
	/// GetSelectionCurrent for the entry, and the iterator AreEqual overload for the end test.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static Selection.const_iterator* GetSelectionBegin(Selection* p0, Selection.const_iterator* p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static Selection.const_iterator* GetSelectionEnd(Selection* p0, Selection.const_iterator* p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16D* GetSelectionCurrent(Selection.const_iterator* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	[return: MarshalAs(UnmanagedType.U1)]
	public unsafe extern static bool AreEqual(Selection.const_iterator* p0, Selection.const_iterator* p1);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static KRPtrBase* ConstructPointer(KRPtrBase* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16E* ConstructSnapPointer(OpaqueBlock16E* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16E* ConstructSnapPointer(OpaqueBlock16E* p0, KRPtrPod* p1);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16G* ConstructElementPointer(OpaqueBlock16G* p0, KRPtrPod* p1);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16F* ConstructLinkedPointer(OpaqueBlock16F* p0, KRPtrPod* p1);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static Identifier* ConstructIdentifier(Identifier* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock16C* GetOverlayItems(NativeOverlay* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.U1)]
	[SuppressUnmanagedCodeSecurity]
	public extern static bool AreEqual(Identifier p0, Identifier p1);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static int ReleaseMutex(void* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static RasterTileManager* GetRasterTileManager();
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static VELVOVO.WindowsMemoryStatus* ConstructMemoryStatus(VELVOVO.WindowsMemoryStatus* p0); 
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static ulong GetAvailableMemory(VELVOVO.WindowsMemoryStatus* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static MicroGDSSession* getMicroGDSSession();
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void* GetPointerTarget(KRPtrBase* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroyPhase(KRPhase* p0);

	/// <summary>
	/// Adds or subtracts an 8-byte offset block to or from a point and writes the result into the
	/// storage given as the first argument.
	/// </summary>
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock24A* AddOffset(OpaqueBlock24A* p0, OpaqueBlock24A* p1, OpaqueBlock8A* p2);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static OpaqueBlock24A* SubtractOffset(OpaqueBlock24A* p0, OpaqueBlock24A* p1, OpaqueBlock8A* p2);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void DestroyPhaseHolder(VELVOVO.OpaqueBlock8L* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static VELVOVO.OpaqueBlock8L* CopyPhaseHolder(VELVOVO.OpaqueBlock8L* p0, VELVOVO.OpaqueBlock8L* p1);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.U1)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static bool HasPhase(VELVOVO.OpaqueBlock8L* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static KRPhaseHandlable* GetPhase(VELVOVO.OpaqueBlock8L* p0);
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static KRPhaseHandlable* GetPhaseConst(VELVOVO.OpaqueBlock8L* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static int GetClientRect(HWND__* p0, tagRECT* p1);

	/// <summary>
	/// Builds a phase from an int into caller storage. Status, colour and selection are then set or
	/// read through the calls that take the same KRPhase pointer.
	/// </summary>
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static KRPhase* ConstructPhase(KRPhase* p0, int p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void SetPhaseStatus(KRPhase* p0, KRPhaseStatus p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void SetPhaseColour(KRPhase* p0, ColourVal p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static Selection* GetPhaseSelection(KRPhase* p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public extern static ColourVal GetColourValue(ushort p0);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static Identifier* ConstructIdentifier(Identifier* p0, Identifier.PODTYPE p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static Identifier.PODTYPE* GetIdentifierPod(Identifier* p0, Identifier.PODTYPE* p1);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static VELVOVO.OpaqueBlock8L* GetViewerPhase(ViewerBase* p0);

	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static void SetViewerPhase(ViewerBase* p0, KRPhase* p1);
	[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true)]
	[MethodImpl(MethodImplOptions.Unmanaged)]
	[return: MarshalAs(UnmanagedType.U1)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe extern static bool IsPointerDeleted(KRPtrBase* p0);

	/// <summary>
	/// Answers whether code is running under the native entry routine, judged from two native
	/// reason fields.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal static bool IsNativeDllMainActive()
	{

		// uint.MaxValue in __native_dllmain_reason counts as active without checking anything
		// else.
		if (__native_dllmain_reason == uint.MaxValue)
		{
			return true;
		}
		else if (__native_vcclrit_reason != uint.MaxValue)
		{
			// Any value other than uint.MaxValue in __native_vcclrit_reason also counts as active.
			return true;
		}
		// Otherwise only reasons 0 and 1 count as not active. For example, a reason of 2 returns
		// true and a reason of 1 returns false.
		return __native_dllmain_reason != 1 && __native_dllmain_reason != 0;
	}

	/// <summary>
	/// Matches the shape of a callback that receives an untyped cookie and returns an int. The
	/// cookie is ignored and the method always returns 0.
	/// </summary>
	internal static unsafe int DefaultDomainKeepAlive(void* cookie)
	{
		// Keeps a boxed int reachable up to this point. It has no other effect.
		GC.KeepAlive(Int32.MaxValue);
		return 0;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal static bool IsStartupPending()
	{
		// True in two cases: uf() holds while ee is false, or ug() holds while eh is false and the
		// native startup state is still uninitialized. The second case is only reached when the
		// first is false.
		return (uf() && !ee) || (ug() && !eh && __native_startup_state == __enative_startup_state.__uninitialized);
	}

	/// <summary>
	/// Clearing this flag makes OnDomainUnload skip its exit work until the flag is set nonzero
	/// again.
	/// </summary>
	internal static void ResetExitHandlerFlag()
	{
		ExitHandlerRegistered = 0;
	}

	/// <summary>
	/// Reopens the once-only gate in OnDomainUnload, so a later unload event can run the exit
	/// callback again.
	/// </summary>
	internal static void ResetExitCallbackFlag()
	{
		ExitCallbackRan = 0;
	}

	/// <summary>
	/// Sets ShutdownStarted back to false.
	/// </summary>
	internal static void ResetShutdownFlag()
	{
		ShutdownStarted = false;
	}

	/// <summary>
	/// The four Reset*Progress methods each return one progress field to NotCalled and touch
	/// nothing else.
	/// </summary>
	internal static void ResetStartupProgress()
	{
		StartupProgress = c.Progress.State.NotCalled;
	}

	internal static void ResetExitProgress()
	{
		ExitProgress = c.Progress.State.NotCalled;
	}

	internal static void ResetInitProgress()
	{
		InitProgress = c.Progress.State.NotCalled;
	}

	internal static void ResetUnloadProgress()
	{
		UnloadProgress = c.Progress.State.NotCalled;
	}

	/// <summary>
	/// Needs a LanguageSupport block whose slot already holds a GCHandle from
	/// ConstructLanguageSupport, because SetHandleTarget reads that handle.
	/// </summary>
	internal static unsafe void InitializeDefaultAppDomain(c.LanguageSupport* a)
	{
		// Stores the stage message before calling ui, so that if ui throws, the message read back
		// by InitializeLanguageSupport names this stage.
		SetHandleTarget((OpaqueBlock8H*)a, "The C++ module failed to load while attempting to initialize the default appdomain.\n");
		ui();
	}

	/// <summary>
	/// Registers OnDomainUnload with the native uninitializer list. Like
	/// InitializeDefaultAppDomain, it first stores its own stage message in the slot.
	/// </summary>
	[DebuggerStepThrough]
	internal static unsafe void InitializeUninitializer(c.LanguageSupport* a)
	{
		SetHandleTarget((OpaqueBlock8H*)a, "The C++ module failed to load during registration for the unload events.\n");
		// OnDomainUnload is static, so the EventHandler keeps no instance alive.
		RegisterModuleUninitializer( new EventHandler(Module1.OnDomainUnload));
	}

	/// <summary>
	/// Wrapper around _app_exit_callback, used by CleanupAfterLoadFailure.
	/// </summary>
	internal static unsafe void RunAppExitCallback()
	{
		_app_exit_callback();
	}

	/// <summary>
	/// Runs the exit callback and then clears ee and eh. The native teardown through _cexit runs
	/// only when el is set. The cookie is ignored and the return is always 0.
	/// </summary>
	internal static unsafe int DefaultDomainExit(void* cookie)
	{
		// The callback runs before the flags are cleared, so any code it calls still sees them as
		// they were on entry.
		_exit_callback();
		ee = false;
		// el makes _cexit run at most once per setting of el, because the branch clears el on its
		// way out.
		if (el)
		{
			_cexit();
			// Resetting the native startup state lets IsStartupPending report pending again,
			// provided ug() holds and eh is false.
			__native_startup_state = __enative_startup_state.__uninitialized;
			el = false;
		}
		// eh is cleared whether or not the _cexit branch ran.
		eh = false;
		return 0;
	}

	/// <summary>
	/// PrePrepareMethod together with the reliability contract asks the runtime to prepare this
	/// handler ahead of time, so it can run during unload without a JIT step.
	/// </summary>
	[PrePrepareMethod]
	[ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
	internal static void OnDomainUnload(object source, System.EventArgs arguments)
	{
		// Both conditions must hold: ExitHandlerRegistered is nonzero, and this call is the first
		// to swap ExitCallbackRan from 0 to 1. A second unload event finds 1 and does nothing, so
		// the callback runs at most once until ResetExitCallbackFlag.
		if (ExitHandlerRegistered != 0 && Interlocked.Exchange(ref ExitCallbackRan, 1) == 0)
		{
			// ei is decremented before the callback, and the result is kept. For example, if ei is
			// 1 on entry it becomes 0, cause_shutdown is true and uz runs after the callback. If
			// ei is 2, it becomes 1 and uz is skipped.
			bool cause_shutdown = Interlocked.Decrement(ref ei) == 0;
			_app_exit_callback();
			if (cause_shutdown)
				uz();
		}
	}

	/// <summary>
	/// Undoes the increment that InitializeLanguageSupport made to ei, running the app exit
	/// callback on the way. Any failure here is reported together with the original load failure.
	/// </summary>
	[DebuggerStepThrough]
	[ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
	internal static unsafe void CleanupAfterLoadFailure(c.LanguageSupport* a, System.Exception innerException)
	{
		try
		{
			// Unlike OnDomainUnload, there is no ExitCallbackRan gate here. Every call decrements
			// ei and runs the callback, and uz follows only when ei reaches 0.
			bool cause_shutdown = Interlocked.Decrement(ref ei) == 0;
			RunAppExitCallback();
			if (cause_shutdown)
				uz();
		}
		catch (System.Exception unmanaged2ManagedException)
		{
			// The original exception comes first and the cleanup exception second, so neither is
			// lost.
			ThrowNestedModuleLoadException(innerException, unmanaged2ManagedException);
		}
		catch
		{
			// This catch runs for thrown objects that do not derive from Exception. Null stands in
			// for the cleanup error in that case.
			ThrowNestedModuleLoadException(innerException, (Exception)null);
		}
	}

	/// <summary>
	/// Loads the module through uw. If uw fails, the method rolls back its ei increment and then
	/// raises a module-load exception carrying the stage message found in the GCHandle slot of a.
	/// </summary>
	[DebuggerStepThrough]
	[ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
	internal static unsafe void InitializeLanguageSupport(c.LanguageSupport* a)
	{
		// Records whether ei was really incremented, so the catch blocks decrement it only in that
		// case and the count never drops below its value before the call.
		bool incremented=false;
		// Marks the following try as a constrained execution region, so its finally runs with the
		// runtime's reliability guarantees.
		RuntimeHelpers.PrepareConstrainedRegions();
		try
		{
			SetHandleTarget((OpaqueBlock8H*)a, "The C++ module failed to load.\n");
			RuntimeHelpers.PrepareConstrainedRegions();
			// The empty try with all the work in finally keeps a thread abort from landing between
			// the Interlocked.Increment and setting incremented. Either both happen or neither
			// does.
			try
			{
			}
			finally
			{
				Interlocked.Increment(ref ei);
				incremented = true;
			}
			// Any exception from uw reaches the catch blocks below. Stage methods that call
			// SetHandleTarget on the same block before failing replace the message that gets
			// reported.
			uw(a);
		}
		catch (System.Exception unmanaged2ManagedException)
		{
			// CleanupAfterLoadFailure throws its own nested exception if the cleanup fails, in
			// which case the ThrowModuleLoadException below is not reached.
			if (incremented)
				CleanupAfterLoadFailure(a, unmanaged2ManagedException);
			// The message is read after cleanup, so it reflects the last SetHandleTarget on a
			// before the failure, such as the default-appdomain or unload-registration text.
			ThrowModuleLoadException(GetHandleTarget((OpaqueBlock8H*)a), unmanaged2ManagedException);
		}
		catch
		{
			if (incremented)
				CleanupAfterLoadFailure(a, (Exception)null);
			// Same reporting for thrown objects that do not derive from Exception. Null replaces
			// the inner exception.
			ThrowModuleLoadException(GetHandleTarget((OpaqueBlock8H*)a), (Exception)null);
		}
	}

	/// <summary>
	/// Must run before any SetHandleTarget or GetHandleTarget on this block, because those read the
	/// handle this call stores.
	/// </summary>
	internal static unsafe c.LanguageSupport* ConstructLanguageSupport(c.LanguageSupport* a)
	{
		// LanguageSupport is treated as an 8-byte handle slot, so its first 8 bytes receive the
		// GCHandle value.
		AllocateHandle((OpaqueBlock8H*)a);
		return a;
	}

	/// <summary>
	/// Frees the handle and zeroes the slot. After this, any GetHandleTarget or SetHandleTarget on
	/// the block fails, because a zero handle cannot be turned back into a GCHandle.
	/// </summary>
	internal static unsafe void DestroyLanguageSupport(c.LanguageSupport* a)
	{
		FreeHandle((OpaqueBlock8H*)a);
	}

	/// <summary>
	/// Allocates a normal GCHandle with a null target and writes its value as a 64-bit integer into
	/// the first 8 bytes of a. The collector never frees the handle on its own, so every allocation
	/// needs a matching FreeHandle.
	/// </summary>
	[DebuggerStepThrough]
	internal static unsafe OpaqueBlock8H* AllocateHandle(OpaqueBlock8H* a)
	{
		// A null target keeps nothing alive until SetHandleTarget stores an object.
		System.IntPtr intptr = (System.IntPtr)System.Runtime.InteropServices.GCHandle.Alloc((object)null);
		*(long*)a = intptr.ToInt64();
		return a;
	}

	/// <summary>
	/// Reverses AllocateHandle. The slot is zeroed after the free, so a second call on the same
	/// block fails in the GCHandle cast with InvalidOperationException instead of freeing twice.
	/// </summary>
	[DebuggerStepThrough]
	internal static unsafe void FreeHandle(OpaqueBlock8H* a)
	{
		// Rebuilds the handle from the 64-bit value that AllocateHandle stored. The explicit cast
		// to GCHandle works the same way as GCHandle.FromIntPtr.
		System.IntPtr intptr = new System.IntPtr(*(long*)a);
		System.Runtime.InteropServices.GCHandle gchandle = (System.Runtime.InteropServices.GCHandle)intptr;;
		// Only the handle is released here. The target object becomes collectable once nothing
		// else refers to it.
		gchandle.Free();
		*(long*)a = 0L;
	}

	/// <summary>
	/// Replaces the target of an existing handle with a string, which stays reachable until the
	/// target changes or the handle is freed. Returns a so the call can be chained.
	/// </summary>
	[DebuggerStepThrough]
	internal static unsafe OpaqueBlock8H* SetHandleTarget(OpaqueBlock8H* a, string t)
	{
		System.IntPtr intptr = new System.IntPtr(*(long*)a);
		System.Runtime.InteropServices.GCHandle gchandle = (System.Runtime.InteropServices.GCHandle)intptr;;
		gchandle.Target = (object)t;
		return a;
	}

	/// <summary>
	/// Reads back the string stored by SetHandleTarget. It returns null if no target was ever set,
	/// and throws InvalidCastException if something other than a string was stored.
	/// </summary>
	internal static unsafe string GetHandleTarget(OpaqueBlock8H* a)
	{
		System.IntPtr intptr = new System.IntPtr(*(long*)a);
		System.Runtime.InteropServices.GCHandle gchandle = (System.Runtime.InteropServices.GCHandle)intptr;;
		return (string)gchandle.Target;
	}

	/// <summary>
	/// Turns HostHandleCookie back into its GCHandle and returns it boxed, or returns null when the
	/// cookie is null, as it is right after EnsureModuleHandle creates the handle.
	/// </summary>
	[DebuggerStepThrough]
	internal static unsafe System.ValueType GetModuleHandleValue()
	{
		if (HostHandleCookie != null)
		{
			System.IntPtr intptr = new System.IntPtr(HostHandleCookie);
			// GCHandle is a struct, so the ValueType return carries a boxed copy of the handle and
			// not the target object.
			return (System.ValueType)System.Runtime.InteropServices.GCHandle.FromIntPtr(intptr);
		}
		return null;
	}

	/// <summary>
	/// Presence of the module handle rests only on vm() returning something other than null.
	/// </summary>
	[DebuggerStepThrough]
	[return: MarshalAs(UnmanagedType.U1)]
	internal static bool HasModuleHandle()
	{
		return vm() != null;
	}

	/// <summary>
	/// Reference-counted setup. The first call, made while no handle exists, creates a fresh
	/// object, clears the cookie, passes the object to vl and restarts the count. Every call then
	/// adds one.
	/// </summary>
	[DebuggerStepThrough]
	internal static unsafe void EnsureModuleHandle()
	{
		// When a handle already exists, only the count is incremented. For example, three calls
		// leave AtexitRefCount at 3.
		if (!HasModuleHandle())
		{
			object obj = new Object();
			// Cleared before vl runs, so GetModuleHandleValue returns null during and after the
			// call unless something sets the cookie again.
			HostHandleCookie = (void*)0;
			vl(obj);
			// The count restarts at 0 only when the handle is created, so the increment below
			// makes it 1 for this first caller.
			AtexitRefCount = 0;
		}
		AtexitRefCount = AtexitRefCount + 1;
	}

	/// <summary>
	/// Calls EnsureModuleHandle and then reports whether a handle is now present, so callers can
	/// tell whether setup took effect.
	/// </summary>
	[DebuggerStepThrough]
	[return: MarshalAs(UnmanagedType.U1)]
	internal static bool TryEnsureModuleHandle()
	{
		EnsureModuleHandle();
		return HasModuleHandle();
	}


	/// <summary>
	/// Must be paired with earlier EnsureModuleHandle calls. Only the release that brings the count
	/// to exactly 0 calls vn.
	/// </summary>
	[DebuggerStepThrough]
	internal static void ReleaseModuleHandle()
	{
		AtexitRefCount = AtexitRefCount -1;
		// An extra release takes the count below 0, and vn is not called again until the count
		// returns to 0.
		if (AtexitRefCount==0)
		{
			vn();
		}
	}

	/// <summary>
	/// Sets up the exit list kept in fg, fh and ff. It returns 1 when the module handle is present
	/// and the list was set up, and 0 otherwise, in which case nothing is allocated.
	/// </summary>
	[DebuggerStepThrough]
	internal static unsafe int _initatexit_m()
	{
		bool __have_ref = true;
		int ret_2 = 0;
		// Comparing against a local that is true simply tests the bool that TryEnsureModuleHandle
		// returns.
		if (TryEnsureModuleHandle() == __have_ref)
		{
			// 256 bytes of unmanaged memory from AllocHGlobal. It is not freed in this method.
			System.IntPtr intptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(256);
			// fg receives the encoded buffer address, and fh receives the same value so that the
			// list starts empty.
			fg = (delegate*<void>*)_encode_pointer(intptr.ToPointer());
			fh = fg;
			// 32 entries fill the 256-byte buffer when each function pointer takes 8 bytes,
			// because 256 / 8 = 32.
			ff = 32uL;
			ret_2 = 1;
		}
		return ret_2;
	}

	/// <summary>
	/// Same setup as _initatexit_m, but for the app-domain fields declared above.
	/// </summary>
	[DebuggerStepThrough]
	internal static unsafe int _initatexit_app_domain()
	{
		bool __have_ref = true;
		// Memory is allocated and the fields are filled only when TryEnsureModuleHandle reports a
		// handle. Otherwise the three fields keep their earlier values.
		if (TryEnsureModuleHandle() == __have_ref)
		{
			System.IntPtr intptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(256);
			__onexitbegin_app_domain = (delegate*<void>*)_encode_pointer(intptr.ToPointer());
			// Both fields hold the encoded address. Begin equal to end marks an empty list.
			__onexitend_app_domain = __onexitbegin_app_domain;
			// 32 entries in 256 bytes when each pointer takes 8 bytes.
			__exit_list_size_app_domain = 32uL;
		}
		// The method returns 1 whether or not the handle was present, so callers cannot tell from
		// the result whether the list was set up.
		return 1;
	}

	/// <summary>
	/// Gets the handle of the module that declares c.ThisModule, which ResolveMethodPointer uses to
	/// resolve method tokens.
	/// </summary>
	[DebuggerStepThrough]
	internal static ModuleHandle GetThisModuleHandle()
	{
		return typeof(c.ThisModule).Module.ModuleHandle;
	}

	/// <summary>
	/// Treats the bits of the given pointer as a metadata method token in this module, resolves it
	/// and returns the method's native entry address as a callable pointer.
	/// </summary>
	[DebuggerStepThrough]
	internal unsafe static delegate*<void *> ResolveMethodPointer(delegate*<void *> methodToken)
	{
		ModuleHandle moduleHandle = GetThisModuleHandle();
		// The pointer value is narrowed to int, because metadata tokens are 32-bit. A token that
		// does not name a method in this module makes ResolveMethodHandle throw.
		RuntimeMethodHandle methodHandle = moduleHandle.ResolveMethodHandle((int)(nint)methodToken);
		// GetFunctionPointer yields the address the runtime uses to call the resolved method.
		System.IntPtr intptr = methodHandle.GetFunctionPointer();
		return (delegate *<void *>)intptr.ToPointer();
	}
	/// <summary>
	/// Converts a native point to an Adk point by scaling each coordinate by 0.0001. For example,
	/// native X = 25000 becomes Adk X = 2.5. It is the inverse of FromAdkPoint.
	/// </summary>
	internal static unsafe Dravarel.Adk.Point ToAdkPoint(OpaqueBlock24A* p)
	{
		Dravarel.Adk.Point result = new Dravarel.Adk.Point(GetPointX(p) * 0.0001, GetPointY(p) * 0.0001, GetPointZ(p) * 0.0001);
		return result;
	}

	/// <summary>
	/// Copies the three vector components unchanged. Unlike points, vectors are not scaled.
	/// </summary>
	internal static unsafe Dravarel.Adk.Vector ToAdkVector(OpaqueBlock24B* v)
	{
		Dravarel.Adk.Vector result = new Dravarel.Adk.Vector(GetVectorX(v), GetVectorY(v), GetVectorZ(v));
		return result;
	}

	/// <summary>
	/// Builds the Adk vector into a and accepts it only if its length is 1 to within about 2.2e-14.
	/// For example, (0.6, 0.8, 0) is accepted, and (3, 4, 0), of length 5, throws.
	/// </summary>
	internal static unsafe OpaqueBlock24B* FromAdkVector(OpaqueBlock24B* a, Dravarel.Adk.Vector v)
	{
		// The block is written before the check, so a already holds the rejected components when
		// the exception is thrown.
		ConstructVector(a, v.X, v.Y, v.Z);
		double len = GetVectorLength(a);
		// The empty if branch is the accepting case. Any length outside the open range, including
		// a zero vector or NaN, falls to the else branch.
		if (len > 0.9999999999999778 && len < 1.0000000000000222)
		{
		}
		else
		{
			// The exception has no parameter name or message, so a caller cannot see which
			// component caused it.
			throw new System.ArgumentOutOfRangeException();
		}
		return a;
	}

	/// <summary>
	/// Divides each Adk coordinate by 0.0001 to get native units, builds the point into a and
	/// rejects it if withinWorld says it lies outside the native world. For example, Adk X = 1.5
	/// becomes native X = 15000.
	/// </summary>
	internal static unsafe OpaqueBlock24A* FromAdkPoint(OpaqueBlock24A* a, Dravarel.Adk.Point p)
	{
		// Dividing by 0.0001 reverses the multiply in ToAdkPoint, so a round trip returns the same
		// value up to floating-point rounding.
		ConstructPoint(a, p.X / 0.0001, p.Y / 0.0001, p.Z / 0.0001);
		// As in FromAdkVector, a has already been written when the exception is thrown.
		if (!withinWorld(a))
		{
			throw new System.ArgumentOutOfRangeException();
		}
		return a;
	}

	/// <summary>
	/// Builds a Keys mask from wParam bits for Control and Shift. Alt does not come from wParam but
	/// from the live keyboard state.
	/// </summary>
	internal static System.Windows.Forms.Keys GetModifierKeys(int wParam)
	{
		System.Windows.Forms.Keys mods = System.Windows.Forms.Keys.None;
		// Bit 8 selects Control. Plain assignment is enough because mods is still None at this
		// point.
		mods = (wParam & 8) == 0 ? mods : System.Windows.Forms.Keys.Control;
		// Bit 4 adds Shift. Adding works like OR here because each flag is added at most once and
		// the flags have no bits in common. For example, wParam = 12 gives Control plus Shift.
		if ((wParam & 4) != 0) mods += (int)System.Windows.Forms.Keys.Shift;
		// Control.ModifierKeys reads the keyboard at the time of the call, which can differ from
		// the moment the message with this wParam was generated.
		if ((System.Windows.Forms.Control.ModifierKeys & System.Windows.Forms.Keys.Alt) != 0) mods += (int)System.Windows.Forms.Keys.Alt;
		return mods;
	}

	/// <summary>
	/// Maps wParam bits to a MouseButtons mask: 1 is Left, 2 is Right, 16 is Middle, 32 is XButton1
	/// and 64 is XButton2. Bits 4 and 8 belong to keys and are ignored here.
	/// </summary>
	internal static System.Windows.Forms.MouseButtons GetMouseButtons(int wParam)
	{
		System.Windows.Forms.MouseButtons buttons = System.Windows.Forms.MouseButtons.None;
		// Left is assigned rather than added because buttons is still None at this point.
		buttons = (wParam & 1) == 0 ? buttons : System.Windows.Forms.MouseButtons.Left;
		// The added constants are the Windows Forms values for Right, Middle, XButton1 and
		// XButton2. For example, wParam = 3 gives Left plus Right.
		if ((wParam & 2) != 0) buttons += 0x00200000;
		if ((wParam & 16) != 0) buttons += 0x00400000;
		if ((wParam & 32) != 0) buttons += 0x00800000;
		if ((wParam & 64) != 0) buttons += 0x01000000;
		// Each button bit is added at most once, so the sum equals the bitwise OR of the selected
		// buttons.
		return buttons;
	}

	/// <summary>
	/// Allocates a 40-byte native block, initializes it through wi with the target overlay set and
	/// the native source, and frees the block only if wi throws.
	/// </summary>
	internal static unsafe void CreateAddedAdaptor(Dravarel.Adk.UI.OverlaySet target, NativeOverlaySet* source)
	{
		// The size is fixed at 40 bytes, so it has to match the layout that wi initializes.
		var ptr = (d.AddedAdaptor*)@new(40);
		bool success = false;
		try
		{
			// If @new returns null, wi is skipped and the method returns normally without creating
			// anything.
			if (ptr != null)
			{
				// This method keeps no reference to ptr after wi returns. The block is freed here
				// only on failure.
				wi(ptr, target, source);
			}
			// success is set only after wi returns, so an exception from wi leaves it false and
			// lets the finally block free the block.
			success = true;
		}
		finally
		{
			// A finally with a flag, rather than a catch, frees the block on any exception and
			// still lets the exception propagate unchanged.
			if (!success)
				delete(ptr);
		}
	}

	/// <summary>
	/// Frees the GCHandle stored in the first 8 bytes of the adaptor and zeroes them, so that a
	/// second call fails with InvalidOperationException instead of freeing twice.
	/// </summary>
	internal static unsafe void FreeAdaptorHandle(d.OverlaySetAdaptor* a)
	{
		System.IntPtr intptr = new System.IntPtr(*(long*)a);
		// FromIntPtr has the same effect as the explicit cast used by the other Free helpers.
		System.Runtime.InteropServices.GCHandle gchandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(intptr);
		gchandle.Free();
		*(long*)a = 0L;
	}

	/// <summary>
	/// Same allocate, initialize, free-on-throw pattern as CreateAddedAdaptor, with wp doing the
	/// initialization.
	/// </summary>
	internal static unsafe void CreateRemovedAdaptor(OverlaySet target, NativeOverlaySet* source)
	{
		var ptr = (d.RemovedAdaptor*)@new(40);
		bool success = false;
		try
		{
			if (ptr != null)
			{
				wp(ptr, target, source);
			}
			success = true;
		}
		finally
		{
			if (!success)
				delete(ptr);
		}
	}

	/// <summary>
	/// Same allocate, initialize, free-on-throw pattern as CreateAddedAdaptor, with wv doing the
	/// initialization.
	/// </summary>
	internal static unsafe void CreatePromotedAdaptor(OverlaySet target, NativeOverlaySet* source)
	{
		var ptr = (d.PromotedAdaptor*)@new(40);
		bool success = false;
		try
		{
			if (ptr != null)
			{
				wv(ptr, target, source);
			}
			success = true;
		}
		finally
		{
			if (!success)
				delete(ptr);
		}
	}

	internal static unsafe CommandGlue.DisposedAdaptor* CreateDisposedAdaptor(OverlaySet target, NativeOverlaySet* source)
	{
		var ptr = (CommandGlue.DisposedAdaptor*)@new(40);
		bool success = false;
		CommandGlue.DisposedAdaptor* returnResult;
		try
		{
			if (ptr != null)
			{
				// The result comes from xb and not from ptr, so callers should use the returned
				// pointer.
				returnResult = xb(ptr, target, source);
			}
			else
			{
				// A null allocation gives a null result and no exception. Callers must check for
				// null.
				returnResult = (CommandGlue.DisposedAdaptor *)0;
			}
			success = true;
		}
		finally
		{
			if (!success)
				delete(ptr);
		}
		// When xb throws, the block is freed in finally and the exception propagates, so this
		// return is reached only on success or after a null allocation.
		return returnResult;
	}

	/// <summary>
	/// Treats the factory pointer as an IHandlable pointer and destroys it through
	/// DestroyHandlable, so the factory layout must begin with that interface.
	/// </summary>
	internal static unsafe void DestroyCommandFactory(MicroGDSCommandFactory* a)
	{
		DestroyHandlable((VELVOVO.IHandlable*)a);
	}

	/// <summary>
	/// Same routing through DestroyHandlable as DestroyCommandFactory.
	/// </summary>
	internal static unsafe void DestroyCommand(MicroGDSCommand* a)
	{
		DestroyHandlable((VELVOVO.IHandlable*)a);
	}

	/// <summary>
	/// Frees the GCHandle kept in a command slot and zeroes the slot. A second call fails in the
	/// cast because the stored value is zero.
	/// </summary>
	[DebuggerStepThrough]
	internal static unsafe void FreeCommandHandle(OpaqueBlock8E* a)
	{
		System.IntPtr intptr = new System.IntPtr(*(long*)a);
		System.Runtime.InteropServices.GCHandle gchandle = (System.Runtime.InteropServices.GCHandle)intptr;;
		gchandle.Free();
		*(long*)a = 0L;
	}

	/// <summary>
	/// Returns the object stored in the command slot. It returns null for a null target and throws
	/// InvalidCastException if the target does not implement ICommand.
	/// </summary>
	internal static unsafe ICommand GetCommand(OpaqueBlock8E* a)
	{
		System.IntPtr intptr = new System.IntPtr(*(long*)a);
		System.Runtime.InteropServices.GCHandle gchandle = (System.Runtime.InteropServices.GCHandle)intptr;;
		return (Dravarel.Adk.UI.ICommand)gchandle.Target;
	}

	/// <summary>
	/// Frees the host-context slot handle and zeroes it. It must not be called again before the
	/// slot holds a new handle.
	/// </summary>
	[DebuggerStepThrough]
	internal static unsafe void FreeHostContextHandle(OpaqueBlock8G* a)
	{
		System.IntPtr intptr = new System.IntPtr(*(long*)a);
		System.Runtime.InteropServices.GCHandle gchandle = (System.Runtime.InteropServices.GCHandle)intptr;;
		gchandle.Free();
		*(long*)a = 0L;
	}

	/// <summary>
	/// Reads the HostContext held by the slot. A target of another type throws
	/// InvalidCastException, and a zeroed slot fails in the GCHandle cast.
	/// </summary>
	internal static unsafe HostContext GetHostContext(OpaqueBlock8G* a)
	{
		System.IntPtr intptr = new System.IntPtr(*(long*)a);
		System.Runtime.InteropServices.GCHandle gchandle = (System.Runtime.InteropServices.GCHandle)intptr;;
		return (HostContext)gchandle.Target;
	}

	/// <summary>
	/// Frees the handle in an OpaqueBlock8D slot and zeroes the slot, the same pattern as
	/// FreeHandle.
	/// </summary>
	[DebuggerStepThrough]
	internal static unsafe void FreeObjectHandle(OpaqueBlock8D* a)
	{
		System.IntPtr intptr = new System.IntPtr(*(long*)a);
		System.Runtime.InteropServices.GCHandle gchandle = (System.Runtime.InteropServices.GCHandle)intptr;;
		gchandle.Free();
		*(long*)a = 0L;
	}

	/// <summary>
	/// Frees the handle in an OpaqueBlock8B slot through GCHandle.FromIntPtr and zeroes the slot,
	/// which leaves it unusable until a new handle is stored.
	/// </summary>
	internal static unsafe void ReleaseObjectHandle(OpaqueBlock8B* a)
	{
		System.IntPtr intptr = new System.IntPtr(*(long*)a);
		System.Runtime.InteropServices.GCHandle gchandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(intptr);
		gchandle.Free();
		*(long*)a = 0L;
	}

	/// <summary>
	/// Frees the handle in a type slot and zeroes it. GetTypeFromHandle on the same slot fails
	/// afterwards.
	/// </summary>
	[DebuggerStepThrough]
	internal static unsafe void FreeTypeHandle(OpaqueBlock8I* a)
	{
		System.IntPtr intptr = new System.IntPtr(*(long*)a);
		System.Runtime.InteropServices.GCHandle gchandle = (System.Runtime.InteropServices.GCHandle)intptr;;
		gchandle.Free();
		*(long*)a = 0L;
	}

	/// <summary>
	/// Returns the System.Type stored in the slot, or null if the target is null. A non-Type target
	/// throws InvalidCastException.
	/// </summary>
	internal static unsafe System.Type GetTypeFromHandle(OpaqueBlock8I* a)
	{
		System.IntPtr intptr = new System.IntPtr(*(long*)a);
		System.Runtime.InteropServices.GCHandle gchandle = (System.Runtime.InteropServices.GCHandle)intptr;;
		return (System.Type)gchandle.Target;
	}

	/// <summary>
	/// Destroys command settings through DestroyHandlable, relying on the same IHandlable-first
	/// layout as the command and factory helpers.
	/// </summary>
	internal static unsafe void DestroyCommandSettings(MicroGDSCommandSettings* a)
	{
		DestroyHandlable((VELVOVO.IHandlable*)a);
	}

	/// <summary>
	/// Frees the handle in a command-settings slot and zeroes it. A second call fails in the
	/// GCHandle cast.
	/// </summary>
	[DebuggerStepThrough]
	internal static unsafe void FreeCommandSettingsHandle(OpaqueBlock8F* a)
	{
		System.IntPtr intptr = new System.IntPtr(*(long*)a);
		System.Runtime.InteropServices.GCHandle gchandle = (System.Runtime.InteropServices.GCHandle)intptr;;
		gchandle.Free();
		*(long*)a = 0L;
	}

	/// <summary>
	/// Returns the ICommandSettings held by the slot, or null for a null target. Any other type
	/// throws InvalidCastException.
	/// </summary>
	internal static unsafe ICommandSettings GetCommandSettings(OpaqueBlock8F* a)
	{
		System.IntPtr intptr = new System.IntPtr(*(long*)a);
		System.Runtime.InteropServices.GCHandle gchandle = (System.Runtime.InteropServices.GCHandle)intptr;;
		return (Dravarel.Adk.UI.ICommandSettings)gchandle.Target;
	}

	/// <summary>
	/// Frees the GCHandle held in the first 8 bytes of an OpaqueBlock8C and zeroes them, following
	/// the same free-then-zero order as the other slot helpers.
	/// </summary>
	internal static unsafe void ReleaseNativeHandle(OpaqueBlock8C* a)
	{
		System.IntPtr intptr = new System.IntPtr(*(long*)a);
		System.Runtime.InteropServices.GCHandle gchandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(intptr);
		gchandle.Free();
		*(long*)a = 0L;
	}

}
