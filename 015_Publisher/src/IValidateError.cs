/*
 * One validation message paired with its severity level.
 */
namespace Publisher
{
    public interface IValidateError
    {
        string Message { get; }
        Severity Severity { get; }
    }
}
