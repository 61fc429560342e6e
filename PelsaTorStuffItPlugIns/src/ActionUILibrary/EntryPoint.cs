using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using PelsaTor.StuffItPlugIns.ActionUILibrary.Forms;
using PelsaTor.StuffItPlugIns.DataStructures;
using PelsaTorData;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    /// <summary>
    /// The commands that the Office add-in calls: save the open documents as a compressed archive,
    /// and open the documents of an archive.
    /// </summary>
    public static class EntryPoint
    {
        /// <summary>
        /// Saves the host's open documents, asks for the archive's settings, compresses the
        /// documents and sends the archive to its destination. False when there is nothing to
        /// compress or the user cancels.
        /// </summary>
        public static bool SaveAsCompressedFile(object application, bool moveToBackup, string backupFolderPath)
        {
            try
            {
                IDocuments documents = AttachHost(application);
                string[] openDocuments = documents.GetAllOpenDocuments();
                if (openDocuments.Length == 0)
                {
                    MessageBox.Show(LanguageResources.Messages.NoFilesSelected, LanguageResources.Messages.ApplicationName);
                    return false;
                }
                // Each document is saved first, so the archive holds what the user sees.
                foreach (string document in openDocuments)
                {
                    documents.SaveDocument(document);
                }
                ChooseFilesFormData.Instance.AddOpenDocuments(openDocuments);

                using (SaveAsCompressedForm form = new SaveAsCompressedForm())
                {
                    if (form.ShowDialog() != DialogResult.OK)
                        return false;
                }

                GlobalDS.Instance.Destination = CompressionFormData.Instance.DestinationIndex == 1
                    ? DestinationID.AttachToEmail : DestinationID.SaveToDisk;
                CompressionUtility.Instance.Run(moveToBackup, backupFolderPath);
                SendToDestination.Instance.Send();
                CompressionFormData.SaveConfiguration();
                return true;
            }
            catch (Exception e)
            {
                GlobalDS.DebugException(e);
                return false;
            }
            finally
            {
                CompressionUtility.Destroy();
                SendToDestination.Destroy();
            }
        }

        /// <summary>
        /// Expands an archive that the user picks into a new folder under the temporary folder and
        /// opens its documents in the host. True when at least one document opened.
        /// </summary>
        public static bool OpenCompressedFile(object application)
        {
            try
            {
                IDocuments documents = AttachHost(application);
                string archive;
                using (OpenFileDialog dialog = new OpenFileDialog())
                {
                    dialog.Title = LanguageResources.Messages.SelectArchiveTitle;
                    dialog.Filter = "StuffIt X and Zip archives (*.sitx;*.zip)|*.sitx;*.zip";
                    if (dialog.ShowDialog() != DialogResult.OK)
                        return false;
                    archive = dialog.FileName;
                }

                string folder = Path.Combine(GlobalDS.TemporaryFolder, Path.GetRandomFileName());
                Directory.CreateDirectory(folder);
                using (Process expand = Process.Start(CmdLinePath.GetCmdLinePath(), string.Format("-x \"{0}\" \"{1}\"", archive, folder)))
                {
                    expand.WaitForExit();
                }

                bool opened = false;
                foreach (string document in Directory.GetFiles(folder, "*", SearchOption.AllDirectories))
                {
                    opened |= documents.OpenDocument(document);
                }
                return opened;
            }
            catch (Exception e)
            {
                GlobalDS.DebugException(e);
                return false;
            }
            finally
            {
                CompressionUtility.Destroy();
            }
        }

        /// <summary>
        /// Starts from fresh singletons and hands them the host, named by its Caption, and returns
        /// the host's documents.
        /// </summary>
        private static IDocuments AttachHost(object application)
        {
            CompressionUtility.Destroy();
            SendToDestination.Destroy();
            GlobalDS globals = GlobalDS.Instance;
            globals.ApplicationObject = application;
            string caption = Convert.ToString(application.GetType().InvokeMember("Caption", BindingFlags.GetProperty, null, application, null));
            if (caption.Contains("Microsoft Excel"))
                globals.ApplicationID = ApplicationID.MSExcel;
            else if (caption.IndexOf("Powerpoint", StringComparison.OrdinalIgnoreCase) >= 0)
                globals.ApplicationID = ApplicationID.MSPowerPoint;
            else
                globals.ApplicationID = ApplicationID.MSWord;
            return globals.Documents;
        }
    }
}
