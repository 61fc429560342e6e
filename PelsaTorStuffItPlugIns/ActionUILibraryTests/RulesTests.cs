using System.IO;
using PelsaTor.StuffItPlugIns.ActionUILibrary;
using PelsaTor.StuffItPlugIns.ActionUILibrary.Configuration;
using Xunit;

namespace ActionUILibraryTests
{
    [Collection("Library singletons")]
    public class RulesTests
    {
        private static CompressionFormData FreshFormData()
        {
            CompressionFormData.Destroy();
            CompressionFormData data = CompressionFormData.Instance;
            data.ArchiveName = "a";
            data.DestinationIndex = 0;
            data.BrowseString = Path.GetTempPath();
            data.Encrypt = false;
            return data;
        }

        [Fact]
        public void ValidateDataReportsEncryptionErrorsBeforeDestinationErrors()
        {
            CompressionFormData data = FreshFormData();
            Assert.Null(data.ValidateData());

            data.BrowseString = "/no/such/folder";
            Assert.Equal(ErrorID.InValidDestination, data.ValidateData().ErrID);
            data.DestinationIndex = 2;
            Assert.Null(data.ValidateData());

            data.Encrypt = true;
            data.Passowrd = "secret";
            data.Confirm = "";
            Assert.Equal(ErrorID.EnterValidPassword, data.ValidateData().ErrID);
            data.Confirm = "Secret";
            Assert.Equal(ErrorID.InValidPassword, data.ValidateData().ErrID);
            data.DestinationIndex = 0;
            Assert.Equal(ErrorID.InValidPassword, data.ValidateData().ErrID);
            data.Confirm = "secret";
            Assert.Equal(ErrorID.InValidDestination, data.ValidateData().ErrID);
        }

        [Fact]
        public void ArchiveNameAddsTheExtensionOfTheChosenFormat()
        {
            CompressionFormData data = FreshFormData();
            data.FormatIndex = 0;
            data.ArchiveName = "a";
            Assert.Equal("a.sitx", data.ArchiveName);
            data.ArchiveName = "a.SITX";
            Assert.Equal("a.SITX", data.ArchiveName);
            data.ArchiveName = "a.zip";
            Assert.Equal("a.zip.sitx", data.ArchiveName);
            data.FormatIndex = 1;
            Assert.Equal("a.zip", data.ArchiveName);
            data.ArchiveName = "";
            Assert.Equal("", data.ArchiveName);
            Assert.Equal(ErrorID.InValidDestination, data.ValidateData().ErrID);
        }

        [Fact]
        public void IsStringValidateTellsNullFromEmptyAndBlank()
        {
            Assert.Equal(ErrorID.IsNull, Validations.IsStringValidate(null).ErrID);
            Assert.Equal(ErrorID.IsEmptyString, Validations.IsStringValidate("").ErrID);
            Assert.Equal(ErrorID.IsEmptyString, Validations.IsStringValidate("   ").ErrID);
            Assert.Null(Validations.IsStringValidate("name"));
        }

        [Fact]
        public void SavedConfigurationIsReadBack()
        {
            CompressionFormData data = FreshFormData();
            data.ArchiveName = "kept";
            data.FormatIndex = 1;
            data.DestinationIndex = 1;
            data.Encrypt = true;
            data.Passowrd = "not stored";
            CompressionFormData.SaveConfiguration();

            CompressionConfig read = CompressionConfig.GetConfiguration();

            Assert.Equal("kept", read.archiveName);
            Assert.Equal(1, read.formatIndex);
            Assert.Equal(1, read.destinationIndex);
            Assert.True(read.encrypt);
            CompressionFormData.Destroy();
            Assert.Equal("", CompressionFormData.Instance.Passowrd);

            // A folder where the file should be: nothing can be written, and the caller is told.
            string file = Path.Combine(GlobalDS.Instance.ApplicationDataPath, ApplicationSettingsManager.CompressionFile);
            File.Delete(file);
            Directory.CreateDirectory(file);
            try
            {
                Assert.False(CompressionConfig.PutConfiguration(read));
            }
            finally
            {
                Directory.Delete(file);
            }
        }

        [Fact]
        public void ChooseFilesKeepsSelectionsAcrossOpenDocumentListsAndRemovesFromBoth()
        {
            ChooseFilesFormData.Destroy();
            ChooseFilesFormData files = ChooseFilesFormData.Instance;
            files.AddOpenDocuments(new[] { "/d/a.doc", "/d/b.doc" });
            files.AddOpenDocuments(new[] { "/d/b.doc", "/d/c.doc" });
            files.AddFile("/d/c.doc");

            Assert.Equal(new object[] { "/d/b.doc", "/d/c.doc" }, files.OpenDocuments.ToArray());
            Assert.Equal(new object[] { "/d/a.doc", "/d/b.doc", "/d/c.doc" }, files.SelectedFiles.ToArray());

            files.RemoveFile("/d/b.doc");
            files.RemoveFile("/d/none.doc");
            Assert.Equal(new object[] { "/d/c.doc" }, files.OpenDocuments.ToArray());
            Assert.Equal(new object[] { "/d/a.doc", "/d/c.doc" }, files.SelectedFiles.ToArray());
            ChooseFilesFormData.Destroy();
        }

        [Fact]
        public void ArchiveListIsReadFromTheLinesAfterArcNamesUpToABlankLine()
        {
            string ini = Path.GetTempFileName();
            File.WriteAllText(ini, "[Files]\nFile1=/d/a.doc\n[ArcNames]\nArchive1=/out/a.sitx\nArchive2=/out/b=c.zip\n\n[CmdLine]\nLogFile=x\n");
            CompressionUtility.Destroy();
            CompressionUtility utility = CompressionUtility.Instance;
            typeof(CompressionUtility).GetField("iniFileName", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).SetValue(utility, ini);

            typeof(CompressionUtility).GetMethod("GetAllTargetArchives", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(utility, null);

            Assert.Equal(new object[] { "/out/a.sitx", "/out/b=c.zip" }, GlobalDS.Instance.TargetArchives.ToArray());

            // Without the header the search ends at the end of the file, with no archives.
            File.WriteAllText(ini, "[Files]\nFile1=/d/a.doc\n");
            System.Threading.Tasks.Task read = System.Threading.Tasks.Task.Run(() =>
                typeof(CompressionUtility).GetMethod("GetAllTargetArchives", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(utility, null));
            Assert.True(read.Wait(5000));
            Assert.Empty(GlobalDS.Instance.TargetArchives);
        }
    }
}
