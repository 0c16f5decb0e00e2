/*
 * Options valid with any verb; each flag becomes true when given bare, as "/nologo", or takes an
 * explicit value such as "/nologo:false".
 */
using PublisherCmd.CLFx;

namespace PublisherCmd
{
    internal class GlobalArgs
    {
        [Parameter("nologo")]
        public bool NoLogo { get; set; }

        [Parameter("nosummary")]
        public bool NoSummary { get; set; }
    }
}
