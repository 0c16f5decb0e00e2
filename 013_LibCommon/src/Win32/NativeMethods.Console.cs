namespace Microsoft.OneCode.Utilities {
    /// <summary>
    /// The console calls of kernel32. A process here keeps the standard output it was started with, which is its
    /// console: AllocConsole and FreeConsole have nothing to attach or detach and report success.
    /// </summary>
    public static partial class NativeMethods {
        public static bool AllocConsole() => true;

        public static bool FreeConsole() => true;
    }
}
