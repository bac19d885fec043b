/* Stand-in for the DFTI calls of Intel MKL (mkl_dfti.h), which Extreme.Mathematics.SignalProcessing
   calls through P/Invoke as "mkl_rt". MKL is not in Debian's main archive and not built
   for Arm, so these six calls hand the work on to FFTW3. Only what it uses is here:
   double precision, out-of-place, complex-complex storage for real transforms, explicit
   strides; no scale factors (the provider applies 1/N itself). */
#include <stdarg.h>
#include <stdlib.h>
#include <fftw3.h>

typedef long MKL_LONG;

enum { DFTI_INPUT_STRIDES = 12, DFTI_OUTPUT_STRIDES = 13 };
enum { DFTI_REAL = 33 };

#define MAX_RANK 7

typedef struct DFTI_DESCRIPTOR {
    int real;
    int rank;
    MKL_LONG lengths[MAX_RANK];
    MKL_LONG in[MAX_RANK + 1], out[MAX_RANK + 1]; /* offset, then one stride a dimension */
} DFTI_DESCRIPTOR;

MKL_LONG DftiCreateDescriptor(DFTI_DESCRIPTOR **handle, int precision, int domain, MKL_LONG rank, ...) {
    DFTI_DESCRIPTOR *d = calloc(1, sizeof *d);
    va_list ap;
    va_start(ap, rank);
    if (rank == 1) {
        d->lengths[0] = va_arg(ap, MKL_LONG);
    } else {
        MKL_LONG *lengths = va_arg(ap, MKL_LONG *);
        for (int i = 0; i < rank; i++) d->lengths[i] = lengths[i];
    }
    va_end(ap);
    d->real = domain == DFTI_REAL;
    d->rank = (int)rank;
    /* default: contiguous, row-major */
    MKL_LONG stride = 1;
    for (int i = d->rank - 1; i >= 0; i--) {
        d->in[i + 1] = d->out[i + 1] = stride;
        stride *= d->lengths[i];
    }
    *handle = d;
    return 0;
}

MKL_LONG DftiSetValue(DFTI_DESCRIPTOR *d, int parameter, ...) {
    va_list ap;
    va_start(ap, parameter);
    if (parameter == DFTI_INPUT_STRIDES || parameter == DFTI_OUTPUT_STRIDES) {
        MKL_LONG *strides = va_arg(ap, MKL_LONG *);
        MKL_LONG *to = parameter == DFTI_INPUT_STRIDES ? d->in : d->out;
        for (int i = 0; i <= d->rank; i++) to[i] = strides[i];
    }
    /* other settings (placement, storage) are the only ones the provider uses: nothing to keep */
    va_end(ap);
    return 0;
}

MKL_LONG DftiCommitDescriptor(DFTI_DESCRIPTOR *d) {
    return 0;
}

MKL_LONG DftiFreeDescriptor(DFTI_DESCRIPTOR **handle) {
    free(*handle);
    *handle = NULL;
    return 0;
}

static MKL_LONG compute(DFTI_DESCRIPTOR *d, int sign, void *x, void *y) {
    fftw_iodim dims[MAX_RANK];
    for (int i = 0; i < d->rank; i++) {
        dims[i].n = (int)d->lengths[i];
        dims[i].is = (int)d->in[i + 1];
        dims[i].os = (int)d->out[i + 1];
    }
    fftw_plan plan;
    if (!d->real) {
        plan = fftw_plan_guru_dft(d->rank, dims, 0, NULL, (fftw_complex *)x + d->in[0],
            (fftw_complex *)y + d->out[0], sign, FFTW_ESTIMATE);
    } else if (sign == FFTW_FORWARD) {
        plan = fftw_plan_guru_dft_r2c(d->rank, dims, 0, NULL, (double *)x + d->in[0],
            (fftw_complex *)y + d->out[0], FFTW_ESTIMATE);
    } else {
        plan = fftw_plan_guru_dft_c2r(d->rank, dims, 0, NULL, (fftw_complex *)x + d->in[0],
            (double *)y + d->out[0], FFTW_ESTIMATE);
    }
    if (plan == NULL) return 1;
    fftw_execute(plan);
    fftw_destroy_plan(plan);
    return 0;
}

MKL_LONG DftiComputeForward(DFTI_DESCRIPTOR *d, void *x, ...) {
    va_list ap;
    va_start(ap, x);
    void *y = va_arg(ap, void *);
    va_end(ap);
    return compute(d, FFTW_FORWARD, x, y);
}

MKL_LONG DftiComputeBackward(DFTI_DESCRIPTOR *d, void *x, ...) {
    va_list ap;
    va_start(ap, x);
    void *y = va_arg(ap, void *);
    va_end(ap);
    return compute(d, FFTW_BACKWARD, x, y);
}
