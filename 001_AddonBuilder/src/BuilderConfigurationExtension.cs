/*
 * Gives the signature file extension for the configured key, so "C:\keys\mykey.biprivatekey" gives
 * ".mykey.bisign". It throws when no signature file is set.
 */
using System;

namespace AddonBuilder
{
    internal static class BuilderConfigurationExtension
    {
        public static string GetSignFileExtension(this BuilderConfiguration cfg)
        {
            if (string.IsNullOrEmpty(cfg.SignatureFile))
            {
                throw new ArgumentException("Configuration is not using a signature file. Cannot resolve final signed filename extension", "BuilderConfiguration.SignatureFile");
            }
            return "." + System.IO.Path.GetFileNameWithoutExtension(cfg.SignatureFile) + ".bisign";
        }
    }
}
