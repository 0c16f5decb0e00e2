/*
 * Builds a managed copy of a native UGC install record: the path is converted with CharToString
 * and the 64-bit size is assigned directly.
 */
using System;

namespace SteamLayerWrap
{
    public class UGCInstallInfoWrap
    {
        private String _installPath;
        private UInt64 _sizeOnDisk;

		public unsafe UGCInstallInfoWrap(Steam.Query.UGCInstallInfo* native)
		{
			// native is dereferenced without a check, so it must be non-null.
			this.InstallPath = UtilsCLI.Helpers.CharToString((NativeHandle*)native->InstallPath);
			this.SizeOnDisk = native->SizeOnDisk;
		}

        public String InstallPath
        {
            get { return this._installPath; }
            set { this._installPath = value; }
        }

        public UInt64 SizeOnDisk
        {
            get { return this._sizeOnDisk; }
            set { this._sizeOnDisk = value; }
        }
    }
}
