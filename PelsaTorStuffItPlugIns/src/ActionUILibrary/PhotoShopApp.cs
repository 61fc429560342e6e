/*
 * Drives a running Photoshop through its COM automation interface, with one shared instance for
 * the whole process. The constructor attaches once to the running application object. On success
 * it looks up the Photoshop process, so that process's Id is stored in GlobalDS. If attaching
 * fails, the application field stays null, and since the instance is never rebuilt, the guarded
 * methods keep returning their empty results. Documents are found by exact full-path comparison
 * for lookup and save, and by name for rename. Both rename overloads write the document into
 * GlobalDS.TemporaryFolder as a PSD, close the original and reopen the written file.
 */
using System;
using System.Diagnostics;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using StuffItActionUI.PhotoshopCS2.Interop;

using PhotoshopCS2 = StuffItActionUI.PhotoshopCS2;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    internal sealed class PhotoShopApp : IDocuments
    {
        #region Data Members

        /// <summary>
        /// Created lazily by Instance and never reset, so the first attach attempt fixes
        /// PhotoShopApplication for the rest of the process.
        /// </summary>
        static PhotoShopApp instance;

        /// <summary>
        /// Null when attaching failed; most methods test for this and return false, null or an
        /// empty result instead of calling Photoshop.
        /// </summary>
        private readonly PhotoshopCS2.Interop.Application PhotoShopApplication;

        #endregion Data Members

        #region Constructor

        PhotoShopApp()
        {
            try
            {
                // GetActiveObject only attaches to an application that is already running and
                // registered; it does not start Photoshop, and it throws when none is found.
                object obj = Marshal.GetActiveObject(ApplicationSettingsManager.PhotoshopApplication);
                PhotoShopApplication = (PhotoshopCS2.Interop.Application)obj;
            }
            catch (Exception innerException)
            {
                PhotoShopApplication = null;
                // The exception is logged rather than rethrown, so building the singleton never
                // fails; callers see the failure only through the null field.
                GlobalDS.DebugException(innerException);
            }


            if (PhotoShopApplication != null)
            {
                // The returned handle is discarded; the call is made for its side effects, which
                // store the Photoshop process Id in GlobalDS.PhotoshopPID or show a message box
                // when no process is found.
                GetApplicationWindow();
            }
        }

        #endregion Constructor

        #region Public Methods

        /// <summary>
        /// Gets Documents collection
        /// </summary>
        public PhotoshopCS2.Interop.Documents Documents
        {
            get
            {
                // Read from the application on every access, so it reflects documents opened or
                // closed since the last read.
                return PhotoShopApplication.Documents;
            }
        }
        
        /// <summary>
        /// Internal method for get the only instance of a class available.
        /// </summary>
        public static PhotoShopApp Instance
        {
            get
            {
                // Locking on the string literal makes concurrent first callers create only one
                // instance; the constructor, including the COM attach, runs inside the lock.
                lock ("PhotoShopAppInstance")
                {
                    if (instance == null)
                        instance = new PhotoShopApp();
                }
                return instance;
            }
        }

        /// <summary>
        /// Gets all the open documents
        /// </summary>
        public string[] GetAllOpenDocuments()
        {
            // Starts as an empty array so callers get a non-null result when Photoshop is absent
            // or the collection cannot be read.
            string[] documents = new string[0];

            try
            {
                if (PhotoShopApplication != null && PhotoShopApplication.Documents != null)
                {                                        
                    // Sized from Count before enumerating; if a later step throws, the outer catch
                    // returns the array with the remaining slots still null.
                    documents = new string[PhotoShopApplication.Documents.Count];
                    int i = 0;

                    foreach (PhotoshopCS2.Interop.Document doc in PhotoShopApplication.Documents)
                    {
                        try
                        {
                            // When reading FullName throws, the slot gets null, which triggers the
                            // Name fallback below.
                            documents[i] = doc.FullName;
                        }
                        catch
                        {
                            documents[i] = null;
                        }

                        try
                        {
                            // Falls back to the bare document name, so a document whose FullName
                            // cannot be read is listed by its Name; if Name also fails, the slot
                            // stays null.
                            if (documents[i] == null) 
                                documents[i] = doc.Name;
                        }
                        catch (Exception ex)
                        {
                            GlobalDS.DebugException(ex);
                        }

                        i++;
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalDS.DebugException(ex);
            }

            return documents;
        }


        /// <summary>
        /// Gets document reference object from given document path
        /// if document is not open then return null object.
        /// </summary>
        public PhotoshopCS2.Interop.Document GetDocReference(string docmentFullPath)
        {
            Document documentRef = null;
            try
            {
                if (PhotoShopApplication != null && PhotoShopApplication.Documents != null && docmentFullPath != null)
                {
                    foreach (PhotoshopCS2.Interop.Document docRef in PhotoShopApplication.Documents)
                    {
                        try
                        {
                            // Ordinal, case-sensitive comparison: C:\Pics\a.jpg does not match
                            // c:\pics\a.jpg, and the first matching document wins.
                            if (!string.IsNullOrEmpty(docRef.FullName) && docRef.FullName.Equals(docmentFullPath))
                            {
                                documentRef = docRef;
                                break;
                            }
                        }
                        catch (Exception ex)
                        {
                            // A document that throws while being inspected is logged and skipped,
                            // and the search continues with the next one.
                            GlobalDS.DebugException(ex);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalDS.DebugException(ex);
            }

            return documentRef;
        }

        /// <summary>
        /// This method opens the given document.
        /// In case of success the shown document is the one which was asked to open.
        /// </summary>
        public bool OpenDocument(string docName)
        {
            bool openedSuccessfully = false;

            try
            {
                if (PhotoShopApplication != null && docName != null)
                {
                    // No open options are passed; success is judged only by a non-null Document
                    // coming back.
                    Document doc = PhotoShopApplication.Open(docName, null);
                    if (doc != null)
                        openedSuccessfully = true;
                }
            }
            catch (Exception ex)
            {
                GlobalDS.DebugException(ex);
            }

            return openedSuccessfully;
        }

        public void SaveDocument(string fileName)
        {
            try
            {
                // Returns nothing, so a null name, a missing application or a failed save shows up
                // only in the debug log.
                if (PhotoShopApplication != null &&
                    PhotoShopApplication.Documents != null &&
                    fileName != null
                    )
                {
                    foreach (PhotoshopCS2.Interop.Document temp in PhotoShopApplication.Documents)
                    {
                        try
                        {
                            if (!string.IsNullOrEmpty(temp.FullName) && temp.FullName.Equals(fileName))
                            {
                                // The matching document is made active even when it turns out to
                                // need no save.
                                PhotoShopApplication.ActiveDocument = temp;
                                // The break sits inside this branch, so when a matching document
                                // is already saved the loop keeps scanning the remaining
                                // documents.
                                if (!temp.Saved)
                                {
                                    temp.Save();
                                    break;
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            GlobalDS.DebugException(ex);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalDS.DebugException(ex);
            }

        }

        /// <summary>
        /// This method save the document at temp location.
        /// </summary>
        /// <param name="index">Index to save with.</param>
        /// <returns>Returns the file name with which this document is saved.</returns>
        public string RenameDocument(string unSaved, int index)
        {
            string fileName = string.Empty;
            // Passed as the omitted open-options argument when the written PSD is reopened.
            object missing = System.Reflection.Missing.Value;
            bool asCopy = false;
            try
            {
                if (unSaved != null && PhotoShopApplication != null && PhotoShopApplication.Documents != null)
                {
                    foreach (PhotoshopCS2.Interop.Document doc in PhotoShopApplication.Documents)
                    {
                        // Matches on Name, not FullName, so callers pass a title such as one
                        // produced by the Name fallback in GetAllOpenDocuments; the first document
                        // with that name is used.
                        if (doc.Name.Equals(unSaved))
                        {
                            PhotoShopApplication.ActiveDocument = doc;
                            // For index 3 and TemporaryFolder C:\Temp, this gives C:\Temp\3.psd.
                            string psdFileName = System.IO.Path.Combine(GlobalDS.TemporaryFolder,
                                string.Format("{0}.psd", index));

                            // asCopy is false in this overload, so the document itself is saved
                            // as the PSD.
                            doc.SaveAs(psdFileName, null, asCopy,
                                PhotoshopCS2.Interop.PsExtensionType.psLowerCase);
                            // Closed without saving after SaveAs, so the reopen below leaves
                            // Photoshop showing the PSD file itself.
                            doc.Close(PhotoshopCS2.Interop.PsSaveOptions.psDoNotSaveChanges);

                            // The path is returned only if the reopen yields a document; otherwise
                            // the result stays empty even though the PSD was written.
                            if (PhotoShopApplication.Open(psdFileName, missing) != null)
                            {
                                fileName = psdFileName;
                            }
                            break;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception, including one from reading a document's Name, ends the whole
                // search and leaves the empty result.
                GlobalDS.DebugException(ex);
            }

            return fileName;
        }

        /// <summary>
        /// This method renames the document. This can be used to save an unsaved document.
        /// </summary>
        /// <param name="unSaved">Document to be saved.</param>
        /// <param name="newName">New name to Rename with.</param>
        /// <returns>Retuen the new name.</returns>
        public string RenameDocument(string unSaved, string newName)
        {
            string fileName = string.Empty;

            // Null or empty arguments skip all work and return the empty string.
            if (!string.IsNullOrEmpty(unSaved) && !string.IsNullOrEmpty(newName))
            {
                object missing = System.Reflection.Missing.Value;
                // Unlike the index overload, this one saves the PSD as a copy.
                bool asCopy = true;
                try
                {
                    // Any exception in this block, including one from reading the collection, is
                    // logged by the catch below and leaves the empty result.
                    Documents docs = PhotoShopApplication.Documents;

                    foreach (PhotoshopCS2.Interop.Document doc in docs)
                    {
                        if (!string.IsNullOrEmpty(doc.Name) && doc.Name.Equals(unSaved))
                        {

                            PhotoShopApplication.ActiveDocument = doc;
                            // ".psd" is appended to newName, so report becomes
                            // TemporaryFolder\report.psd.
                            string psdFileName = System.IO.Path.Combine(GlobalDS.TemporaryFolder,
                                string.Format("{0}.psd", newName));
                            doc.SaveAs(psdFileName, null, asCopy,
                                PhotoshopCS2.Interop.PsExtensionType.psLowerCase);
                            // Because the PSD was saved as a copy, the open document still holds
                            // its own state; closing it without saving discards that, and the
                            // written copy is reopened in its place.
                            doc.Close(PhotoshopCS2.Interop.PsSaveOptions.psDoNotSaveChanges);
                            if (PhotoShopApplication.Open(psdFileName, missing) != null)
                            {
                                fileName = psdFileName;
                            }
                            break;

                        }
                    }

                }
                catch (Exception ex)
                {
                    GlobalDS.DebugException(ex);
                }
            }

            return fileName;
        }

        /// <summary>
        /// Returns the handle of Photoshop's main window; the first matching process is used.
        /// </summary>
        public static IntPtr GetApplicationWindow()
        {
            
            IntPtr handle = IntPtr.Zero;
            try
            {
                // GetProcessesByName matches the process name without its .exe extension.
                Process[] procs = Process.GetProcessesByName(ApplicationSettingsManager.PhotoshopExeName);
                if (procs != null)
                {
                    if (procs.Length > 0)
                    {
                        // When several Photoshop processes run, only the first one returned is
                        // used; its Id and window handle are copied before the Process objects are
                        // disposed below.
                        GlobalDS.PhotoshopPID = procs[0].Id;
                        handle = procs[0].MainWindowHandle;
                    }
                    else
                        System.Windows.Forms.MessageBox.Show
                        (LanguageResources.Messages.CanNotFindPSExe,
                        LanguageResources.Messages.ApplicationName
                        );
                    // Every returned Process object is disposed; the Id and handle already copied
                    // stay usable as plain values.
                    foreach (Process proc in procs)
                        proc.Dispose();
                }
            }
            catch (Exception ex)
            {
                GlobalDS.DebugException(ex);
            }

            // IntPtr.Zero when no process was found, the lookup threw, or the process has no main
            // window.
            return handle;

        }

        #endregion Public Methods
    }
}
