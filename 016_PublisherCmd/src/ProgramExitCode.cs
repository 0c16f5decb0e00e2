namespace PublisherCmd
{
    /// <summary>
    /// Exit codes of the terminal errors; they stay clear of the fixed codes that Program uses
    /// (0, 1, 2, 16 to 19, 100, 512 and up).
    /// </summary>
    enum ProgramExitCode
    {
        FatalError = 3,
        EmptyChangeNote = 4,
        ChangeNoteFileUnableToAccess = 5,
        DetailRequestFailed = 6,
        ModTagNotFound = 7,
    }
}
