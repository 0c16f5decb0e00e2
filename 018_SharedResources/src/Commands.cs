namespace SharedResources
{
    /// <summary>
    /// The shared commands that 014 names through an alias (SignatureCheckResultViewModels.cs); no
    /// member of it is called yet.
    /// </summary>
    public static class Commands
    {
    }
}
