using PelsaTor.StuffItPlugIns.ActionUILibrary;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    /// <summary>
    /// Common operations on the open documents of a host application, with renaming done by saving
    /// into the temporary folder.
    /// </summary>
    interface  IDocuments
    {
        string[] GetAllOpenDocuments();
        void SaveDocument(string fileName);
        bool OpenDocument(string docName);
        /// <summary>
        /// The int overload uses the index itself as the new file name.
        /// </summary>
        string RenameDocument(string unSaved, int index);
        string RenameDocument(string unsaved, string newName);
    }
}
