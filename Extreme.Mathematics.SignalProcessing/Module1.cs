/*
 * Holds module-wide startup and shutdown state as static fields, along with the helpers that read
 * and change it. Lifecycle checks compare the native reason values against uint.MaxValue (not
 * set), 1 (process attach) and 0 (process detach). InitializeNativeModule raises DomainCount
 * before InitializeModule runs. ReleaseLockOnFailure lowers it again after a failed start, and
 * OnDomainUnload lowers it once per registration. A GC handle stored in the support struct carries
 * the error message that gets logged, and a reference-counted object handle, counted by LockDepth,
 * serves as a monitor and gates the setup of the exit-callback lists.
 */
using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;
using System.Security;
using System.Threading;

internal unsafe partial class Module1 {
    /// <summary>
    /// FixedAddressValueType keeps each of these statics at one address, so native code can hold
    /// pointers to them. OnDomainUnload swaps ExitSignaled from 0 to 1 so that its work runs at
    /// most once, and ClearExitSignal sets it back to 0.
    /// </summary>
    [FixedAddressValueType]
    internal static int ExitSignaled;
    [FixedAddressValueType]
    internal static CrtImplementationDetails.Progress.State ProcessState;
    [FixedAddressValueType]
    internal static bool ExitPending;
    [FixedAddressValueType]
    internal static CrtImplementationDetails.Progress.State ThreadState;
    /// <summary>
    /// OnDomainUnload does nothing while this is 0.
    /// </summary>
    [FixedAddressValueType]
    internal static int UnloadRegistered;
    [FixedAddressValueType]
    internal static CrtImplementationDetails.Progress.State AppDomainState;
    [FixedAddressValueType]
    internal static CrtImplementationDetails.Progress.State ModuleState;
    /// <summary>
    /// Set to 32 when _initatexit_app_domain allocates the list.
    /// </summary>
    [FixedAddressValueType]
    internal static uint __exit_list_size_app_domain;
    /// <summary>
    /// Start and current end of the exit list, stored in the form _encode_pointer returns; equal
    /// values right after allocation mean the list is empty.
    /// </summary>
    [FixedAddressValueType]
    internal static delegate*<void>* __onexitbegin_app_domain;
    [FixedAddressValueType]
    internal static delegate*<void>* __onexitend_app_domain;
    /// <summary>
    /// Raw GCHandle value; GetValueFromHandle wraps it only when it is non-null.
    /// </summary>
    [FixedAddressValueType]
    internal static void* ValueHandle;
    /// <summary>
    /// Counts EnsureValueHandle calls not yet matched by ExitLockDepth or ExitLockDepthAgain; the
    /// handle is freed when this reaches 0.
    /// </summary>
    [FixedAddressValueType]
    internal static int LockDepth;

    /// <summary>
    /// MethodImplOptions.Unmanaged marks these as implemented in native code, and
    /// SuppressUnmanagedCodeSecurity skips the security stack walk on each call.
    /// </summary>
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void* _getFiberPtrId();

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void _amsg_exit(int code);

    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void __security_init_cookie();

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void Sleep(uint milliseconds);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void LogFailure(string message, Exception exception);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void LogMessage(string message);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void TeardownStub();

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void CombineExceptions(Exception first, Exception second);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void RegisterUnloadHandler(EventHandler handler);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void _cexit();

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void* _encode_pointer(void* pointer);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void* _decode_pointer(void* pointer);

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void* _encoded_null();

    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int __FrameUnwindFilter(_EXCEPTION_POINTERS* pointers);

    /// <summary>
    /// Takes the address of the descriptor pointer rather than the pointer itself; both descriptor
    /// calls return an int status.
    /// </summary>
    [DllImport("mkl_rt")]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int DftiFreeDescriptor(DFTI_DESCRIPTOR** descriptor);

    [DllImport("mkl_rt")]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    [SuppressUnmanagedCodeSecurity]
    public static extern int DftiCommitDescriptor(DFTI_DESCRIPTOR* descriptor);

    /// <summary>
    /// Sizes are uint, so a negative int cast in by a caller becomes a very large request.
    /// </summary>
    [DllImport("libc")]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void* malloc(uint size);

    [DllImport("libc")]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void free(void* block);

    [DllImport("libc")]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [SuppressUnmanagedCodeSecurity]
    public static extern void* memcpy(void* destination, void* source, uint count);

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsDllMainStarted() {
        return __native_dllmain_reason != uint.MaxValue;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsProcessAttach() {
        return __native_dllmain_reason == 1u;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsProcessDetach() {
        return __native_dllmain_reason == 0u;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsVcclritStarted() {
        return __native_vcclrit_reason != uint.MaxValue;
    }

    /// <summary>
    /// Returns true when the DllMain reason is unset, when the vcclrit reason is set, or when the
    /// reason is neither 1 nor 0. For example, reason 2 gives true, and reason 1 with the vcclrit
    /// reason unset gives false.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsOutsideNativeLifetime() {
        if (__native_dllmain_reason == uint.MaxValue) {
            return true;
        }
        if (__native_vcclrit_reason != uint.MaxValue) {
            return true;
        }
        return __native_dllmain_reason != 1u && __native_dllmain_reason != 0u;
    }

    /// <summary>
    /// Ignores the cookie and returns 0 in every case.
    /// </summary>
    internal static int HandleCookieCallback(void* cookie) {
        GC.KeepAlive(int.MaxValue);
        return 0;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsStartupInProgress() {
        // && binds tighter than ||, so this is true when the default domain is not initialized
        // yet, or when DllMain has started, native init is not done and the startup state is still
        // uninitialized.
        return IsDefaultDomain() && !DefaultDomainInitialized || IsDllMainStarted() && !NativeInitialized && __native_startup_state == __enative_startup_state.__uninitialized;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsInitialized() {
        return ModuleInitialized;
    }

    internal static void ClearUnloadRegistered() {
        UnloadRegistered = 0;
    }

    internal static void ClearExitSignal() {
        ExitSignaled = 0;
    }

    internal static void ClearExitPending() {
        ExitPending = false;
    }

    internal static void ResetAppDomainState() {
        AppDomainState = CrtImplementationDetails.Progress.State.NotStarted;
    }

    internal static void ResetThreadState() {
        ThreadState = CrtImplementationDetails.Progress.State.NotStarted;
    }

    internal static void ResetModuleState() {
        ModuleState = CrtImplementationDetails.Progress.State.NotStarted;
    }

    internal static void ResetProcessState() {
        ProcessState = CrtImplementationDetails.Progress.State.NotStarted;
    }

    /// <summary>
    /// The message is stored in the handle before the call, so a failure inside
    /// InitializeDefaultDomain is reported with this stage's text.
    /// </summary>
    internal static void FailAppDomainInit(CrtImplementationDetails.LanguageSupport* support) {
        SetHandleTarget((NativeHandle*)support, "The C++ module failed to load while attempting to initialize the default appdomain.\n");
        InitializeDefaultDomain();
    }

    [DebuggerStepThrough]
    internal static void RegisterUnloadEvents(CrtImplementationDetails.LanguageSupport* support) {
        // Same pattern: record the stage message first, then subscribe OnDomainUnload.
        SetHandleTarget((NativeHandle*)support, "The C++ module failed to load during registration for the unload events.\n");
        RegisterUnloadHandler(new EventHandler(OnDomainUnload));
    }

    internal static void RunAppExitCallback() {
        _app_exit_callback();
    }

    /// <summary>
    /// _cexit runs only if CrtStarted, and the startup state is reset only in that case; the flags
    /// are cleared and 0 is returned either way.
    /// </summary>
    internal static int OnNativeExit(void* cookie) {
        _exit_callback();
        DefaultDomainInitialized = false;
        if (CrtStarted) {
            _cexit();
            __native_startup_state = __enative_startup_state.__uninitialized;
            CrtStarted = false;
        }
        NativeInitialized = false;
        return 0;
    }

    [PrePrepareMethod]
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    internal static void OnDomainUnload(object source, EventArgs arguments) {
        // Runs only for the first caller to flip ExitSignaled from 0 to 1. isLast is read before
        // the callback, so with DomainCount at 1 the decrement gives 0 and the module is
        // uninitialized after the app exit callback.
        if (UnloadRegistered != 0 && Interlocked.Exchange(ref ExitSignaled, 1) == 0) {
            bool isLast = Interlocked.Decrement(ref DomainCount) == 0;
            _app_exit_callback();
            if (isLast) {
                UninitializeModule();
            }
        }
    }

    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    [DebuggerStepThrough]
    internal static void ReleaseLockOnFailure(CrtImplementationDetails.LanguageSupport* support, Exception innerException) {
        try {
            bool isLast = Interlocked.Decrement(ref DomainCount) == 0;
            RunAppExitCallback();
            if (isLast) {
                UninitializeModule();
            }
        } catch (Exception exception) {
            CombineExceptions(innerException, exception);
        }
    }

    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    [DebuggerStepThrough]
    internal static void InitializeNativeModule(CrtImplementationDetails.LanguageSupport* support) {
        bool locked = false;
        RuntimeHelpers.PrepareConstrainedRegions();
        try {
            SetHandleTarget((NativeHandle*)support, "The C++ module failed to load.\n");
            RuntimeHelpers.PrepareConstrainedRegions();
            // Doing the increment and the flag set inside a finally block keeps them from being
            // split by a thread abort, so locked always matches whether DomainCount was raised.
            try {
            } finally {
                Interlocked.Increment(ref DomainCount);
                locked = true;
            }
            InitializeModule(support);
        } catch (Exception exception) {
            // Cleanup runs only if the count was raised; the log then uses whatever message the
            // handle holds at the time of failure.
            if (locked) {
                ReleaseLockOnFailure(support, exception);
            }
            LogFailure(GetHandleTarget((NativeHandle*)support), exception);
        }
    }

    /// <summary>
    /// The support struct's first pointer-sized slot must hold a GCHandle before SetHandleTarget or
    /// GetHandleTarget use it; ReleaseHandle frees it.
    /// </summary>
    internal static CrtImplementationDetails.LanguageSupport* AllocateHandle(CrtImplementationDetails.LanguageSupport* support) {
        AllocateGcHandle((NativeHandle*)support);
        return support;
    }

    internal static void ReleaseHandle(CrtImplementationDetails.LanguageSupport* support) {
        ReleaseGcHandle((NativeHandle*)support);
    }

    [DebuggerStepThrough]
    internal static NativeHandle* AllocateGcHandle(NativeHandle* handle) {
        // Allocated with a null target; SetHandleTarget fills it later.
        IntPtr gcHandle = (IntPtr)GCHandle.Alloc(null);
        *(IntPtr*)handle = gcHandle;
        return handle;
    }

    [DebuggerStepThrough]
    internal static void ReleaseGcHandle(NativeHandle* handle) {
        // After Free the slot is zeroed, so it no longer holds the released handle value.
        GCHandle gcHandle = (GCHandle)(*(IntPtr*)handle);
        gcHandle.Free();
        *(IntPtr*)handle = IntPtr.Zero;
    }

    [DebuggerStepThrough]
    internal static NativeHandle* SetHandleTarget(NativeHandle* handle, string value) {
        GCHandle gcHandle = (GCHandle)(*(IntPtr*)handle);
        gcHandle.Target = value;
        return handle;
    }

    internal static string GetHandleTarget(NativeHandle* handle) {
        GCHandle gcHandle = (GCHandle)(*(IntPtr*)handle);
        // The cast throws InvalidCastException if the target is not a string, and a null target
        // gives null.
        return (string)gcHandle.Target;
    }

    [DebuggerStepThrough]
    internal static ValueType GetValueFromHandle() {
        if (ValueHandle != null) {
            IntPtr pointer = new IntPtr(ValueHandle);
            return GCHandle.FromIntPtr(pointer);
        }
        return null;
    }

    [DebuggerStepThrough]
    internal static void SetValueHandle(object value) {
        ValueHandle = null;
        AllocateValueHandle(value);
    }

    [DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool HasValueHandle() {
        return GetValueHandleTarget() != null;
    }

    /// <summary>
    /// A new object is created and the depth reset only when no target exists, so the first call
    /// gives depth 1 and each nested call adds 1. Each call needs a matching ExitLockDepth.
    /// </summary>
    [DebuggerStepThrough]
    internal static void EnsureValueHandle() {
        if (!HasValueHandle()) {
            object value = new object();
            ValueHandle = null;
            AllocateValueHandle(value);
            LockDepth = 0;
        }
        LockDepth = LockDepth + 1;
    }

    [DebuggerStepThrough]
    internal static void ExitLockDepth() {
        // Going from depth 1 to 0 frees the handle; ExitLockDepthAgain does the same.
        LockDepth = LockDepth - 1;
        if (LockDepth == 0) {
            FreeValueHandle();
        }
    }

    [DebuggerStepThrough]
    internal static void EnterValueMonitor() {
        // Monitor.Enter throws ArgumentNullException if there is no target; the Try variants check
        // first.
        Monitor.Enter(GetValueHandleTarget());
    }

    [DebuggerStepThrough]
    internal static void ExitValueMonitor() {
        Monitor.Exit(GetValueHandleTarget());
    }

    [DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool TryEnterValueMonitor() {
        // Returns false without locking when no handle target exists.
        bool entered = false;
        if (HasValueHandle()) {
            Monitor.Enter(GetValueHandleTarget());
            entered = true;
        }
        return entered;
    }

    [DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool TryExitValueMonitor() {
        bool exited = false;
        if (HasValueHandle()) {
            Monitor.Exit(GetValueHandleTarget());
            exited = true;
        }
        return exited;
    }

    [DebuggerStepThrough]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool EnsureAndCheckValueHandle() {
        // Always raises LockDepth, creating the object if needed, before reporting whether a
        // target exists.
        EnsureValueHandle();
        return HasValueHandle();
    }

    [DebuggerStepThrough]
    internal static void ExitLockDepthAgain() {
        LockDepth = LockDepth - 1;
        if (LockDepth == 0) {
            FreeValueHandle();
        }
    }

    [DebuggerStepThrough]
    internal static int _initatexit_m() {
        int result = 0;
        if (EnsureAndCheckValueHandle()) {
            IntPtr block = Marshal.AllocHGlobal(128);
            __onexitbegin_m = (delegate*<void>*)_encode_pointer(block.ToPointer());
            __onexitend_m = __onexitbegin_m;
            __exit_list_size_m = 32u;
            result = 1;
        }
        return result;
    }

    [DebuggerStepThrough]
    internal static int _initatexit_app_domain() {
        if (EnsureAndCheckValueHandle()) {
            IntPtr block = Marshal.AllocHGlobal(128);
            __onexitbegin_app_domain = (delegate*<void>*)_encode_pointer(block.ToPointer());
            __onexitend_app_domain = __onexitbegin_app_domain;
            __exit_list_size_app_domain = 32u;
        }
        return 1;
    }

    [DebuggerStepThrough]
    internal static ModuleHandle GetThisModuleHandle() {
        return typeof(CrtImplementationDetails.ThisModule).Module.ModuleHandle;
    }

    [DebuggerStepThrough]
    internal static delegate*<void*> ResolveFunctionPointer(delegate*<void*> methodToken) {
        ModuleHandle module = GetThisModuleHandle();
        RuntimeMethodHandle method = module.ResolveMethodHandle((int)methodToken);
        IntPtr pointer = method.GetFunctionPointer();
        return (delegate*<void*>)pointer.ToPointer();
    }

    /// <summary>
    /// Over-allocates by 15 bytes, stores the raw malloc pointer in start so it can be freed later,
    /// and rounds up to a multiple of 16. For example, 0x1008 + 15 = 0x1017, minus (0x17 &amp; 15 =
    /// 7), gives 0x1010; an already aligned 0x1000 stays 0x1000. A null result throws.
    /// </summary>
    internal static Extreme.Mathematics.DoubleComplex* AllocateComplexAligned(int count, void** start) {
        *start = malloc((uint)(count * sizeof(Extreme.Mathematics.DoubleComplex) + 15));
        if (*start == null) {
            throw new Exception();
        }
        byte* raw = (byte*)*start + 15;
        return (Extreme.Mathematics.DoubleComplex*)((nint)raw - ((nint)raw & 15));
    }

    /// <summary>
    /// Same alignment for doubles: a count of 10 requests 80 + 15 = 95 bytes.
    /// </summary>
    internal static double* AllocateDoubleAligned(int count, void** start) {
        *start = malloc((uint)(count * sizeof(double) + 15));
        if (*start == null) {
            throw new Exception();
        }
        byte* raw = (byte*)*start + 15;
        return (double*)((nint)raw - ((nint)raw & 15));
    }
}
