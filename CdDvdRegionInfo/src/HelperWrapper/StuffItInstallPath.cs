using System;
using System.IO;
using Microsoft.Win32;

namespace HelperWrapper
{
	/// <summary>
	/// Where the plug-ins and the archiver's command-line tool are installed, as the installer
	/// records it for the current user.
	/// </summary>
	public class StuffItInstallPath
	{
		private const String OptionsKey = @"Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options";

		/// <summary>
		/// The install folder, or null when the installer's value is missing.
		/// </summary>
		public static String InstallPath()
		{
			using (RegistryKey key = Registry.CurrentUser.OpenSubKey(OptionsKey))
			{
				return key == null ? null : key.GetValue("Install Path") as String;
			}
		}

		/// <summary>
		/// The folder of the localized message files, Resources under the install folder.
		/// </summary>
		public static String ResourcesPath()
		{
			return Path.Combine(InstallPath(), "Resources");
		}
	}
}
