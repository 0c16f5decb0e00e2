namespace SharedResources
{
    /// <summary>
    /// The standard captions of the message box buttons.
    /// </summary>
    internal static class Strings
    {
        public static string Button_OK => "OK";
        public static string Button_Cancel => "Cancel";
        public static string Button_Yes => "Yes";
        public static string Button_No => "No";
    }
}
