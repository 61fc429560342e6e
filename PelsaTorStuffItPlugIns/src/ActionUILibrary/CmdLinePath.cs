using System.IO;
using HelperWrapper;

namespace PelsaTorData
{
    /// <summary>
    /// Where the archiver's command-line tool is installed.
    /// </summary>
    internal class CmdLinePath
    {
        public const string CmdLineFileName = "ArchiverCmd.exe";

        /// <summary>
        /// The full path of the command-line tool in the install folder.
        /// </summary>
        public static string GetCmdLinePath()
        {
            return Path.Combine(StuffItInstallPath.InstallPath(), CmdLineFileName);
        }
    }
}
