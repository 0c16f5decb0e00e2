/*
 * Native-layout 4-byte structs, each with a static release routine. Every routine hands the given
 * pointer to the matching NativeMethods destroy call: DestroyBuffer, DestroyString or DestroyIds.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

[NativeCppClass, StructLayout(LayoutKind.Sequential, Size=4)]
internal struct NativeBufferReleaser
{
    [SpecialName]
    public static unsafe void ReleaseBuffer(NativeBufferReleaser* buffer)
    {
        NativeMethods.DestroyBuffer(buffer);
        return;
    }
}

[NativeCppClass, StructLayout(LayoutKind.Sequential, Size=4)]
internal struct NativeStringReleaser
{
    [SpecialName]
    public static unsafe void ReleaseString(NativeStringReleaser* value)
    {
        NativeMethods.DestroyString(value);
        return;
    }
}

/// <summary>
/// Unlike the other two releasers here, this one is public. It is the type passed to
/// WorkshopIdsRecievedDelegate in SteamAPIWrap.
/// </summary>
[NativeCppClass, StructLayout(LayoutKind.Sequential, Size=4)]
public struct NativeIdsReleaser
{
    [SpecialName]
    public static unsafe void ReleaseIds(NativeIdsReleaser* ids)
    {
        NativeMethods.DestroyIds(ids);
        return;
    }
}
