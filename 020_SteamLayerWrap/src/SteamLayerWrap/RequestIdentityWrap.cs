/*
 * Holds a 64-bit request identity that can be written into a native request-identity struct and
 * compared by value.
 */
using System.Runtime.InteropServices;

namespace SteamLayerWrap
{
    public class RequestIdentityWrap
    {
        ulong _id;
        public ulong ID { get { return _id; } set { _id = value; } }

        public RequestIdentityWrap() { }

        /// <summary>
        /// Writes the ID into the first eight bytes of the caller-supplied struct and returns that
        /// same pointer.
        /// </summary>
        public unsafe Steam.Query.RequestIdentity* GetNative(Steam.Query.RequestIdentity* d)
        {
            *(ulong*)d = _id;
            return d;
        }

        [return: MarshalAs(UnmanagedType.U1)]
        public override bool Equals(object o)
        {
            if (o == null)
                return false;

            if (GetType() != o.GetType())
                return false;

            return (this._id == (o as RequestIdentityWrap)._id) ? true : false;
        }

        public override int GetHashCode()
        {
            // In the default unchecked context the cast keeps only the low 32 bits, so ID
            // 0x100000005 hashes to 5. Equal IDs still hash equally.
            return (int)_id;
        }
    }
}
