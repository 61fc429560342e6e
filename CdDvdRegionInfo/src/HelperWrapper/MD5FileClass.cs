using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace HelperWrapper
{
	/// <summary>
	/// Builds the checksum text that is sent beside an archive.
	/// </summary>
	public class MD5FileClass
	{
		/// <summary>
		/// Returns the MD5 of the file's bytes as 32 lowercase hexadecimal digits.
		/// </summary>
		public static String CreateMD5FileFrom(String path)
		{
			using (MD5 md5 = MD5.Create())
			using (FileStream stream = File.OpenRead(path))
			{
				StringBuilder hex = new StringBuilder();
				foreach (byte b in md5.ComputeHash(stream))
				{
					hex.Append(b.ToString("x2"));
				}
				return hex.ToString();
			}
		}
	}
}
