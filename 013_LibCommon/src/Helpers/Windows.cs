using System.Security.Principal;

namespace LibCommon.Helpers {
    public static partial class Windows {
        /// <summary>True when the process runs with the administrators' rights (root under Mono).</summary>
        public static bool IsProcessElevated() {
            using (var identity = WindowsIdentity.GetCurrent()) {
                return new WindowsPrincipal(identity).IsInRole(WindowsBuiltInRole.Administrator);
            }
        }

        /// <summary>True when the user is a member of the administrators.</summary>
        public static bool IsRunAsAdmin() {
            return IsProcessElevated();
        }
    }
}
