/*
 * Levels for validation errors, from Info through Warning to Error.
 */
namespace Publisher
{
    public enum Severity
    {
        Info,
        Warning,
        Error,
    }
}
