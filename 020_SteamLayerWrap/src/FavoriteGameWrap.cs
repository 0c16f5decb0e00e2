/*
 * Holds a favorite-server record as plain public fields, and defines a four-byte native struct
 * whose release call hands its pointer to Module1.ReleaseNativeResource.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

public class FavoriteGameWrap
{
	public uint IpAddress;
	public ushort pnConnPort;
	public ushort pnQueryPort;
	public uint punFlags;
	public uint pRTime32LastPlayedOnServer;
}

[StructLayout(LayoutKind.Sequential, Size=4), NativeCppClass]
public struct NativeResource {
	public static unsafe void ReleaseNative(NativeResource* resource) {
		Module1.ReleaseNativeResource(resource);
	}
}
