/*
 * Declares an eight-byte native callback argument struct whose copy operation delegates to
 * Module1.CopyGameJoinRequestedArgs, destination first and source second.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SteamLayer.Callback
{
	[StructLayout(LayoutKind.Sequential, Size = 8), NativeCppClass]
	internal struct GameJoinRequestedArgs
	{
		public static unsafe void CopyFrom(GameJoinRequestedArgs* destination, GameJoinRequestedArgs* source) {
			Module1.CopyGameJoinRequestedArgs(destination, source);
		}
	}
}
