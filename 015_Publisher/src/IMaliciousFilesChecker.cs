/*
 * Contract for checking the files under a path for malicious content; the path argument is marked
 * NotNull.
 */
using Utils;

namespace Publisher
{
    public interface IMaliciousFilesChecker
    {
        bool CheckForMaliciousFiles([NotNull] string path);
    }
}
