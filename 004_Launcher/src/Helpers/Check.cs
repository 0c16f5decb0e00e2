/*
 * Declares an internal class Check that implements ICheck and has no members of its own.
 */
using LibCommon.Extension_methods;
using LibCommon.FormModels;
using LibCommon.Helpers;
using static LibCommon.Logger;

namespace Launcher.Helpers
{
    internal class Check : ICheck
    {
    }
}
