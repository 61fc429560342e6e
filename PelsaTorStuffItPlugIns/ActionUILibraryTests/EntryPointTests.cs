/*
 * Calls the library's public entry points with an Office application from TestHost and answers
 * their dialogs by filling in controls and clicking buttons. One test saves the open documents as
 * a zip. Another hits a password mismatch and then cancels. The last picks a .sitx archive in the
 * open dialog and checks that its document is opened in the application.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Ionic.Zip;
using OfficeStandIn;
using PelsaTor.StuffItPlugIns.ActionUILibrary;
using PelsaTor.StuffItPlugIns.ActionUILibrary.Forms;
using Xunit;

namespace ActionUILibraryTests
{
    [Collection("Library singletons")]
    public class EntryPointTests
    {
        [Fact]
        public void SaveAsCompressedFileArchivesTheOpenDocumentsAsTheDialogSays()
        {
            string folder = TestHost.NewFolder();
            File.WriteAllText(Path.Combine(folder, "plan.doc"), "Plan");
            OfficeApplication word = TestHost.NewWord();
            word.Documents.Open(Path.Combine(folder, "plan.doc"));
            // This document has no file behind it; the archive check below shows that it is stored
            // as 1.doc next to plan.doc.
            word.Documents.Add("Unsaved notes");

            // Only the save dialog is filled in and confirmed; any other window that appears is
            // closed so the call can return.
            bool result = TestHost.WithWindows(() => EntryPoint.SaveAsCompressedFile(word, false, null), window =>
            {
                SaveAsCompressedForm form = window as SaveAsCompressedForm;
                if (form != null)
                {
                    form.archiveNameTextBox.Text = "bundle";
                    form.formatComboBox.SelectedIndex = 1;
                    form.destinationComboBox.SelectedIndex = 0;
                    form.folderTextBox.Text = folder;
                    form.encryptCheckBox.Checked = false;
                    form.okButton.PerformClick();
                }
                else
                {
                    window.Close();
                }
            });

            Assert.True(result);
            using (ZipFile zip = ZipFile.Read(Path.Combine(folder, "bundle.zip")))
            {
                Assert.Equal(new[] { "1.doc", "plan.doc" }, zip.EntryFileNames.OrderBy(n => n));
            }
        }

        [Fact]
        public void TheDialogStaysOpenOnAnErrorAndCancelReturnsFalse()
        {
            string folder = TestHost.NewFolder();
            File.WriteAllText(Path.Combine(folder, "plan.doc"), "Plan");
            OfficeApplication word = TestHost.NewWord();
            word.Documents.Open(Path.Combine(folder, "plan.doc"));
            string error = null;
            // Word's wrapper asked for before the host is handed in takes the host up later.
            GlobalDS.Destroy();
            Assert.Empty(GlobalDS.Instance.Documents.GetAllOpenDocuments());

            bool result = TestHost.WithWindows(() => EntryPoint.SaveAsCompressedFile(word, false, null), window =>
            {
                SaveAsCompressedForm form = window as SaveAsCompressedForm;
                if (form != null)
                {
                    form.archiveNameTextBox.Text = "bundle";
                    form.folderTextBox.Text = folder;
                    // Asking for encryption with a password and a confirmation that differ makes
                    // the OK click raise an error message instead of closing the dialog.
                    form.encryptCheckBox.Checked = true;
                    form.passwordTextBox.Text = "one";
                    form.confirmTextBox.Text = "two";
                    form.okButton.PerformClick();
                }
                else
                {
                    error = TestHost.MessageText(window);
                    window.Close();
                    // The dialog is still open after the error, so Single finds it, and Cancel
                    // ends the call with false.
                    Application.OpenForms.OfType<SaveAsCompressedForm>().Single().cancelButton.PerformClick();
                }
            });

            Assert.False(result);
            Assert.Equal("Error! Password is not matching with Confirm Password!", error);
            // The pattern matches any extension, so this confirms that no archive of any format
            // was written.
            Assert.Empty(Directory.GetFiles(folder, "bundle*"));
        }

        [Fact]
        public void OpenCompressedFileOpensTheDocumentsOfTheArchive()
        {
            string folder = TestHost.NewFolder();
            File.WriteAllText(Path.Combine(folder, "minutes.doc"), "Minutes");
            string archive = Path.Combine(folder, "meeting.sitx");
            // An archive holding minutes.doc is written first so the open dialog has something to
            // pick.
            ArchiverCmd.Program.WriteArchive(new[] { Path.Combine(folder, "minutes.doc") }, archive, null);
            OfficeApplication word = TestHost.NewWord();

            bool result = TestHost.WithWindows(() => EntryPoint.OpenCompressedFile(word), window =>
            {
                // The archive's folder first, so that the folder the dialog starts in, which may
                // be gone, does not matter.
                foreach (string name in new[] { folder, archive })
                {
                    // The first combo box that is not a drop-down list is taken as the file name
                    // box.
                    window.Controls.OfType<ComboBox>().First(c => c.DropDownStyle != ComboBoxStyle.DropDownList).Text = name;
                    window.Controls.OfType<Button>().First(b => b.Text == "Open").PerformClick();
                }
            });

            Assert.True(result);
            // Exactly one document must be open, and its bytes decoded as UTF-8 must equal the
            // text written at the start, so it came out of the archive unchanged.
            OfficeDocument opened = Assert.Single(word.Documents.Cast<OfficeDocument>());
            Assert.Equal("minutes.doc", opened.Name);
            Assert.Equal("Minutes", System.Text.Encoding.UTF8.GetString(opened.Content));
        }
    }
}
