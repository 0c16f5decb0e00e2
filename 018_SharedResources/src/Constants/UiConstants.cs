namespace SharedResources.Constants
{
    /// <summary>
    /// The namespace of shared constants that 014 imports (SignatureCheckResultViewModels.cs); no
    /// member of it is called yet.
    /// </summary>
    public static class UiConstants
    {
    }
}
