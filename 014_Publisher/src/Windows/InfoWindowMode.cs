namespace Publisher.Windows
{
    /// <summary>
    /// The tab InfoWindow opens on.
    /// </summary>
    public enum InfoWindowMode
    {
        Info,
        Links,
    }
}
