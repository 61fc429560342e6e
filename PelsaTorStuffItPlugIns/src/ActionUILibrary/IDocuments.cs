using PelsaTor.StuffItPlugIns.ActionUILibrary;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    /// <summary>
    /// Defines the behavior of a Document.
    /// This can be document of Flash, Photoshop, PowerPoint etc.
    /// Common operations on the open documents of a host application, with renaming done by saving
    /// into the temporary folder.
    /// </summary>
    interface IDocuments
    {
        /// <summary>
        /// Returns the full path or name of each open document; the result is empty, not null, when
        /// the host is unavailable.
        /// </summary>
        string[] GetAllOpenDocuments();
        bool OpenDocument(string docName);
        /// <summary>
        /// Saves an unsaved document into the temp folder and returns the new path, or an empty
        /// string on failure.
        /// The int overload uses the index itself as the new file name.
        /// </summary>
        string RenameDocument(string unSaved, int index);
        string RenameDocument(string unSaved, string newName);
        void SaveDocument(string fileName);
    }
}
