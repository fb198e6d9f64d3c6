/*
 * Keeps per-user settings in an INI file held in a static field that Initialize sets, so
 * Initialize must run before any property is read or written. Initialize opens the named file,
 * telling IniFile whether it was missing, then merges the model file into it; each property reads
 * or writes one key of the Application section and defaults to false.
 */
using System;
using System.IO;
using GallaTor.Config;

namespace Lordaren.Progs.GestIpg.Common
{
    public sealed class LocalUserSettings
	{
        private const string MODEL_INI_FILENAME = "GestIpg.model.ini";
        private static IniFile iniFile;

        private LocalUserSettings()
        {
        }

		public static void Initialize(String iniFileName)
		{
            bool bExist = File.Exists(iniFileName);
            iniFile = new IniFile(iniFileName, !bExist);
            iniFile.MergeFile(MODEL_INI_FILENAME);
        }

        // Application
        public static bool PreProduction
        {
            get { return iniFile.GetBoolean("Application", "PreProd", false); }
            set { iniFile.SetBoolean("Application", "PreProd", value); }
        }

		public static bool DisableAutoUpdate
		{
			get { return iniFile.GetBoolean("Application", "DisableAutoUpdate", false); }
			set { iniFile.SetBoolean("Application", "DisableAutoUpdate", value); }
		}
	}
}
