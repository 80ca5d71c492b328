/*
 * Manages the load and unload lifetime of a mixed native and managed module, and converts point
 * and vector values across its native boundary. Native initialization is wrapped in an unload
 * reference count and a GC-handle slot that holds a stage message, so a failure is rethrown with
 * text naming the stage reached, after the reference is released. The unload and exit paths
 * decrement the same count and call CompleteUnload when it reaches zero. The two at-exit function
 * lists are allocated only after acquiring a reference-counted shared stored object. The trailing
 * structs reserve fixed byte sizes for native values whose fields are not exposed.
 */
using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;
using Microsoft.VisualC;
using b = CppImplementationDetails;

internal partial class Module1
{
    /// <summary>
    /// Treats 4294967295 in either reason field as unset. Returns true when __native_dllmain_reason
    /// is unset or when __native_vcclrit_reason is set. Otherwise it returns true only when
    /// __native_dllmain_reason is neither 0 nor 1. For example, a reason of 2 with the vcclrit
    /// field unset gives true, while a reason of 1 gives false.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsNativeRuntimeAttached()
    {
        byte dllMainSet;
        if (__native_dllmain_reason == 4294967295)
        {
            dllMainSet = 0;
        }
        else
        {
            dllMainSet = 1;
        }
        if ((byte)dllMainSet == 0)
        {
            return true;
        }
        byte vcclritSet;
        if (__native_vcclrit_reason == 4294967295)
        {
            vcclritSet = 0;
        }
        else
        {
            vcclritSet = 1;
        }
        if ((byte)vcclritSet != 0)
        {
            return true;
        }
        byte result;
        if ((byte)(__native_dllmain_reason == 1 ? 1 : 0) == 0 && (byte)(__native_dllmain_reason == 0 ? 1 : 0) == 0)
        {
            result = 1;
        }
        else
        {
            result = 0;
        }
        return (byte)result != 0;
    }

    /// <summary>
    /// Returns 0 whatever the cookie holds, matching the void*-to-int shape that RunExitCleanup
    /// also has.
    /// </summary>
    internal unsafe static int KeepAliveCallback(void* cookie)
    {
        GC.KeepAlive(2147483647);
        return 0;
    }

    /// <summary>
    /// Because &amp;&amp; binds tighter than ||, this is true for a default-domain exit whose
    /// domainExitFlag is false, or for a process exit whose processExitFlag is false while startup
    /// is still __uninitialized.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool ShouldRunExitCallbacks()
    {
        byte result;
        if (IsDefaultDomainExit() && domainExitFlag == false || IsProcessExit() && processExitFlag == false && __native_startup_state == __enative_startup_state.__uninitialized)
        {
            result = 1;
        }
        else
        {
            result = 0;
        }
        return (byte)result != 0;
    }

    internal static void ResetAppExitFlag()
    {
        appExitFlag = 0;
    }

    internal static void ResetExitEventFlag()
    {
        exitEventFlag = 0;
    }

    internal static void ClearInitializedFlag()
    {
        initializedFlag = false;
    }

    /// <summary>
    /// Each of the four Reset*Progress methods puts one progress field back to State.Unknown.
    /// </summary>
    internal static void ResetInitProgress()
    {
        initProgress = b.Progress.State.Unknown;
    }

    internal static void ResetUnloadProgress()
    {
        unloadProgress = b.Progress.State.Unknown;
    }

    internal static void ResetExitProgress()
    {
        exitProgress = b.Progress.State.Unknown;
    }

    internal static void ResetStartupProgress()
    {
        startupProgress = b.Progress.State.Unknown;
    }

    /// <summary>
    /// Stores the failure text in the handle slot before the step runs. If
    /// InitializeDefaultAppDomain throws, a handler such as InitializeNativeModule's catch reads
    /// this text through GetHandleMessage, and the resulting error names this stage.
    /// </summary>
    unsafe internal static void ReportDefaultAppDomainLoadFailure(b.LanguageSupport* support)
    {
        SetHandleMessage((GcHandleSlot*)support, "The C++ module failed to load while attempting to initialize the default appdomain.\n");
        InitializeDefaultAppDomain();
    }

    /// <summary>
    /// Uses the same stage-message pattern, then subscribes OnAppDomainUnload so an unload runs the
    /// app exit callback.
    /// </summary>
    [DebuggerStepThrough()]
    unsafe internal static void RegisterUnloadEvents(b.LanguageSupport* support)
    {
        SetHandleMessage((GcHandleSlot*)support, "The C++ module failed to load during registration for the unload events.\n");
        RegisterUnloadHandler(new global::System.EventHandler(Module1.OnAppDomainUnload));
    }

    /// <summary>
    /// ReleaseUnloadReference goes through this wrapper, while OnAppDomainUnload calls
    /// _app_exit_callback directly.
    /// </summary>
    internal static void CallAppExitCallback()
    {
        _app_exit_callback();
    }

    /// <summary>
    /// Runs the exit callback first, then clears domainExitFlag and processExitFlag. The native C
    /// runtime cleanup runs only if it is still pending. Always returns 0.
    /// </summary>
    unsafe internal static int RunExitCleanup(void* cookie)
    {
        _exit_callback();
        domainExitFlag = false;
        // _cexit and the state reset happen only while nativeCleanupPending is set. The flag is
        // cleared afterwards, so a second call skips them.
        if (nativeCleanupPending != false)
        {
            _cexit();
            // Returning the startup state to __uninitialized satisfies one of the conditions
            // ShouldRunExitCallbacks checks for the process-exit case.
            __native_startup_state = __enative_startup_state.__uninitialized;
            nativeCleanupPending = false;
        }
        processExitFlag = false;
        return 0;
    }

    /// <summary>
    /// Unload handler registered by RegisterUnloadEvents. It acts only when appExitFlag is nonzero.
    /// </summary>
    [PrePrepareMethod()]
    [ReliabilityContractAttribute(System.Runtime.ConstrainedExecution.Consistency.WillNotCorruptState, System.Runtime.ConstrainedExecution.Cer.Success)]
    internal static void OnAppDomainUnload(object source, global::System.EventArgs arguments)
    {
        // Interlocked.Exchange sets exitEventFlag to 1 and returns its old value. Only the first
        // caller to see 0 goes on, so repeated unload events run the callback once.
        if (appExitFlag != 0 && global::System.Threading.Interlocked.Exchange(ref exitEventFlag, 1) == 0)
        {
            // The count is decremented before the callback runs, and whether this was the last
            // reference is captured at that point. For example, a count of 1 becomes 0, so
            // CompleteUnload follows the callback.
            bool isLast = global::System.Threading.Interlocked.Decrement(ref unloadReferenceCount) == 0;
            _app_exit_callback();
            if ((byte)(isLast ? 1 : 0) != 0)
            {
                CompleteUnload();
            }
        }
    }

    /// <summary>
    /// Drops the reference taken by InitializeNativeModule and runs the app exit callback. Any
    /// failure is turned into a module unload exception that also carries the load error.
    /// </summary>
    [DebuggerStepThrough()]
    [ReliabilityContractAttribute(System.Runtime.ConstrainedExecution.Consistency.WillNotCorruptState, System.Runtime.ConstrainedExecution.Cer.Success)]
    unsafe internal static void ReleaseUnloadReference(b.LanguageSupport* support, global::System.Exception innerException)
    {
        try
        {
            byte isLast;
            // Example: with two outstanding references the count goes from 2 to 1, so isLast is 0
            // and CompleteUnload is skipped.
            if (global::System.Threading.Interlocked.Decrement(ref unloadReferenceCount) == 0)
            {
                isLast = 1;
            }
            else
            {
                isLast = 0;
            }
            CallAppExitCallback();
            if ((byte)isLast != 0)
            {
                CompleteUnload();
            }
        }
        catch (global::System.Exception exception)
        {
            // A managed exception from the callback or CompleteUnload is passed to
            // ThrowModuleUnloadException together with the innerException that caused the release.
            object error = exception;
            ThrowModuleUnloadException(innerException, error);
        }
        catch
        {
            // The untyped catch covers thrown values that are not System.Exception, and passes
            // null in their place.
            ThrowModuleUnloadException(innerException, null);
        }
    }

    /// <summary>
    /// The support slot must already hold a GC handle from AllocateNativeHandle, because
    /// SetHandleMessage and GetHandleMessage read the handle from it. On any failure the taken
    /// reference is released, and a load exception carrying the slot's current message is thrown.
    /// </summary>
    [DebuggerStepThrough()]
    [ReliabilityContractAttribute(System.Runtime.ConstrainedExecution.Consistency.WillNotCorruptState, System.Runtime.ConstrainedExecution.Cer.Success)]
    unsafe internal static void InitializeNativeModule(b.LanguageSupport* support)
    {
        bool referenceTaken = false;
        RuntimeHelpers.PrepareConstrainedRegions();
        try
        {
            // A generic message is set first. Later stages, such as
            // ReportDefaultAppDomainLoadFailure and RegisterUnloadEvents, replace it, so the text
            // reflects the last stage that began.
            SetHandleMessage((GcHandleSlot*)support, "The C++ module failed to load.\n");
            RuntimeHelpers.PrepareConstrainedRegions();
            // The increment sits in the finally of an empty try inside a constrained region, so a
            // thread abort cannot land between the increment and setting referenceTaken.
            try
            {
            }
            finally
            {
                global::System.Threading.Interlocked.Increment(ref unloadReferenceCount);
                referenceTaken = true;
            }
            InitializeNativeModuleCore(support);
        }
        catch (global::System.Exception exception)
        {
            // The reference is released only if it was actually taken, which keeps
            // unloadReferenceCount balanced when the failure happens before the increment.
            if (referenceTaken)
            {
                ReleaseUnloadReference(support, exception);
            }
            // The message is read after ReleaseUnloadReference, which may itself throw a module
            // unload exception before this line is reached.
            ThrowModuleLoadException(GetHandleMessage((GcHandleSlot*)support), exception);
        }
        catch
        {
            if (referenceTaken)
            {
                ReleaseUnloadReference(support, null);
            }
            ThrowModuleLoadException(GetHandleMessage((GcHandleSlot*)support), null);
        }
    }

    /// <summary>
    /// Puts a fresh GC handle into the slot and returns the same pointer. FreeNativeHandle undoes
    /// this.
    /// </summary>
    unsafe internal static b.LanguageSupport* AllocateNativeHandle(b.LanguageSupport* support)
    {
        AllocGcHandleSlot((GcHandleSlot*)support);
        return support;
    }

    unsafe internal static void FreeNativeHandle(b.LanguageSupport* support)
    {
        FreeGcHandleSlot((GcHandleSlot*)support);
    }

    [DebuggerStepThrough()]
    unsafe internal static GcHandleSlot* AllocGcHandleSlot(GcHandleSlot* slot)
    {
        // GCHandle.Alloc(null) creates a normal handle with no target. Its IntPtr form is written
        // into the first 8 bytes of the slot.
        IntPtr handle = GCHandle.ToIntPtr(GCHandle.Alloc(null));
        *(long*)slot = (long)handle.ToPointer();
        return slot;
    }

    [DebuggerStepThrough()]
    unsafe internal static void FreeGcHandleSlot(GcHandleSlot* slot)
    {
        // Rebuilds the GCHandle from the 8-byte value in the slot, frees it, and then writes 0 so
        // the slot no longer refers to the freed handle.
        IntPtr pointer = new global::System.IntPtr(*(long*)slot);
        GCHandle handle = global::System.Runtime.InteropServices.GCHandle.FromIntPtr(pointer);
        handle.Free();
        *(long*)slot = 0;
    }

    [DebuggerStepThrough()]
    unsafe internal static GcHandleSlot* SetHandleMessage(GcHandleSlot* slot, string message)
    {
        // Only the handle's target is replaced; the handle value in the slot is unchanged. The
        // slot is returned so calls can be chained.
        IntPtr pointer = new global::System.IntPtr(*(long*)slot);
        GCHandle handle = global::System.Runtime.InteropServices.GCHandle.FromIntPtr(pointer);
        handle.Target = message;
        return slot;
    }

    unsafe internal static string GetHandleMessage(GcHandleSlot* slot)
    {
        IntPtr pointer = new global::System.IntPtr(*(long*)slot);
        GCHandle handle = global::System.Runtime.InteropServices.GCHandle.FromIntPtr(pointer);
        // The cast requires the target to be a string or null; any other target throws
        // InvalidCastException.
        return (string)handle.Target;
    }

    [DebuggerStepThrough()]
    unsafe internal static ValueType GetStoredValueType()
    {
        // Returns null when storedHandle is null. Otherwise it returns the GCHandle rebuilt from
        // storedHandle, boxed as a ValueType.
        if (storedHandle != null)
        {
            IntPtr pointer = new global::System.IntPtr(storedHandle);
            return (ValueType)GCHandle.FromIntPtr(pointer);
        }
        return null;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    [DebuggerStepThrough()]
    internal static bool HasStoredObject()
    {
        byte result;
        // Presence is judged only by GetStoredObject returning a non-null value.
        if (GetStoredObject() == null)
        {
            result = 0;
        }
        else
        {
            result = 1;
        }
        return (byte)result != 0;
    }

    [DebuggerStepThrough()]
    unsafe internal static void EnsureStoredObject()
    {
        // When no object is stored, the handle field is zeroed, a new plain object is stored, and
        // the count starts from 0. The increment below then brings it to 1.
        if (!(HasStoredObject() != false))
        {
            storedHandle = 0;
            SetStoredObject(new object());
            storedRefCount = 0;
        }
        // Each call adds one reference. For example, the first call leaves the count at 1, and a
        // second call raises it to 2.
        storedRefCount = storedRefCount + 1;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    [DebuggerStepThrough()]
    internal static bool TryAcquireStoredObject()
    {
        // Acquires a reference first and then reports whether the stored object exists. A caller
        // that sees true must balance it with ReleaseStoredObject.
        EnsureStoredObject();
        return HasStoredObject();
    }

    [DebuggerStepThrough()]
    internal static void ReleaseStoredObject()
    {
        // Each release removes one reference and frees the object when the count reaches 0. For
        // example, with two acquisitions, the first release leaves 1 and the second frees it.
        int remaining = storedRefCount - 1;
        storedRefCount = remaining;
        if (remaining == 0)
        {
            FreeStoredObject();
        }
    }

    [DebuggerStepThrough()]
    unsafe internal static int _initatexit_m()
    {
        bool expected = true;
        int result = 0;
        // The list is set up only if the stored object can be acquired; otherwise the method
        // returns 0.
        if (TryAcquireStoredObject() == expected)
        {
            // 256 unmanaged bytes hold 32 function pointers of 8 bytes each, which matches the
            // list size of 32 set below.
            IntPtr block = System.Runtime.InteropServices.Marshal.AllocHGlobal(256);
            onExitBegin = (delegate*<void>*)_encode_pointer(block.ToPointer());
            // Begin and end are equal, so the list starts with no entries. Both hold the encoded
            // pointer returned by _encode_pointer.
            onExitEnd = onExitBegin;
            onExitListSize = 32;
            result = 1;
        }
        return result;
    }

    [DebuggerStepThrough()]
    unsafe internal static int _initatexit_app_domain()
    {
        bool expected = true;
        if (TryAcquireStoredObject() == expected)
        {
            IntPtr block = System.Runtime.InteropServices.Marshal.AllocHGlobal(256);
            __onexitbegin_app_domain = (delegate*<void>*)_encode_pointer(block.ToPointer());
            __onexitend_app_domain = __onexitbegin_app_domain;
            __exit_list_size_app_domain = 32;
        }
        // Unlike _initatexit_m, this always returns 1, even when the stored object could not be
        // acquired and no list was allocated.
        return 1;
    }

    [DebuggerStepThrough()]
    internal static global::System.ModuleHandle GetThisModuleHandle()
    {
        // The module is taken from the type b.ThisModule, so tokens are resolved against the
        // module that defines that type.
        return typeof(b.ThisModule).Module.ModuleHandle;
    }

    [DebuggerStepThrough()]
    unsafe internal static delegate*<void*> ResolveMethodPointer(delegate*<void*> methodToken)
    {
        IntPtr pointer;
        // The value passed in is used as a 32-bit metadata token rather than called. The
        // (int)(nint) cast keeps its low 32 bits before it is resolved in this module.
        RuntimeMethodHandle handle = GetThisModuleHandle().ResolveMethodHandle((int)(nint)methodToken);
        pointer = handle.GetFunctionPointer();
        return (delegate*<void*>)pointer.ToPointer();
    }

    internal unsafe static global::Dravarel.Adk.Point ReadPoint(NativeWorldPoint* point)
    {
        // Native coordinates are scaled by 0.0001. For example, a stored X of 12345 becomes
        // 1.2345.
        Dravarel.Adk.Point result = new Dravarel.Adk.Point(GetPointX(point) * 0.0001, GetPointY(point) * 0.0001, GetPointZ(point) * 0.0001);
        return result;
    }

    internal unsafe static global::Dravarel.Adk.Vector ReadVector(NativeVectorHandle* vector)
    {
        // Vector components are copied without any scaling, unlike ReadPoint.
        Dravarel.Adk.Vector result = new Dravarel.Adk.Vector(GetVectorX(vector), GetVectorY(vector), GetVectorZ(vector));
        return result;
    }

    internal unsafe static NativeVectorHandle* WriteVector(NativeVectorHandle* target, Dravarel.Adk.Vector vector)
    {
        // Components are written before the check, so a rejected vector has still overwritten
        // target.
        SetVectorComponents(target, vector.X, vector.Y, vector.Z);
        double length = GetVectorLength(target);
        // The length must lie within about 2.2e-14 of 1, roughly 100 times double epsilon. For
        // example, (0.6, 0.8, 0) passes, while (1, 1, 0), with a length of about 1.414, throws.
        if (length > 0.9999999999999778 && length < 1.0000000000000222)
        {
            return target;
        }
        throw new global::System.ArgumentOutOfRangeException();
    }

    internal unsafe static NativeWorldPoint* WritePoint(NativeWorldPoint* target, Dravarel.Adk.Point point)
    {
        // This is the inverse of ReadPoint: dividing by 0.0001 turns 1.2345 into about 12345.
        // Floating-point division may leave a tiny remainder.
        SetPointComponents(target, point.X / 0.0001, point.Y / 0.0001, point.Z / 0.0001);
        // The scaled components are already stored when withinWorld rejects them and
        // ArgumentOutOfRangeException is thrown.
        if (withinWorld(target))
        {
            return target;
        }
        throw new global::System.ArgumentOutOfRangeException();
    }

    [DebuggerStepThrough()]
    internal unsafe static void FreeIntelligentObjectHandle(NativeObjectRef* reference)
    {
        // Uses the same free-then-zero sequence as FreeGcHandleSlot, applied to an object
        // reference slot.
        IntPtr pointer = new global::System.IntPtr(*(long*)reference);
        GCHandle handle = global::System.Runtime.InteropServices.GCHandle.FromIntPtr(pointer);
        handle.Free();
        *(long*)reference = 0;
    }

    internal unsafe static global::Dravarel.Adk.IIntelligentObject GetIntelligentObject(NativeObjectRef* reference)
    {
        IntPtr pointer = new global::System.IntPtr(*(long*)reference);
        GCHandle handle = global::System.Runtime.InteropServices.GCHandle.FromIntPtr(pointer);
        // A null target gives null. A target that does not implement IIntelligentObject throws
        // InvalidCastException.
        return (global::Dravarel.Adk.IIntelligentObject)handle.Target;
    }

    [DebuggerStepThrough()]
    internal unsafe static void FreeIntelligentViewHandle(NativeViewRef* reference)
    {
        // Uses the same free-then-zero sequence for a view reference slot.
        IntPtr pointer = new global::System.IntPtr(*(long*)reference);
        GCHandle handle = global::System.Runtime.InteropServices.GCHandle.FromIntPtr(pointer);
        handle.Free();
        *(long*)reference = 0;
    }

    internal unsafe static global::Dravarel.Adk.IIntelligentView GetIntelligentView(NativeViewRef* reference)
    {
        IntPtr pointer = new global::System.IntPtr(*(long*)reference);
        GCHandle handle = global::System.Runtime.InteropServices.GCHandle.FromIntPtr(pointer);
        // A null target gives null. A target that does not implement IIntelligentView throws
        // InvalidCastException.
        return (global::Dravarel.Adk.IIntelligentView)handle.Target;
    }
}

/// <summary>
/// Size fixes the struct at 26 bytes whatever its single field holds. The contents are reached only
/// by native code through pointers.
/// </summary>
[StructLayout(LayoutKind.Sequential, Size = 26)]
[MiscellaneousBits(65)]
[NativeCppClass()]
[UnsafeValueType()]
[DebugInfoInPDB()]
unsafe internal struct OpaqueBlock26
{
    /// <summary>
    /// The lone long field gives 8-byte alignment. The extra bytes up to Size stay unnamed.
    /// </summary>
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 28)]
[DebugInfoInPDB()]
[NativeCppClass()]
[MiscellaneousBits(65)]
[UnsafeValueType()]
unsafe internal struct OpaqueBlock28
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 29)]
[DebugInfoInPDB()]
[NativeCppClass()]
[UnsafeValueType()]
[MiscellaneousBits(65)]
unsafe internal struct OpaqueBlock29
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 30)]
[NativeCppClass()]
[UnsafeValueType()]
[MiscellaneousBits(65)]
[DebugInfoInPDB()]
unsafe internal struct OpaqueBlock30
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 31)]
[NativeCppClass()]
[UnsafeValueType()]
[DebugInfoInPDB()]
[MiscellaneousBits(65)]
unsafe internal struct OpaqueBlock31
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 33)]
[UnsafeValueType()]
[NativeCppClass()]
[DebugInfoInPDB()]
[MiscellaneousBits(65)]
unsafe internal struct OpaqueBlock33
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 34)]
[MiscellaneousBits(65)]
[NativeCppClass()]
[DebugInfoInPDB()]
[UnsafeValueType()]
unsafe internal struct OpaqueBlock34
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 35)]
[MiscellaneousBits(65)]
[DebugInfoInPDB()]
[NativeCppClass()]
[UnsafeValueType()]
unsafe internal struct OpaqueBlock35
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 36)]
[MiscellaneousBits(65)]
[NativeCppClass()]
[DebugInfoInPDB()]
[UnsafeValueType()]
unsafe internal struct OpaqueBlock36
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 37)]
[MiscellaneousBits(65)]
[DebugInfoInPDB()]
[NativeCppClass()]
[UnsafeValueType()]
unsafe internal struct OpaqueBlock37
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 38)]
[UnsafeValueType()]
[DebugInfoInPDB()]
[MiscellaneousBits(65)]
[NativeCppClass()]
unsafe internal struct OpaqueBlock38
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 39)]
[NativeCppClass()]
[DebugInfoInPDB()]
[UnsafeValueType()]
[MiscellaneousBits(65)]
unsafe internal struct OpaqueBlock39
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 40)]
[NativeCppClass()]
[DebugInfoInPDB()]
[MiscellaneousBits(65)]
[UnsafeValueType()]
unsafe internal struct OpaqueBlock40
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 41)]
[NativeCppClass()]
[MiscellaneousBits(65)]
[UnsafeValueType()]
[DebugInfoInPDB()]
unsafe internal struct OpaqueBlock41
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 43)]
[MiscellaneousBits(65)]
[UnsafeValueType()]
[NativeCppClass()]
[DebugInfoInPDB()]
unsafe internal struct OpaqueBlock43
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 44)]
[DebugInfoInPDB()]
[MiscellaneousBits(65)]
[NativeCppClass()]
[UnsafeValueType()]
unsafe internal struct OpaqueBlock44
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 46)]
[UnsafeValueType()]
[DebugInfoInPDB()]
[NativeCppClass()]
[MiscellaneousBits(65)]
unsafe internal struct OpaqueBlock46
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 47)]
[MiscellaneousBits(65)]
[UnsafeValueType()]
[NativeCppClass()]
[DebugInfoInPDB()]
unsafe internal struct OpaqueBlock47
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 49)]
[NativeCppClass()]
[UnsafeValueType()]
[DebugInfoInPDB()]
[MiscellaneousBits(65)]
unsafe internal struct OpaqueBlock49
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 50)]
[NativeCppClass()]
[DebugInfoInPDB()]
[UnsafeValueType()]
[MiscellaneousBits(65)]
unsafe internal struct OpaqueBlock50
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 51)]
[NativeCppClass()]
[MiscellaneousBits(65)]
[DebugInfoInPDB()]
[UnsafeValueType()]
unsafe internal struct OpaqueBlock51
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 53)]
[MiscellaneousBits(65)]
[NativeCppClass()]
[DebugInfoInPDB()]
[UnsafeValueType()]
unsafe internal struct OpaqueBlock53
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 54)]
[MiscellaneousBits(65)]
[NativeCppClass()]
[DebugInfoInPDB()]
[UnsafeValueType()]
unsafe internal struct OpaqueBlock54
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 58)]
[NativeCppClass()]
[DebugInfoInPDB()]
[MiscellaneousBits(65)]
[UnsafeValueType()]
unsafe internal struct OpaqueBlock58
{
    private long data;
}

/// <summary>
/// Like the blocks above, but the int field gives 4-byte alignment for these 4-byte-multiple sizes.
/// </summary>
[StructLayout(LayoutKind.Sequential, Size = 20)]
[MiscellaneousBits(65)]
[NativeCppClass()]
[DebugInfoInPDB()]
unsafe internal struct OpaqueBlock20
{
    /// <summary>
    /// Only the first 4 of the 20 bytes are named; the rest exist because of Size.
    /// </summary>
    private int data;
}

[StructLayout(LayoutKind.Sequential, Size = 28)]
[DebugInfoInPDB()]
[NativeCppClass()]
[MiscellaneousBits(65)]
unsafe internal struct OpaqueBlock28B
{
    private int data;
}

[StructLayout(LayoutKind.Sequential, Size = 36)]
[MiscellaneousBits(65)]
[DebugInfoInPDB()]
[NativeCppClass()]
unsafe internal struct OpaqueBlock36B
{
    private int data;
}

[StructLayout(LayoutKind.Sequential, Size = 44)]
[DebugInfoInPDB()]
[MiscellaneousBits(65)]
[NativeCppClass()]
unsafe internal struct OpaqueBlock44B
{
    private int data;
}

[StructLayout(LayoutKind.Sequential, Size = 156)]
[DebugInfoInPDB()]
[NativeCppClass()]
[MiscellaneousBits(65)]
unsafe internal struct OpaqueBlock156
{
    private int data;
}

[StructLayout(LayoutKind.Sequential, Size = 20)]
[DebugInfoInPDB()]
[MiscellaneousBits(65)]
[NativeCppClass()]
unsafe internal struct OpaqueBlock20B
{
    private int data;
}

[StructLayout(LayoutKind.Sequential, Size = 164)]
[MiscellaneousBits(65)]
[NativeCppClass()]
[DebugInfoInPDB()]
unsafe internal struct OpaqueBlock164
{
    private int data;
}

[StructLayout(LayoutKind.Sequential, Size = 172)]
[DebugInfoInPDB()]
[MiscellaneousBits(65)]
[NativeCppClass()]
unsafe internal struct OpaqueBlock172
{
    private int data;
}

[StructLayout(LayoutKind.Sequential, Size = 28)]
[DebugInfoInPDB()]
[NativeCppClass()]
[MiscellaneousBits(65)]
unsafe internal struct OpaqueBlock28C
{
    private int data;
}

[StructLayout(LayoutKind.Sequential, Size = 36)]
[DebugInfoInPDB()]
[MiscellaneousBits(65)]
[NativeCppClass()]
unsafe internal struct OpaqueBlock36C
{
    private int data;
}

[StructLayout(LayoutKind.Sequential, Size = 44)]
[MiscellaneousBits(65)]
[DebugInfoInPDB()]
[NativeCppClass()]
unsafe internal struct OpaqueBlock44C
{
    private int data;
}

[StructLayout(LayoutKind.Sequential, Size = 52)]
[DebugInfoInPDB()]
[MiscellaneousBits(65)]
[NativeCppClass()]
unsafe internal struct OpaqueBlock52
{
    private int data;
}

[StructLayout(LayoutKind.Sequential, Size = 60)]
[MiscellaneousBits(65)]
[DebugInfoInPDB()]
[NativeCppClass()]
unsafe internal struct OpaqueBlock60
{
    private int data;
}

[StructLayout(LayoutKind.Sequential, Size = 76)]
[MiscellaneousBits(65)]
[DebugInfoInPDB()]
[NativeCppClass()]
unsafe internal struct OpaqueBlock76
{
    private int data;
}

[StructLayout(LayoutKind.Sequential, Size = 12)]
[NativeCppClass()]
[DebugInfoInPDB()]
[MiscellaneousBits(65)]
unsafe internal struct OpaqueBlock12
{
    private int data;
}

[StructLayout(LayoutKind.Sequential, Size = 84)]
[MiscellaneousBits(65)]
[DebugInfoInPDB()]
[NativeCppClass()]
unsafe internal struct OpaqueBlock84
{
    private int data;
}

[StructLayout(LayoutKind.Sequential, Size = 92)]
[MiscellaneousBits(65)]
[DebugInfoInPDB()]
[NativeCppClass()]
unsafe internal struct OpaqueBlock92
{
    private int data;
}

/// <summary>
/// The double field gives 8-byte alignment within the 56 reserved bytes. No fields are exposed.
/// </summary>
[StructLayout(LayoutKind.Sequential, Size = 56)]
[DebugInfoInPDB()]
[MiscellaneousBits(65)]
[NativeCppClass()]
unsafe internal struct AXES
{
    private double data;
}

[StructLayout(LayoutKind.Sequential, Size = 104)]
[MiscellaneousBits(64)]
[NativeCppClass()]
[DebugInfoInPDB()]
unsafe internal struct OpaqueBlock104
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 128)]
[DebugInfoInPDB()]
[NativeCppClass()]
[MiscellaneousBits(64)]
unsafe internal struct Colour
{
    private long data;
}

/// <summary>
/// At 1284 bytes, this is the largest block here. The short field means it needs only 2-byte
/// alignment.
/// </summary>
[StructLayout(LayoutKind.Sequential, Size = 1284)]
[MiscellaneousBits(64)]
[NativeCppClass()]
[UnsafeValueType()]
[DebugInfoInPDB()]
unsafe internal struct ColourPalette
{
    private short data;
}

/// <summary>
/// An 8-byte block aligned by its int field.
/// </summary>
[StructLayout(LayoutKind.Sequential, Size = 8)]
[DebugInfoInPDB()]
[NativeCppClass()]
[MiscellaneousBits(64)]
unsafe internal struct ColourVal
{
    private int data;
}

[StructLayout(LayoutKind.Sequential, Size = 16)]
[NativeCppClass()]
[DebugInfoInPDB()]
[MiscellaneousBits(64)]
unsafe internal struct ComputationAid
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 24)]
[DebugInfoInPDB()]
[NativeCppClass()]
[MiscellaneousBits(64)]
unsafe internal struct ConstEdgeIterator
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 16)]
[MiscellaneousBits(64)]
[DebugInfoInPDB()]
[NativeCppClass()]
unsafe internal struct ConstFaceIterator
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 24)]
[NativeCppClass()]
[MiscellaneousBits(64)]
[DebugInfoInPDB()]
unsafe internal struct ConstLoopIterator
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 16)]
[MiscellaneousBits(64)]
[DebugInfoInPDB()]
[NativeCppClass()]
unsafe internal struct ConstMGDSDocument
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 16)]
[DebugInfoInPDB()]
[NativeCppClass()]
[MiscellaneousBits(64)]
unsafe internal struct DMS
{
    private long data;
}

[StructLayout(LayoutKind.Sequential, Size = 32)]
[DebugInfoInPDB()]
[NativeCppClass()]
[MiscellaneousBits(64)]
unsafe internal struct OpaqueBlock32
{
    private long data;
}

/// <summary>
/// A second 40-byte block, distinct from OpaqueBlock40, with the same long-field alignment.
/// </summary>
[StructLayout(LayoutKind.Sequential, Size = 40)]
[DebugInfoInPDB()]
[NativeCppClass()]
[MiscellaneousBits(64)]
unsafe internal struct OpaqueBlock40B
{
    private long data;
}
