/*
 * Wraps a four-byte native handle: releasing it passes a nonzero value to
 * Module1.ReleaseNativeHandle, then zeroes the handle.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

[StructLayout(LayoutKind.Sequential, Size = 4), NativeCppClass]
public struct NativeHandle
{
	public static unsafe void ReleaseHandle(NativeHandle* handle)
	{
		uint value = *(uint*)handle;
		if (value != 0u)
		{
			Module1.ReleaseNativeHandle(value);
			*(int*)handle = 0;
		}
	}
}
