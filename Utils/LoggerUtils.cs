using System.Diagnostics;
using System.Runtime.CompilerServices;
using log4net;

namespace Utils
{
    public static class LoggerUtils
    {
        /// <summary>
        /// A logger named after the class whose static field or method calls this.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static ILog CreateForCurrentClass()
        {
            return LogManager.GetLogger(new StackFrame(1, false).GetMethod().DeclaringType);
        }
    }
}
