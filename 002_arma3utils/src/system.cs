/*
 * Reports whether a folder holds an Arma 3 install by checking for any one of three marker files
 * directly inside it. It also holds private status flags, each filled once from a helper that
 * returns false as written.
 */
using System;
using System.IO;

namespace arma3_utils
{
    static class system
    {
        public static Boolean bIsArma3InstallDir(String pathToInstallDir)
        {
            Boolean isValidArma3Dir = false;

            // Any one marker file is enough; subfolders are not searched.
            if (File.Exists(pathToInstallDir + "\\" + "arma3.exe") || File.Exists(pathToInstallDir + "\\" + "Arma3Int_DX11.exe") || File.Exists(pathToInstallDir + "\\" + "arma3.placeholder"))
            {
                isValidArma3Dir = true;
            }

            return isValidArma3Dir;
        }

        /// <summary>
        /// These flags are set once, when the class first initializes, and later calls to the
        /// helpers do not update them.
        /// </summary>
        private static Boolean canBeLaunched = bCanBeLaunched();

        private static Boolean IsArmaRunning = bIsArmaRunning();

        private static Boolean IsUpdating = bIsUpdating();

        private static Boolean WorkInProgress = bWorkInProgress();

        static public bool bIsArmaRunning()
        {
            return false;
        }

        static public bool bIsUpdating()
        {
            return false;
        }

        static public bool bWorkInProgress()
        {
            return false;
        }

        static public bool bCanBeLaunched()
        {
            return false;
        }
    }
}
