/*
 * Build-step identifiers numbered 0 to 2; PackTask stores FileBank's value as its TaskId.
 */
using Utils;

namespace AddonBuilder.Tasks
{
    internal enum TaskIds
        {
            CfgConvert,
            Binarize,
            FileBank
        }
}
