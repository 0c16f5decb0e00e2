/*
 * Makes Parse check, through a new DirectoryExistsValidator, that a string property names an
 * existing directory.
 */
namespace PublisherCmd.CLFx
{
    public class DirectoryExistsAttribute : ValidationAttribute
    {
        public override IValidator CreateValidator()
        {
            return new DirectoryExistsValidator();
        }
    }
}
