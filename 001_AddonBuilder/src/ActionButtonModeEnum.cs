namespace AddonBuilder
{
    /// <summary>
    /// "Execute" button mode.
    /// </summary>
    public enum ActionButtonModeEnum
    {
        /// <summary>
        /// Pack is the default value of the enum.
        /// </summary>
        Pack = 0,
        Cancel = 1
    }
}
