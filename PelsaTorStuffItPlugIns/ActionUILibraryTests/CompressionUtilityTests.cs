/*
 * Drives three flows through the library's shared singletons: a full compression run into a zip
 * with a backup, the private log reader given a long log name, and sending archives by mail. Each
 * test sets the singleton properties it needs before acting. Windows raised during a call go to
 * the second delegate of TestHost.WithWindows, which here records the message text and closes the
 * window.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Ionic.Zip;
using PelsaTor.StuffItPlugIns.ActionUILibrary;
using Xunit;

namespace ActionUILibraryTests
{
    /// <summary>
    /// xUnit runs the tests of one collection one after another, so these tests and the entry point
    /// tests never touch the same singletons at once.
    /// </summary>
    [Collection("Library singletons")]
    public class CompressionUtilityTests
    {
        [Fact]
        public void RunPacksTheOpenDocumentsIntoAnArchiveAndBacksThemUp()
        {
            string folder = TestHost.NewFolder();
            string letter = Path.Combine(folder, "letter.doc");
            string report = Path.Combine(folder, "report.doc");
            File.WriteAllText(letter, "Dear reader");
            File.WriteAllText(report, "Figures");
            string destination = Directory.CreateDirectory(Path.Combine(folder, "out")).FullName;
            string backup = Path.Combine(folder, "backup");

            // Destroy comes before any use of Instance, so the run below does not reuse a utility
            // left over from an earlier test.
            CompressionUtility.Destroy();
            GlobalDS.Instance.ApplicationObject = TestHost.Word;
            TestHost.Word.Documents.Open(letter);
            TestHost.Word.Documents.Open(report);
            ChooseFilesFormData.Instance.AddOpenDocuments(new[] { letter, report });
            CompressionFormData data = CompressionFormData.Instance;
            data.Convert = false;
            data.ArchiveName = "documents";
            // Format index 1 with destination index 0 puts a zip file in BrowseString, which is
            // why the archive is expected as out/documents.zip.
            data.FormatIndex = 1;
            data.DestinationIndex = 0;
            data.BrowseString = destination;
            data.Encrypt = false;
            string logText = null;

            // The run is given the backup folder, and the assertions below show that it copies
            // both documents into one new subfolder of it; the message shown during the run holds
            // the log text.
            TestHost.WithWindows(() => CompressionUtility.Instance.Run(true, backup),
                window => { logText = TestHost.MessageText(window); window.Close(); });

            string archive = Path.Combine(destination, "documents.zip");
            Assert.Equal(new object[] { archive }, GlobalDS.Instance.TargetArchives.ToArray());
            using (ZipFile zip = ZipFile.Read(archive))
            {
                Assert.Equal(new[] { "letter.doc", "report.doc" }, zip.EntryFileNames.OrderBy(n => n));
            }
            Assert.Contains("documents.zip", logText);
            string stamped = Assert.Single(Directory.GetDirectories(backup));
            Assert.Equal(new[] { "letter.doc", "report.doc" }, Directory.GetFiles(stamped).Select(Path.GetFileName).OrderBy(n => n));
        }

        [Fact]
        public void TheHelpersLogIsShownWhateverTheLengthOfItsName()
        {
            string logName = "Archive_of_the_quarterly_reports_and_letters";
            // The log goes under the local application data folder with a .log suffix, while the
            // settings file names it without the suffix in [CmdLine] LogFile.
            string logs = Directory.CreateDirectory(Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData), "PelsaTor", "Logs")).FullName;
            File.WriteAllText(Path.Combine(logs, logName + ".log"), "Created archive reports.sitx");
            string ini = Path.GetTempFileName();
            File.WriteAllText(ini, "[CmdLine]\r\nLogFile=" + logName + "\r\n");
            string logText = null;

            // ReadLogFile is private, so reflection calls it on the instance with the settings
            // path and 0; the message must equal the log contents exactly.
            TestHost.WithWindows(() => typeof(CompressionUtility).GetMethod("ReadLogFile", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                    .Invoke(CompressionUtility.Instance, new object[] { ini, 0 }),
                window => { logText = TestHost.MessageText(window); window.Close(); });

            Assert.Equal("Created archive reports.sitx", logText);
        }

        [Fact]
        public void EmailSendReportsAMailThatFailedAndKeepsItsArchive()
        {
            string folder = TestHost.NewFolder();
            string archive = Path.Combine(folder, "documents.zip");
            File.WriteAllText(archive, "archive");
            SendToDestination.Destroy();
            CompressionFormData.Instance.DestinationIndex = 1;
            EmailFormData.Instance.KeepArchiveAfterSend = false;
            // An attachment that is gone: the mail client writes no message.
            GlobalDS.Instance.TargetArchives.Add(Path.Combine(folder, "gone.zip"));
            GlobalDS.Instance.TargetArchives.Add(archive);

            Assert.False(SendToDestination.Instance.Send());
            Assert.True(File.Exists(archive));

            // Once the missing attachment is removed the send succeeds, and because
            // KeepArchiveAfterSend is false the archive is deleted.
            GlobalDS.Instance.TargetArchives.RemoveAt(0);
            Assert.True(SendToDestination.Instance.Send());
            Assert.False(File.Exists(archive));
            // The singleton and the flag are reset so later tests in the collection do not inherit
            // this test's mail settings.
            SendToDestination.Destroy();
            EmailFormData.Instance.KeepArchiveAfterSend = true;
        }
    }
}
