namespace Launcher.Themes
{
    /// <summary>The kinds of window Generic.Initialize styles.</summary>
    public enum FormType
    {
        Form,
        DialogBox,
        SplashScreen
    }
}
