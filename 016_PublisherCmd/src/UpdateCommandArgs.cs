/*
 * Options of the update verb: id and path are always required, and path must be an existing
 * folder. At least one of changeNote and changeNoteFile must be given, and a given changeNoteFile
 * must exist.
 */
using PublisherCmd.CLFx;

namespace PublisherCmd
{
    class UpdateCommandArgs
    {
        private const string ParamGroupChangeNotes = "ChangeNote";
        
        [PublisherCmd.CLFx.Required]
        [Parameter("id")]
        public ulong Id { get; set; }

        [Required("ChangeNote")]
        [Parameter("changeNote")]
        public string ChangeNote { get; set; }

        [Required("ChangeNote")]
        [Parameter("changeNoteFile")]
        [FileExists]
        public string ChangeFile { get; set; }

        [Parameter("path")]
        [Required]
        [DirectoryExists]
        public string Path { get; set; }
        
    }
}
