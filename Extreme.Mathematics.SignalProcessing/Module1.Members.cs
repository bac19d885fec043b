/*
 * Holds process-wide start-up and exit state for the native side of the module, one GC handle
 * slot, and the MKL DFTI entry points used by the FFT classes. The initialize and uninitialize
 * methods only flip flags, with UninitializeModule running the native exit path first. Exit lists
 * are walked by RunExitList, which decodes the stored begin and end pointers and calls the entries
 * in reverse order. The FFT classes call the DFTI imports in the order create, set values, commit,
 * compute.
 */
using System;
using System.Runtime.InteropServices;
using System.Security;

// Members that Module1.cs uses: native start-up state, its helpers, and the DFTI calls.
internal unsafe partial class Module1 {
    internal static class CrtImplementationDetails {
        internal static class Progress {
            internal enum State {
                NotStarted,
                Started,
                Finished
            }
        }

        // Holds the GC handle of the failure message first (see SetHandleTarget).
        internal struct LanguageSupport {
#pragma warning disable CS0649 // set through pointers
            internal NativeHandle handle;
#pragma warning restore CS0649
        }

        internal sealed class ThisModule {
        }
    }

    // A GC handle, read and written through pointers.
    internal struct NativeHandle {
#pragma warning disable CS0649
        internal IntPtr handle;
#pragma warning restore CS0649
    }

    // Opaque: only pointers to it are used.
    internal struct _EXCEPTION_POINTERS {
    }

    internal enum __enative_startup_state {
        __uninitialized,
        __initializing,
        __initialized
    }

    /// <summary>
    /// Both reasons start at uint.MaxValue rather than zero until something assigns them.
    /// </summary>
    internal static uint __native_dllmain_reason = uint.MaxValue;
    internal static uint __native_vcclrit_reason = uint.MaxValue;
    internal static __enative_startup_state __native_startup_state;

    internal static bool DefaultDomainInitialized;
    internal static bool ModuleInitialized;
    internal static bool NativeInitialized;
    // Cleared by OnNativeExit through _cexit.
    internal static bool CrtStarted;
    internal static int DomainCount;
    // The process exit list: begin and end are encoded.
    internal static uint __exit_list_size_m;
    internal static delegate*<void>* __onexitbegin_m;
    internal static delegate*<void>* __onexitend_m;

    internal static bool IsDefaultDomain() {
        return AppDomain.CurrentDomain.IsDefaultAppDomain();
    }

    internal static void InitializeDefaultDomain() {
        DefaultDomainInitialized = true;
    }

    /// <summary>
    /// The support argument is not read; the call only records that the module and its native side
    /// are initialized.
    /// </summary>
    internal static void InitializeModule(CrtImplementationDetails.LanguageSupport* support) {
        ModuleInitialized = true;
        NativeInitialized = true;
    }

    /// <summary>
    /// Native exit handling runs before ModuleInitialized is cleared, so code it triggers still
    /// sees the module as initialized.
    /// </summary>
    internal static void UninitializeModule() {
        OnNativeExit(null);
        ModuleInitialized = false;
    }

    internal static void AllocateValueHandle(object value) {
        // The handle is stored as a raw pointer and keeps value reachable until FreeValueHandle
        // runs.
        ValueHandle = GCHandle.ToIntPtr(GCHandle.Alloc(value)).ToPointer();
    }

    internal static object GetValueHandleTarget() {
        // Returns null when no handle is held; otherwise returns the object the handle keeps.
        return ValueHandle == null ? null : GCHandle.FromIntPtr(new IntPtr(ValueHandle)).Target;
    }

    internal static void FreeValueHandle() {
        if (ValueHandle != null) {
            GCHandle.FromIntPtr(new IntPtr(ValueHandle)).Free();
            // Clearing the pointer makes a second call do nothing instead of freeing the handle
            // twice.
            ValueHandle = null;
        }
    }

    internal static void _app_exit_callback() {
        RunExitList(__onexitbegin_app_domain, __onexitend_app_domain);
    }

    internal static void _exit_callback() {
        RunExitList(__onexitbegin_m, __onexitend_m);
    }

    // Calls the functions of an exit list, last registered first.
    private static void RunExitList(delegate*<void>* begin, delegate*<void>* end) {
        // The check is on the pointer as stored, before decoding, so an unset list is skipped.
        if (begin == null) {
            return;
        }
        begin = (delegate*<void>*)_decode_pointer(begin);
        end = (delegate*<void>*)_decode_pointer(end);
        // The predecrement starts at the entry before end and stops after begin: with entries f0,
        // f1, f2 the calls are f2, f1, f0. Null entries are skipped.
        while (--end >= begin) {
            if (*end != null) {
                (*end)();
            }
        }
    }

    // DFTI configuration parameters and values (mkl_dfti.h).
    internal const int DFTI_CONJUGATE_EVEN_STORAGE = 10;
    internal const int DFTI_PLACEMENT = 11;
    internal const int DFTI_INPUT_STRIDES = 12;
    internal const int DFTI_OUTPUT_STRIDES = 13;
    internal const int DFTI_COMPLEX = 32;
    internal const int DFTI_REAL = 33;
    internal const int DFTI_DOUBLE = 36;
    internal const int DFTI_COMPLEX_COMPLEX = 39;
    internal const int DFTI_NOT_INPLACE = 44;

    // MKL_LONG is nint here (the stand-in in stubs/mkl is LP64). Only integers and pointers go through the variadic arguments.
    [DllImport("mkl_rt")]
    [SuppressUnmanagedCodeSecurity]
    public static extern int DftiCreateDescriptor(DFTI_DESCRIPTOR** descriptor, int precision, int domain, nint dimension, nint length);

    /// <summary>
    /// Overload for more than one dimension: lengths points to one length per dimension, as the 2D
    /// transform passes with dimension 2. The overload above takes a single length.
    /// </summary>
    [DllImport("mkl_rt")]
    [SuppressUnmanagedCodeSecurity]
    public static extern int DftiCreateDescriptor(DFTI_DESCRIPTOR** descriptor, int precision, int domain, nint dimension, nint* lengths);

    [DllImport("mkl_rt")]
    [SuppressUnmanagedCodeSecurity]
    public static extern int DftiSetValue(DFTI_DESCRIPTOR* descriptor, int parameter, int value);

    /// <summary>
    /// Overload for array-valued parameters such as the stride arrays, passed as a pointer to nint
    /// values.
    /// </summary>
    [DllImport("mkl_rt")]
    [SuppressUnmanagedCodeSecurity]
    public static extern int DftiSetValue(DFTI_DESCRIPTOR* descriptor, int parameter, nint* value);

    /// <summary>
    /// Input and output are separate buffers because the descriptors here use not-in-place
    /// placement; the int result is the DFTI status.
    /// </summary>
    [DllImport("mkl_rt")]
    [SuppressUnmanagedCodeSecurity]
    public static extern int DftiComputeForward(DFTI_DESCRIPTOR* descriptor, void* input, void* output);

    [DllImport("mkl_rt")]
    [SuppressUnmanagedCodeSecurity]
    public static extern int DftiComputeBackward(DFTI_DESCRIPTOR* descriptor, void* input, void* output);
}
