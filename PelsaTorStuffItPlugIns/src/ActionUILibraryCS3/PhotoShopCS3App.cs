/*
 * Attaches to a Photoshop that is already running through COM and offers document operations on
 * it: listing open documents, finding one by full path, opening, saving, and re-saving a document
 * under a path in the temporary folder. The single instance attaches once, in its constructor.
 * Members other than the Documents getter catch exceptions and log them through
 * GlobalDS.DebugException. Where they return a value, they report failure as false, null or an
 * empty string. The static GetApplicationWindow also stores the Photoshop process ID in GlobalDS.
 */
using System;
using System.IO;
using System.Reflection;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Windows.Forms;
/*C# PS10 */
using StuffItActionUI.PhotoshopCS3.Interop;
using Application = StuffItActionUI.PhotoshopCS3.Interop.Application;
using GlobalDS = PelsaTor.StuffItPlugIns.ActionUILibrary.GlobalDS;

namespace PelsaTor.StuffItPlugIns.ActionUILibraryCS3
{
    /// <summary>
    /// This class holds the instance of the Photoshop Application
    /// </summary>
    internal sealed class PhotoShopCS3App : PelsaTor.StuffItPlugIns.ActionUILibrary.IDocuments
    {
        /// <summary>
        /// Set by the Instance getter and then reused; nothing in this class clears it.
        /// </summary>
        private static PhotoShopCS3App instance; //This object is the single instance this application
        //Instance of the Photoshop Applicattion
        private readonly Application PhotoShopApplication;
        private readonly ActionUILibrary.ApplicationGlobals globals = ActionUILibrary.ApplicationGlobals.Instance;

        /// <summary>
        /// Constructor
        /// </summary>
        private PhotoShopCS3App() 
        {
            try
            {
                // GetActiveObject only finds a Photoshop already registered under the configured
                // ProgID; it does not start one. If it throws or the cast fails, the field stays
                // null, which the other members test for or catch.
                object photoshopApp = Marshal.GetActiveObject(ActionUILibrary.ApplicationSettingsManager.PhotoshopApplication);
                this.PhotoShopApplication = (Application)photoshopApp;
            }
            catch (Exception excep)
            {
                this.PhotoShopApplication = null;
                GlobalDS.DebugException(excep);
            }
            
            // The returned handle is discarded; the call is made for its side effects: storing the
            // process ID, or showing a message when no process is found.
            if (this.PhotoShopApplication != null)
            {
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
                // The array is sized from Documents.Count before iterating, so slot itr follows
                // enumeration order. If anything here throws, including when no application was
                // attached, null is returned rather than a partial array.
                openDocs = new string[this.PhotoShopApplication.Documents.Count];
                foreach (Document doc in PhotoShopApplication.Documents)
                {
                    try
                    {
                        // If reading FullName throws for a document, its Name is stored instead,
                        // so each document still fills one slot.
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
        /// Returns the first document whose FullName equals the argument exactly, using
        /// case-sensitive ordinal comparison. It returns null when nothing matches, when the
        /// argument is null or when no application is attached. A document whose FullName cannot be
        /// read is logged and skipped.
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
        public static PhotoShopCS3App Instance
        {
            get
            {
                lock("PhotoShopCS3AppInstance")
                {
                    // The null check sits inside the lock, so two threads cannot both construct.
                    // String literals are interned, so every call locks the same object. The
                    // instance is kept even when attaching failed, so a Photoshop started later is
                    // not reached through it.
                    if (instance == null)
                    {
                        instance = new PhotoShopCS3App();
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
                // True only when Photoshop hands back a document object; null is passed for both
                // optional Open arguments.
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
                            // The document is activated before Saved is checked, so a match with
                            // no pending changes is brought to front but not saved. The loop ends
                            // only after a save and otherwise keeps scanning.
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
                // A null TemporaryFolder would make Path.Combine throw, so it is checked with the
                // rest. When any check fails or no document matches, String.Empty is returned.
                if (this.PhotoShopApplication != null && this.PhotoShopApplication.Documents != null && globals.TemporaryFolder != null && unSaved != null)
                {
                    foreach (Document doc in PhotoShopApplication.Documents)
                    {
                        // Matches on Name rather than FullName; only the first match is handled
                        // because of the break below.
                        if (!String.IsNullOrEmpty(doc.Name) && doc.Name.Equals(unSaved))
                        {
                            PhotoShopApplication.ActiveDocument = doc;
                            // For example, index 3 with TemporaryFolder C:\Tmp gives C:\Tmp\3.psd.
                            saveAs = Path.Combine(globals.TemporaryFolder, String.Format("{0}.psd", index));
                            // asCopy is false, so the open document itself takes the new path. It
                            // is then closed without saving again and reopened from that file, and
                            // the path is kept only if reopening yields a document.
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
        /// Follows the same steps as the index overload, but names the file newName plus .psd and
        /// saves it as a copy. For example, "photo" gives photo.psd and "photo.psd" gives
        /// photo.psd.psd. The original is then closed without saving, and the copy is opened in its
        /// place.
        /// </summary>
        public string RenameDocument(string unSaved, string newName)
        {
            string saveAs = String.Empty;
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
                // Only the first process with the configured executable name is used. With several
                // running, the choice follows the order GetProcessesByName returns.
                Process[] p = Process.GetProcessesByName(ActionUILibrary.ApplicationSettingsManager.PhotoshopExeName);
                if (p != null)
                {
                    if (p.Length > 0)
                    {
                        // Written to a static on GlobalDS each time a process is found; nothing is
                        // written when none is.
                        GlobalDS.PhotoshopPID = p[0].Id;
                        // The handle of Photoshop's main window, which belongs to another process.
                        handle = p[0].MainWindowHandle;
                    }
                    else
                    {
                        // No running Photoshop process was found, and IntPtr.Zero is returned.
                        MessageBox.Show(ActionUILibrary.LanguageResources.Messages.CanNotFindPSExe, ActionUILibrary.LanguageResources.Messages.ApplicationName);
                    }
                    // Every Process object is disposed, including the one read above. The ID and
                    // the handle were already copied out as plain values, so they stay usable.
                    foreach (Process proc in p)
                        proc.Dispose();
                }
            }
            catch (Exception excep)
            {
                GlobalDS.DebugException(excep);
            }
            // IntPtr.Zero means no process was found, the process has no main window, or an
            // exception was logged.
            return handle;
        }

        #endregion
    }
}
