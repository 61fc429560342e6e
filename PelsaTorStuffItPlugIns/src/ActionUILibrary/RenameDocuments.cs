using System.IO;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    /// <summary>
    /// Gives the host's unsaved documents a file, so that the archive can hold them.
    /// </summary>
    internal class RenameDocuments
    {
        private readonly ChooseFilesFormData chooseFileData = ChooseFilesFormData.Instance;

        /// <summary>
        /// Each open document that is not a file on disk is saved into GlobalDS.TemporaryFolder,
        /// named by its position, and the new path takes its place in the chosen files.
        /// </summary>
        public void ApplyRename()
        {
            for (int i = 0; i < chooseFileData.OpenDocuments.Count; i++)
            {
                string name = chooseFileData.OpenDocuments[i] as string;
                if (string.IsNullOrEmpty(name) || File.Exists(name))
                    continue;

                string renamed = GlobalDS.Instance.Documents.RenameDocument(name, i);
                if (string.IsNullOrEmpty(renamed))
                    continue;

                chooseFileData.OpenDocuments[i] = renamed;
                int selected = chooseFileData.SelectedFiles.IndexOf(name);
                if (selected >= 0)
                    chooseFileData.SelectedFiles[selected] = renamed;
            }
        }
    }
}
