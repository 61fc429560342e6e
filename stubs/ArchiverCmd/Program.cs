// Stand-in for the archiver's command-line tool. It cannot write the real StuffIt X format: an
// archive named .sitx is a zip container under that name, written with DotNetZip.
//   ArchiverCmd -s "<ini>"                  packs the files that the settings file lists
//   ArchiverCmd -x "<archive>" "<folder>"   expands an archive into a folder
// Both write what they did into a log under LocalApplicationData/PelsaTor/Logs; -s names that
// log as [CmdLine] LogFile in the settings file and lists its archives under [ArcNames]. The exit
// code is 0 on success and 1 on failure.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using Ionic.Zip;

namespace ArchiverCmd
{
    public static class Program
    {
        [STAThread]
        public static int Main(string[] args)
        {
            string logName = "Archive_" + DateTime.Now.ToString("yyyyMMdd_HHmmss_fff");
            StringBuilder log = new StringBuilder();
            int exitCode = 0;
            try
            {
                if (args.Length == 2 && args[0] == "-s")
                    Pack(args[1], logName, log);
                else if (args.Length == 3 && args[0] == "-x")
                    Expand(args[1], args[2], log);
                else
                    throw new ArgumentException("Usage: ArchiverCmd -s <ini> | -x <archive> <folder>");
            }
            catch (Exception e)
            {
                log.AppendLine("Failed: " + e.Message);
                exitCode = 1;
            }
            string logFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), Path.Combine("PelsaTor", "Logs"));
            Directory.CreateDirectory(logFolder);
            File.WriteAllText(Path.Combine(logFolder, logName + ".log"), log.ToString());
            if (args.Length == 2 && args[0] == "-s" && File.Exists(args[1]))
                File.AppendAllText(args[1], string.Format("\r\n[CmdLine]\r\nLogFile={0}\r\n", logName));
            return exitCode;
        }

        private static void Pack(string iniFile, string logName, StringBuilder log)
        {
            Dictionary<string, string> ini = ReadIni(iniFile);
            List<string> files = new List<string>();
            int count = int.Parse(Value(ini, "Files", "Count", "0"));
            for (int i = 1; i <= count; i++)
                files.Add(Value(ini, "Files", "File" + i, ""));
            if (files.Count == 0)
                throw new InvalidOperationException("No files to compress.");

            string extension = Value(ini, "ArchiveInfo", "Format", "0") == "1" ? ".sitx" : ".zip";
            string archive = Value(ini, "ArchiveInfo", "Name", "");
            // A folder as the name: the archive is named after the first file.
            if (archive.Length == 0 || Directory.Exists(archive))
                archive = Path.Combine(archive.Length == 0 ? Value(ini, "AppOptions", "DefaultCompressFolder", "") : archive,
                    Path.GetFileNameWithoutExtension(files[0]) + extension);
            string password = Value(ini, "ArchiveInfo", "Encrypt", "0") == "1" ? Value(ini, "ArchiveInfo", "Password", "") : null;

            WriteArchive(files, archive, password);
            log.AppendLine("Created archive " + archive + (password != null ? " (encrypted)" : ""));
            foreach (string file in files)
                log.AppendLine("  added " + Path.GetFileName(file));
            File.AppendAllText(iniFile, string.Format("\r\n[ArcNames]\r\nArchive1={0}\r\n", archive));
        }

        /// <summary>
        /// Packs files, and the contents of folders, into a zip container at destination,
        /// encrypted with AES-256 when a password is given.
        /// </summary>
        public static void WriteArchive(IEnumerable<string> sources, string destination, string password)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(destination)));
            using (ZipFile zip = new ZipFile())
            {
                if (!string.IsNullOrEmpty(password))
                {
                    zip.Password = password;
                    zip.Encryption = EncryptionAlgorithm.WinZipAes256;
                }
                foreach (string source in sources)
                {
                    if (Directory.Exists(source))
                        zip.AddDirectory(source, "");
                    else
                        zip.AddFile(source, "");
                }
                zip.Save(destination);
            }
        }

        private static void Expand(string archive, string folder, StringBuilder log)
        {
            string password = null;
            using (ZipFile zip = ZipFile.Read(archive))
            {
                foreach (ZipEntry entry in zip)
                {
                    if (entry.UsesEncryption && password == null)
                    {
                        password = PasswordPrompt.Ask(Path.GetFileName(archive));
                        if (password == null)
                            throw new OperationCanceledException("No password given for " + archive);
                    }
                    entry.ExtractWithPassword(folder, ExtractExistingFileAction.OverwriteSilently, password);
                    log.AppendLine("Expanded " + entry.FileName);
                }
            }
        }

        private static Dictionary<string, string> ReadIni(string iniFile)
        {
            Dictionary<string, string> values = new Dictionary<string, string>();
            string section = "";
            foreach (string raw in File.ReadAllLines(iniFile))
            {
                string line = raw.Trim();
                if (line.StartsWith("[") && line.EndsWith("]"))
                    section = line.Substring(1, line.Length - 2);
                else if (line.Contains("="))
                    values[section + "/" + line.Substring(0, line.IndexOf('='))] = line.Substring(line.IndexOf('=') + 1);
            }
            return values;
        }

        private static string Value(Dictionary<string, string> ini, string section, string key, string fallback)
        {
            string value;
            return ini.TryGetValue(section + "/" + key, out value) ? value : fallback;
        }
    }
}
