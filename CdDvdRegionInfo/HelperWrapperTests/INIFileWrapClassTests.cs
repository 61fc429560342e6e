/*
 * Saves a settings object with a few archive keys, an FTP profile and 300 paths, then reads the
 * file back to check the sections, the flag encoding and the file list; a second test hashes a
 * small file.
 */
using System.IO;
using HelperWrapper;
using Xunit;

namespace HelperWrapperTests
{
    public class INIFileWrapClassTests
    {
        [Fact]
        public void SaveINIFileWritesTheSettingsAndEveryAddedPathInOrder()
        {
            string iniPath = Path.GetTempFileName();
            INIFileWrapClass ini = new INIFileWrapClass(iniPath);
            ini.ArchiveInfoName = "/tmp/out/docs.sitx";
            ini.ArchiveInfoEncrypt = true;
            ini.ArchiveInfoPassword = "secret";
            ini.ArchiveInfoFormat = 1;
            ini.FTPProfile = new FTPProfileWrapClass(2);
            // 300 paths go past the first 256-slot capacity, so AddFile must grow the array and
            // keep the earlier entries.
            for (int i = 1; i <= 300; i++)
            {
                ini.AddFile("/docs/file" + i + ".doc");
            }

            ini.SaveINIFile();

            string[] lines = File.ReadAllLines(iniPath);
            string text = File.ReadAllText(iniPath);
            // Dropping \r keeps the check independent of the line ending; Encrypt shows as 1
            // because WriteKey writes bools as 1 or 0.
            Assert.Contains("[ArchiveInfo]\nName=/tmp/out/docs.sitx\nEncrypt=1\nPassword=secret\nFormat=1\n", text.Replace("\r", ""));
            Assert.Contains("FTPProfile=2", lines);
            int files = System.Array.IndexOf(lines, "[Files]");
            Assert.Equal("Count=300", lines[files + 1]);
            for (int i = 1; i <= 300; i++)
            {
                Assert.Equal("File" + i + "=/docs/file" + i + ".doc", lines[files + 1 + i]);
            }
            // The header, the Count line and 300 File lines end at index files + 301, so nothing
            // may follow [Files].
            Assert.Equal(files + 302, lines.Length);
        }

        [Fact]
        public void CreateMD5FileFromGivesTheDigestOfTheFileBytes()
        {
            string path = Path.GetTempFileName();
            File.WriteAllText(path, "abc");

            Assert.Equal("900150983cd24fb0d6963f7d28e17f72", MD5FileClass.CreateMD5FileFrom(path));
        }
    }
}
