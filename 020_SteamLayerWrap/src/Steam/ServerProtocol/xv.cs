/*
 * Small fixed-size structs that mirror native layouts, each with a static release routine that
 * takes a pointer to the struct. Most of them forward the pointer to a matching NativeMethods
 * destroy call. ServerModInfo instead frees only the native pointer kept inside it.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

[NativeCppClass, StructLayout(LayoutKind.Sequential, Size=4)]
internal struct NativeGenericReleaser
{
    [SpecialName]
    public static unsafe void ReleaseGeneric(NativeGenericReleaser* value)
    {
        NativeMethods.DestroyGeneric(value);
        return;
    }
}

namespace Steam.ServerProtocol
{
    [NativeCppClass, StructLayout(LayoutKind.Sequential, Size=0x18)]
    public struct ServerModInfo
    {
        [SpecialName]
        public static unsafe void ReleaseModInfo(ServerModInfo* info)
        {
            // The released pointer sits at byte offset 0x10 of the 0x18-byte struct and is read as
            // a 4-byte value, so the slot covers bytes 16 to 19.
            NativeHandle* handle = (NativeHandle*) (((byte*) info) + 0x10);
            uint pointer = (uint) (*((int*) handle));
            // A zero slot means nothing is owned. After deletion the slot is zeroed, so a second
            // call on the same struct finds 0 and does nothing.
            if (pointer != 0)
            {
                NativeMethods.DeleteNative(pointer);
                *((int*) handle) = 0;
            }
            return;
        }
    }
}

[NativeCppClass, StructLayout(LayoutKind.Sequential, Size=4)]
internal struct ContentListReleaser
{
    [SpecialName]
    public static unsafe void ReleaseContentList(ContentListReleaser* list)
    {
        NativeMethods.DestroyContentList(list);
        return;
    }
}

[NativeCppClass, StructLayout(LayoutKind.Sequential, Size=4)]
internal struct PublishedFailedReleaser
{
    [SpecialName]
    public static unsafe void ReleasePublishedFailed(PublishedFailedReleaser* failed)
    {
        NativeMethods.DestroyPublishedFailed(failed);
        return;
    }
}
