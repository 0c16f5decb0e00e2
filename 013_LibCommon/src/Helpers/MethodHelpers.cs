using System.Diagnostics;
using System.Runtime.CompilerServices;

namespace LibCommon.Helpers
{
    public static class MethodHelpers
    {
        /// <summary>"Class.Method" of the caller, for log lines.</summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string GetCurrentMethod()
        {
            var method = new StackFrame(1).GetMethod();
            return $"{method?.DeclaringType?.Name}.{method?.Name}";
        }
    }
}
