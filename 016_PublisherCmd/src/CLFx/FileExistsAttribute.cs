/*
 * Makes Parse check, through a new FileExistsValidator, that a string property names an existing
 * file.
 */
namespace PublisherCmd.CLFx
{
    public class FileExistsAttribute : ValidationAttribute
    {
        public override IValidator CreateValidator()
        {
            return new FileExistsValidator();
        }
    }
}
