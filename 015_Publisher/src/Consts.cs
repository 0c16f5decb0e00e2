/*
 * Length limits: 8000 for description and change notes, 128 for a title.
 */
namespace Publisher
{
    public static class Consts
    {
        public const int MaximumDescriptionLengthInBytes = 8000;
        public const int MaximumChangeNotesLengthInBytes = 8000;
        public const int MaximumTitleLengthInBytes = 128;
    }
}
