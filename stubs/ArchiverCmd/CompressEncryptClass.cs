// Stand-in for the archiver's engine wrapper (StuffItWrapper.CompressEncryptClass): packs a file,
// or the contents of a folder given with a trailing separator, into a zip container named .zip or
// .sitx, encrypted with a password for Encrypt. It cannot write the real StuffIt X format.
using System.IO;

namespace StuffItWrapper
{
    public class CompressEncryptClass
    {
        private readonly string source;
        private readonly string destination;
        private readonly string password;

        public CompressEncryptClass(string source, string destination, string mode, string password)
        {
            this.source = Native(source).TrimEnd(Path.DirectorySeparatorChar);
            this.destination = Native(destination);
            this.password = password;
        }

        /// <summary>
        /// Packs the source without encryption; returns the archive's path.
        /// </summary>
        public string Compress()
        {
            ArchiverCmd.Program.WriteArchive(new[] { source }, destination, null);
            return destination;
        }

        /// <summary>
        /// Packs the source encrypted with the password given, or asked for when none was;
        /// returns the archive's path, or an empty string when the user cancels the prompt.
        /// </summary>
        public string Encrypt()
        {
            string key = string.IsNullOrEmpty(password) ? ArchiverCmd.PasswordPrompt.Ask(Path.GetFileName(destination)) : password;
            if (string.IsNullOrEmpty(key))
                return string.Empty;
            ArchiverCmd.Program.WriteArchive(new[] { source }, destination, key);
            return destination;
        }

        private static string Native(string path)
        {
            return path.Replace('\\', Path.DirectorySeparatorChar);
        }
    }
}
