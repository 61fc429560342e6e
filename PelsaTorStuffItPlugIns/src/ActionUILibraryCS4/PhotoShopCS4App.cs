/*
 * Attaches to a running Photoshop through its COM interop types and exposes document operations on
 * it: listing open documents, looking one up by full path, opening, saving, and re-saving a
 * document into the temporary folder under a new name. One shared instance attaches in its private
 * constructor, and every later call goes through that same COM object. Members other than the
 * Documents getter catch and log exceptions through GlobalDS.DebugException. They signal failure
 * as false, null or an empty string where they return a value. The static GetApplicationWindow
 * also records the Photoshop process ID in GlobalDS.
 */
using System;
using System.IO;
using System.Reflection;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using StuffItActionUI.PhotoshopCS4.Interop;
using Application = StuffItActionUI.PhotoshopCS4.Interop.Application;
using GlobalDS = PelsaTor.StuffItPlugIns.ActionUILibrary.GlobalDS;

namespace PelsaTor.StuffItPlugIns.ActionUILibraryCS4
{
    /// <summary>
    /// This class holds the instance of the Photoshop Application
    /// </summary>
    internal sealed class PhotoShopCS4App : PelsaTor.StuffItPlugIns.ActionUILibrary.IDocuments
    {
        /// <summary>
        /// Created on the first Instance call and never reset by this class.
        /// </summary>
        private static PhotoShopCS4App instance; //This object is the single instance this application
        //Instance of the Photoshop Applicattion
        private readonly Application PhotoShopApplication;
        /// <summary>
        /// Supplies TemporaryFolder, the directory both RenameDocument overloads write into.
        /// </summary>
        private readonly ActionUILibrary.ApplicationGlobals globals = ActionUILibrary.ApplicationGlobals.Instance;

        /// <summary>
        /// Constructor
        /// </summary>
        private PhotoShopCS4App() 
        {
            try
            {
                // GetActiveObject looks up a Photoshop already running under the configured ProgID
                // and never launches one. On failure the field stays null, and the members below
                // check for that or catch the resulting exception.
                object photoshopApp = Marshal.GetActiveObject(ActionUILibrary.ApplicationSettingsManager.PhotoshopApplication);
                this.PhotoShopApplication = (Application)photoshopApp;
            }
            catch (Exception excep)
            {
                this.PhotoShopApplication = null;
                GlobalDS.DebugException(excep);
            }
            
            if (this.PhotoShopApplication != null)
            {
                // The handle is ignored here. The call matters for storing the process ID, or for
                // the message box shown when no process is running.
                GetApplicationWindow();
            }
        }
        
        #region Public Methods

        /// <summary>
        /// Gets the open documents in the application
        /// </summary>
        public Documents Documents
        {
            get
            {
                return this.PhotoShopApplication.Documents;
            }
        }


        /// <summary>
        /// Method to get all the open documents
        /// </summary>
        /// <returns></returns>
        public string[] GetAllOpenDocuments()
        {
            string[] openDocs;
            int itr = 0;
            
            try
            {
                // Slots are filled in enumeration order after sizing from Count. Any failure in
                // this block, including a missing application, makes the method return null
                // instead of a partly filled array.
                openDocs = new string[this.PhotoShopApplication.Documents.Count];
                foreach (Document doc in PhotoShopApplication.Documents)
                {
                    try
                    {
                        // A document whose FullName throws falls back to its Name, keeping one
                        // entry per document.
                        openDocs[itr] = doc.FullName;
                    }
                    catch
                    {
                        openDocs[itr] = doc.Name;
                    }
                    itr++;
                }
            }
            catch (Exception excep)
            {
                openDocs = null;
                GlobalDS.DebugException(excep);
            }

            return openDocs;
        }


        /// <summary>
        /// Scans the documents and returns the first whose FullName equals the argument with
        /// case-sensitive ordinal comparison. A null argument, no match or a missing application
        /// gives null. Errors reading one document are logged and the scan continues.
        /// </summary>
        public Document GetDocReference(string docmentFullPath)
        {
            Document docFile = null;
            try
            {
                foreach (Document doc in this.PhotoShopApplication.Documents)
                {
                    try
                    {
                        if (!String.IsNullOrEmpty(doc.FullName))
                        {
                            if (doc.FullName.Equals(docmentFullPath))
                            {
                                docFile = doc;
                                break;
                            }
                        }
                    }
                    catch (Exception excep)
                    {
                        GlobalDS.DebugException(excep);
                    }
                }
            }
            catch (Exception excep)
            {
                GlobalDS.DebugException(excep);
            }
            return docFile;
        }

        /// <summary>
        /// Gets the single instance of the PhotoShopApp
        /// Cereate a Object of this calss to use the Photoshop object using this Object
        /// </summary>
        public static PhotoShopCS4App Instance
        {
            get
            {
                lock("PhotoShopCS4AppInstance")
                {
                    // Checking for null inside the lock stops two threads from both constructing.
                    // The interned literal makes every call lock the same object. A failed attach
                    // is kept too, so later calls do not retry it.
                    if (instance == null)
                    {
                        instance = new PhotoShopCS4App();
                    }
                }
                return instance;
            }
        }

        /// <summary>
        /// Method to open a Document based on the path specified
        /// </summary>
        /// <param name="docName"></param>
        /// <returns></returns>
        public bool OpenDocument(string docName)
        {
            bool result = false;
            try
            {
                // Returns true only when Open gives back a document; both optional arguments are
                // passed as null.
                if (this.PhotoShopApplication != null && docName != null)
                {
                    if (this.PhotoShopApplication.Open(docName, null, null) != null)
                    {
                        result = true;
                    }
                }
            }
            catch (Exception excep)
            {
                GlobalDS.DebugException(excep);
            }
            return result;
        }

        /// <summary>
        /// Method to Save a document based on the filename
        /// </summary>
        /// <param name="fileName"></param>
        public void SaveDocument(string fileName)
        {
            try
            {
                if (this.PhotoShopApplication != null && this.PhotoShopApplication.Documents != null && fileName != null)
                {

                    foreach (Document doc in PhotoShopApplication.Documents)
                    {
                        try
                        {
                            // Activation comes before the Saved test, so a match with no unsaved
                            // changes is fronted but not saved. The loop breaks only after a save.
                            if (!String.IsNullOrEmpty(doc.FullName) && doc.FullName.Equals(fileName))
                            {
                                //Bring to front
                                PhotoShopApplication.ActiveDocument = doc;
                                if (!doc.Saved)
                                {
                                    doc.Save();//Save
                                    break;
                                }
                            }
                        }
                        catch (Exception excep)
                        {
                            GlobalDS.DebugException(excep);
                        }
                    }
                }
            }
            catch (Exception excep)
            {
                GlobalDS.DebugException(excep);
            }
        }

        /// <summary>
        /// Method to Rename a document based on the values specified
        /// </summary>
        /// <param name="unSaved"></param>
        /// <param name="index"></param>
        /// <returns></returns>
        public string RenameDocument(string unSaved, int index)
        {
            string saveAs = String.Empty;
            object saveAsParam = Missing.Value;
            bool asCopy = false;
            try
            {
                // TemporaryFolder is checked because Path.Combine would throw on null. Failing
                // checks, no match or an exception all return String.Empty.
                if (this.PhotoShopApplication != null && this.PhotoShopApplication.Documents != null && globals.TemporaryFolder != null && unSaved != null)
                {
                    foreach (Document doc in PhotoShopApplication.Documents)
                    {
                        // Compares Name, not FullName, and handles just the first match.
                        if (!String.IsNullOrEmpty(doc.Name) && doc.Name.Equals(unSaved))
                        {
                            PhotoShopApplication.ActiveDocument = doc;
                            // For example, index 7 with TemporaryFolder C:\Tmp gives C:\Tmp\7.psd.
                            saveAs = Path.Combine(globals.TemporaryFolder, String.Format("{0}.psd", index));
                            // With asCopy false the open document moves to the new path. It is
                            // then closed without saving and reopened from the file, and the path
                            // is returned only if Open yields a document.
                            doc.SaveAs(saveAs, null, asCopy, PsExtensionType.psLowercase);
                            doc.Close(PsSaveOptions.psDoNotSaveChanges);
                            if (PhotoShopApplication.Open(saveAs, saveAsParam, saveAsParam) == null)
                            {
                                saveAs = String.Empty;
                            }
                            break;
                        }
                    }
                }
            }
            catch (Exception excep)
            {
                saveAs = String.Empty;
                GlobalDS.DebugException(excep);
            }
            return saveAs;
        }


        /// <summary>
        /// Follows the index overload, but the file is named newName plus .psd: "scan" gives
        /// scan.psd, and "scan.psd" gives scan.psd.psd. SaveAs writes a copy, and the original is
        /// then closed without saving and replaced by the reopened copy.
        /// </summary>
        public string RenameDocument(string unSaved, string newName)
        {
            string saveAs = String.Empty;
            // Missing.Value marks the optional Open arguments as omitted for COM.
            object saveAsParam = Missing.Value;
            try
            {
                if (this.PhotoShopApplication != null && this.PhotoShopApplication.Documents != null && globals.TemporaryFolder != null && unSaved != null)
                {
                    Documents docs = this.PhotoShopApplication.Documents;
                    foreach (Document doc in docs)
                    {
                        if (!String.IsNullOrEmpty(doc.Name) && doc.Name.Equals(unSaved))
                        {
                            PhotoShopApplication.ActiveDocument = doc;
                            saveAs = Path.Combine(globals.TemporaryFolder, String.Format("{0}.psd", newName));
                            doc.SaveAs(saveAs, null, true, PsExtensionType.psLowercase);
                            doc.Close(PsSaveOptions.psDoNotSaveChanges);
                            if (PhotoShopApplication.Open(saveAs, saveAsParam, saveAsParam) == null)
                            {
                                saveAs = String.Empty;
                            }
                            break;
                        }
                    }
                }
            }
            catch (Exception excep)
            {
                saveAs = String.Empty;
                GlobalDS.DebugException(excep);
            }
            return saveAs;
        }

        /// <summary>
        /// Gets the window in which the application exists
        /// </summary>
        /// <returns></returns>
        public static IntPtr GetApplicationWindow()
        {
            IntPtr handle = IntPtr.Zero;
            try
            {
                // Only the first returned process is used; with several Photoshop processes, which
                // is first depends on GetProcessesByName.
                Process[] p = Process.GetProcessesByName(ActionUILibrary.ApplicationSettingsManager.PhotoshopExeName);
                if (p != null)
                {
                    if (p.Length > 0)
                    {
                        // Overwritten on each call that finds a process; left unchanged when none
                        // is found.
                        GlobalDS.PhotoshopPID = p[0].Id;
                        // The handle of Photoshop's main window, which belongs to another process.
                        handle = p[0].MainWindowHandle;
                    }
                    else
                    {
                        // Shown when no process with the configured name is running. The method
                        // then returns IntPtr.Zero.
                        MessageBox.Show(ActionUILibrary.LanguageResources.Messages.CanNotFindPSExe, ActionUILibrary.LanguageResources.Messages.ApplicationName);
                    }
                    // All Process objects are disposed. The ID and handle were already copied into
                    // plain values, so they remain valid to use.
                    foreach (Process proc in p)
                        proc.Dispose();
                }
            }
            catch (Exception excep)
            {
                GlobalDS.DebugException(excep);
            }
            // IntPtr.Zero covers three cases: no process found, no main window, or an exception
            // was logged.
            return handle;
        }

        #endregion
    }
}
