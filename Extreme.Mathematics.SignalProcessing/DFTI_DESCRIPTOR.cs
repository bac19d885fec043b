// The DFTI descriptor: opaque, only pointers to it are used.
internal struct DFTI_DESCRIPTOR {
}
