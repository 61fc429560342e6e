using System;

namespace HelperWrapper
{
	/// <summary>
	/// The FTP upload profile that the settings file hands to the command-line tool, chosen by its
	/// number among the saved profiles.
	/// </summary>
	public class FTPProfileWrapClass
	{
		private readonly int _profileIndex;

		public FTPProfileWrapClass(int profileIndex)
		{
			_profileIndex = profileIndex;
		}

		/// <summary>
		/// The profile number, as SaveINIFile writes it.
		/// </summary>
		public override String ToString()
		{
			return _profileIndex.ToString();
		}
	}
}
