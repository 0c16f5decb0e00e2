namespace Utils
{
    /// <summary>
    /// File names shared by the packing tools: the config an addon folder holds and the binary form
    /// CfgConvert writes beside it.
    /// </summary>
    public static class SharedConstants
    {
        public const string PboConfigFilename = "config.cpp";

        public const string PboBinarizedConfigFilename = "config.bin";
    }
}
