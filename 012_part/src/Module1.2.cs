/*
 * Connects managed code to native structures and runs the bookkeeping for loading and unloading
 * this mixed module. acc and acd copy coordinates between native k and i structs and the managed
 * Point and Vector types. Point values are scaled by 0.0001 in each direction, and every write is
 * validated. Several helpers treat a native 8-byte slot as a GCHandle, so they can allocate, read,
 * retarget and free the managed object stored there. ags counts a successful load in aaz, and ago
 * or agp undo that count, running agn when it reaches zero. ahe/ahf keep the nesting count abt,
 * and the _initatexit_* methods allocate the exit tables.
 */
using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Permissions;
using System.Threading;

internal partial class Module1
{
    /// <summary>
    /// Set to 1 atomically by ago, so its unload work runs once until afy puts it back to 0.
    /// </summary>
    [FixedAddressValueType]
    internal static int aar;

    [FixedAddressValueType]
    internal static b.Progress aat;

    [FixedAddressValueType]
    internal static b.Progress aav;

    /// <summary>
    /// ago does nothing while this is zero; afx clears it.
    /// </summary>
    [FixedAddressValueType]
    internal static int aba;

    [FixedAddressValueType]
    internal static bool abc;

    [FixedAddressValueType]
    internal static b.Progress abd;

    [FixedAddressValueType]
    internal static b.Progress abf;

    /// <summary>
    /// End cursor of the app-domain exit table; _initatexit_app_domain sets it equal to the begin
    /// pointer, so the table starts empty.
    /// </summary>
    [FixedAddressValueType]
    internal unsafe static delegate*<void>* __onexitend_app_domain;

    /// <summary>
    /// Raw GCHandle value read back by agy; null means no handle, and agz clears it.
    /// </summary>
    [FixedAddressValueType]
    internal unsafe static void* abs;

    /// <summary>
    /// Nesting depth kept by ahe and ahf.
    /// </summary>
    [FixedAddressValueType]
    internal static int abt;

    /// <summary>
    /// Slot capacity of the app-domain exit table: 256 bytes / 8-byte pointers = 32.
    /// </summary>
    [FixedAddressValueType]
    internal static ulong __exit_list_size_app_domain;

    [FixedAddressValueType]
    internal unsafe static delegate*<void>* __onexitbegin_app_domain;

    /// <summary>
    /// Reverses EncodePointer; the table pointers saved by the _initatexit_* methods are stored
    /// encoded and must pass through this before use.
    /// </summary>
    [DllImport("KERNEL32.dll", EntryPoint = "DecodePointer")]
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    [SecurityCritical]
    [SuppressUnmanagedCodeSecurity]
    public unsafe extern static void * DecodePointer(void* _Ptr);

    [DllImport("KERNEL32.dll", EntryPoint = "EncodePointer")]
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    [SecurityCritical]
    [SuppressUnmanagedCodeSecurity]
    public unsafe extern static void * EncodePointer(void* _Ptr);

    /// <summary>
    /// Copies aiz(aiq(s)) characters from air(s) into a new managed string. A length of 3 gives 3
    /// characters, embedded zeros included.
    /// </summary>
    internal unsafe static string abz(std.n* s)
    {
        return new string(air(s), 0, aiz(aiq(s)));
    }

    /// <summary>
    /// Native values are in units of 0.0001, so a stored 25000 becomes 2.5. Reads run in Z, Y, X
    /// order.
    /// </summary>
    internal unsafe static Dravarel.Adk.Point acc(k* p)
    {
        double z = (double)aic(p) * 0.0001;
        double y = (double)aib(p) * 0.0001;
        double x = (double)aia(p) * 0.0001;
        return new Dravarel.Adk.Point(x, y, z);
    }

    /// <summary>
    /// Unlike points, vector components are copied unscaled.
    /// </summary>
    internal unsafe static Dravarel.Adk.Vector acd(i* v)
    {
        double z = (double)ahs(v);
        double y = (double)ahr(v);
        double x = (double)ahq(v);
        return new Dravarel.Adk.Vector(x, y, z);
    }

    /// <summary>
    /// Writes the vector into p and accepts it only when ahv's result lies strictly within about
    /// 2.2e-14 of 1. For example, 1.0 passes and 1.0001 throws; p has already been overwritten when
    /// the throw happens.
    /// </summary>
    internal unsafe static i* acd(i* p, Dravarel.Adk.Vector v)
    {
        double z = v.Z;
        double y = v.Y;
        double x = v.X;
        ahp(p, x, y, z);
        double length = ahv(p);
        if (length > 0.9999999999999778 && length < 1.0000000000000222)
        {
            return p;
        }
        throw new ArgumentOutOfRangeException();
    }

    /// <summary>
    /// Divides by 0.0001, the inverse of acc(k*), so 2.5 is stored as 25000 (up to rounding).
    /// </summary>
    internal unsafe static k* acc(k* s, Dravarel.Adk.Point p)
    {
        double z = p.Z / 0.0001;
        double y = p.Y / 0.0001;
        double x = p.X / 0.0001;
        ahz(s, x, y, z);
        // A point withinWorld rejects throws, but s already holds the new coordinates.
        if (withinWorld(s))
        {
            return s;
        }
        throw new ArgumentOutOfRangeException();
    }

    /// <summary>
    /// The 8 bytes at p hold a GCHandle; a zero slot makes the conversion throw
    /// InvalidOperationException, and a non-matching target makes the cast throw
    /// InvalidCastException.
    /// </summary>
    [SecuritySafeCritical]
    internal unsafe static Dravarel.Adk.IIntelligentObject aeg(ch* p)
    {
        IntPtr value = (IntPtr)(*(long*)p);
        GCHandle gCHandle = (GCHandle)(IntPtr)value;
        return (Dravarel.Adk.IIntelligentObject)(gCHandle.Target);
    }

    /// <summary>
    /// Frees the handle and zeroes the slot, so a second call or a later read throws rather than
    /// reaching a freed handle.
    /// </summary>
    [DebuggerStepThrough]
    [SecurityCritical]
    internal unsafe static void aeh(ch* p)
    {
        IntPtr value = (IntPtr)(*(long*)p);
        GCHandle gCHandle = (GCHandle)(IntPtr)value;
        gCHandle.Free();
        *(long*)p = 0L;
    }

    [SecuritySafeCritical]
    internal unsafe static Dravarel.Adk.IIntelligentView afd(dw* p)
    {
        IntPtr value = (IntPtr)(*(long*)p);
        GCHandle gCHandle = (GCHandle)(IntPtr)value;
        return (Dravarel.Adk.IIntelligentView)(gCHandle.Target);
    }

    [SecurityCritical]
    [DebuggerStepThrough]
    internal unsafe static void afe(dw* p)
    {
        IntPtr value = (IntPtr)(*(long*)p);
        GCHandle gCHandle = (GCHandle)(IntPtr)value;
        gCHandle.Free();
        *(long*)p = 0L;
    }

    /// <summary>
    /// Always throws, keeping both the load failure and the failure raised while undoing it.
    /// </summary>
    internal static void afl(Exception innerException, Exception nestedException)
    {
        throw new b.ModuleLoadExceptionHandlerException("A nested exception occurred after the primary exception that caused the C++ module to fail to load.\n", innerException, nestedException);
    }

    internal static void afm(string errorMessage)
    {
        throw new b.ModuleLoadException(errorMessage);
    }

    internal static void afm(string errorMessage, Exception innerException)
    {
        throw new b.ModuleLoadException(errorMessage, innerException);
    }

    /// <summary>
    /// agj uses this to register ago for module uninitialization.
    /// </summary>
    internal static void afn(EventHandler handler)
    {
        b.ModuleUninitializer._ModuleUninitializer.AddHandler(handler);
    }

    /// <summary>
    /// Values 0 and 1 give false; any larger unsigned value gives true.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool __scrt_is_safe_for_managed_code()
    {
        int result;

        if (__scrt_native_dllmain_reason > 1u)
        {
            result = 1;
        }
        else
        {
            result = 0;
        }

        return (byte)result != 0;
    }

    [SecuritySafeCritical]
    internal unsafe static int afr(void* cookie)
    {
        // Keeps a boxed constant alive, ignores cookie and always returns 0.
        GC.KeepAlive(2147483647);
        return 0;
    }

    [SecuritySafeCritical]
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool afu()
    {
        int result;
        // Either native startup has run without aay set, or the other path is still uninitialized
        // with abe clear.
        if ((afs() && !aay) || (aft() && !abe && __scrt_current_native_startup_state == __scrt_native_startup_state.uninitialized))
        {
            result = 1;
        }
        else
        {
            result = 0;
        }
        return (byte)result != 0;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool afv()
    {
        return aaw;
    }

    internal static void afx()
    {
        aba = 0;
    }

    internal static void afy()
    {
        aar = 0;
    }

    internal static void afz()
    {
        abc = false;
    }

    internal static void aga()
    {
        abd = b.Progress.Unknown;
    }

    internal static void agb()
    {
        aat = b.Progress.Unknown;
    }

    internal static void agc()
    {
        abf = b.Progress.Unknown;
    }

    internal static void agd()
    {
        aav = b.Progress.Unknown;
    }

    /// <summary>
    /// Stores the stage message first, so a failure inside afw is reported by ags with this text
    /// through agt.
    /// </summary>
    [SecuritySafeCritical]
    internal unsafe static void agf(b.LanguageSupport* p)
    {
        agu((ea*)p, "The C++ module failed to load while attempting to initialize the default appdomain.\n");
        afw();
    }

    [DebuggerStepThrough]
    [SecurityCritical]
    internal unsafe static void agj(b.LanguageSupport* p)
    {
        agu((ea*)p, "The C++ module failed to load during registration for the unload events.\n");
        afn(new EventHandler(ago));
    }

    [SecurityCritical]
    internal static void agl()
    {
        _app_exit_callback();
    }

    /// <summary>
    /// _cexit runs only while abb is set, and clearing abb afterwards stops a repeat call. aay and
    /// abe are cleared regardless.
    /// </summary>
    [SecurityCritical]
    internal unsafe static int agm(void* cookie)
    {
        _exit_callback();
        aay = false;
        if (abb)
        {
            _cexit();
            __scrt_current_native_startup_state = __scrt_native_startup_state.uninitialized;
            abb = false;
        }
        abe = false;
        return 0;
    }

    [SecurityCritical]
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    [PrePrepareMethod]
    internal static void ago(object A_0, EventArgs A_1)
    {
        // Interlocked.Exchange returns the old value, so only the first caller that sees 0
        // proceeds.
        if (aba != 0 && Interlocked.Exchange(ref aar, 1) == 0)
        {
            // agl runs for every load, but agn runs only when this was the last one, for example
            // when aaz goes from 1 to 0.
            bool last = Interlocked.Decrement(ref aaz) == 0;
            agl();
            if (last)
            {
                agn();
            }
        }
    }

    /// <summary>
    /// Undoes the increment from ags after a failure. Any exception here is rethrown by afl
    /// together with the original one.
    /// </summary>
    [SecurityCritical]
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    [DebuggerStepThrough]
    internal unsafe static void agp(b.LanguageSupport* p, Exception innerException)
    {
        try
        {
            int remaining = Interlocked.Decrement(ref aaz);
            agl();
            if (remaining == 0)
            {
                agn();
            }
        }
        catch (Exception ex)
        {
            afl(innerException, ex);
        }
    }

    [SecurityCritical]
    internal unsafe static b.LanguageSupport* agq(b.LanguageSupport* p)
    {
        agw((ea*)p);
        return p;
    }

    [SecurityCritical]
    internal unsafe static void agr(b.LanguageSupport* p)
    {
        agv((ea*)p);
    }

    [SecurityCritical]
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    [DebuggerStepThrough]
    internal unsafe static void ags(b.LanguageSupport* p)
    {
        bool flag = false;
        // The empty try with a finally guarantees the increment and flag = true are not split by a
        // thread abort, so the catch undoes only an increment that really happened.
        RuntimeHelpers.PrepareConstrainedRegions();
        try
        {
            agu((ea*)p, "The C++ module failed to load.\n");
            RuntimeHelpers.PrepareConstrainedRegions();
            try { }
            finally
            {
                Interlocked.Increment(ref aaz);
                flag = true;
            }
            // Later stages such as agf and agj overwrite the message, so the reported text names
            // the stage that failed.
            agk(p);
        }
        catch (Exception ex)
        {
            // Without this check, a failure in the first agu would decrement a count it never
            // raised.
            if (flag)
            {
                agp(p, ex);
            }
            afm(agt((ea*)p), ex);
        }
    }

    /// <summary>
    /// Returns the handle's target as a string; a null target gives null.
    /// </summary>
    [SecuritySafeCritical]
    internal unsafe static string agt(ea* p)
    {
        IntPtr value = (IntPtr)(*(long*)p);
        GCHandle gCHandle = (GCHandle)(IntPtr)value;
        return (string)gCHandle.Target;
    }

    /// <summary>
    /// Retargets the existing handle; the slot value itself does not change.
    /// </summary>
    [SecurityCritical]
    [DebuggerStepThrough]
    internal unsafe static ea* agu(ea* p, string t)
    {
        IntPtr value = (IntPtr)(*(long*)p);
        GCHandle gCHandle = (GCHandle)(IntPtr)value;
        gCHandle.Target = t;
        return p;
    }

    [SecurityCritical]
    [DebuggerStepThrough]
    internal unsafe static void agv(ea* p)
    {
        IntPtr value = (IntPtr)(*(long*)p);
        GCHandle gCHandle = (GCHandle)(IntPtr)value;
        gCHandle.Free();
        *(long*)p = 0L;
    }

    /// <summary>
    /// Must precede agt and agu, because those read the handle from the slot; agv releases it.
    /// </summary>
    [DebuggerStepThrough]
    [SecuritySafeCritical]
    internal unsafe static ea* agw(ea* p)
    {
        IntPtr handle = (IntPtr)GCHandle.Alloc(null);
        *(long*)p = (long)handle;
        return p;
    }

    /// <summary>
    /// Returns the handle boxed as ValueType, or null when abs is unset.
    /// </summary>
    [SecurityCritical]
    [DebuggerStepThrough]
    internal unsafe static ValueType agy()
    {
        if (abs != null)
        {
            IntPtr value = (IntPtr)abs;
            return (ValueType)GCHandle.FromIntPtr(value);
        }
        return null;
    }

    [SecurityCritical]
    [DebuggerStepThrough]
    internal unsafe static void agz(object value)
    {
        abs = null;
        aha(value);
    }

    [DebuggerStepThrough]
    [SecurityCritical]
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool ahd()
    {
        int result;
        if (ahb() == null)
        {
            result = 0;
        }
        else
        {
            result = 1;
        }
        return (byte)result != 0;
    }

    /// <summary>
    /// On first entry a new object is installed and abt restarts at 0, so the first call leaves abt
    /// at 1.
    /// </summary>
    [SecurityCritical]
    [DebuggerStepThrough]
    internal static void ahe()
    {
        if (!ahd())
        {
            agz(new object());
            abt = 0;
        }
        abt++;
    }

    /// <summary>
    /// ahc runs only when the count returns to zero; two ahe calls need two ahf calls.
    /// </summary>
    [DebuggerStepThrough]
    [SecurityCritical]
    internal static void ahf()
    {
        abt--;
        if (abt == 0)
        {
            ahc();
        }
    }

    [SecurityCritical]
    [DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool ahg()
    {
        ahe();
        return ahd();
    }

    [SecurityCritical]
    [DebuggerStepThrough]
    internal static void ahh()
    {
        ahf();
    }

    /// <summary>
    /// 256 bytes hold 32 eight-byte entries, matching abr. begin and end start equal (empty), and
    /// the stored pointer is encoded. Returns 1 only when ahg succeeds; AllocHGlobal throws
    /// OutOfMemoryException if allocation fails.
    /// </summary>
    [SecurityCritical]
    [DebuggerStepThrough]
    internal unsafe static int _initatexit_m()
    {
        int result = 0;
        if (ahg() == true)
        {
            delegate*<void>* table = (delegate*<void>*)EncodePointer(Marshal.AllocHGlobal(256).ToPointer());
            abq = table;
            abu = abq;
            abr = 32uL;
            result = 1;
        }
        return result;
    }

    /// <summary>
    /// Same table setup as _initatexit_m, except it returns 1 even when ahg fails and nothing is
    /// allocated.
    /// </summary>
    [SecurityCritical]
    [DebuggerStepThrough]
    internal unsafe static int _initatexit_app_domain()
    {
        if (ahg() == true)
        {
            delegate*<void>* result = (delegate*<void>*)EncodePointer(Marshal.AllocHGlobal(256).ToPointer());
            __onexitbegin_app_domain = result;
            __onexitend_app_domain = __onexitbegin_app_domain;
            __exit_list_size_app_domain = 32uL;
        }
        return 1;
    }

    [DebuggerStepThrough]
    internal static ModuleHandle ahi()
    {
        return typeof(b.ThisModule).Module.ModuleHandle;
    }

    /// <summary>
    /// Treats the pointer value as a metadata token; the (int) cast keeps its low 32 bits. The
    /// token is resolved in the module of b.ThisModule, and the method's native entry address is
    /// returned.
    /// </summary>
    [DebuggerStepThrough]
    [SecurityCritical]
    internal unsafe static delegate*<void*> ahj(delegate*<void*> methodToken)
    {
        IntPtr functionPointer = ahi().ResolveMethodHandle((int)(nint)methodToken).GetFunctionPointer();
        return (delegate*<void*>)functionPointer.ToPointer();
    }
}
