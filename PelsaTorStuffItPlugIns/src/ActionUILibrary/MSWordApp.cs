/*
 * Wraps Word's COM automation object behind IDocuments as a lazily built shared instance. The
 * constructor uses the application object held in GlobalDS when there is one, otherwise the
 * running Word instance, and makes Word visible. Each document operation finds documents by
 * comparing FullName with the given path. Each one catches exceptions and logs them through
 * GlobalDS.DebugException, and returns an empty or false result when Word is unavailable. Instance
 * rebuilds the wrapper whenever the previous attempt got no Word object.
 */
using System;
using System.Diagnostics;
using System.Reflection;
using System.IO;
using System.Windows.Forms;
using StuffItActionUI.WinWord.Interop;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    sealed class MSWordApp : IDocuments
    {
        /// <summary>
        /// Null when neither source supplied a Word object. Each method checks it before use.
        /// </summary>
        private readonly StuffItActionUI.WinWord.Interop.Application wordApplication;
        /// <summary>
        /// The ApplicationObject it holds decides which Word instance the constructor wraps.
        /// </summary>
        private readonly GlobalDS globals = GlobalDS.Instance;

        private static MSWordApp instance;

        static MSWordApp()
        {
        }

        private MSWordApp()
        {
            try
            {
                wordApplication = globals.ApplicationObject != null ?
                    (StuffItActionUI.WinWord.Interop.Application)globals.ApplicationObject :
                    (StuffItActionUI.WinWord.Interop.Application)System.Runtime.InteropServices.Marshal.GetActiveObject(ApplicationSettingsManager.WordApplication);
            }
            catch (Exception e)
            {
                // When no Word instance is available the methods return their empty results instead
                // of throwing, and the next Instance access tries again.
                wordApplication = null;
                GlobalDS.DebugException(e);
            }

            // Word is shown as soon as it is wrapped, not only when a document is opened.
            if (wordApplication != null)
                wordApplication.Visible = true;
        }

        public static MSWordApp Instance
        {
            get
            {
                lock ("MSWordInstance")
                {
                    // A wrapper without Word is replaced on each access, so a Word instance
                    // started later is picked up. While Word stays unavailable, each access logs
                    // another exception.
                    if (instance == null || instance.wordApplication == null)
                        instance = new MSWordApp();
                }
                return instance;
            }
        }

        public string[] GetAllOpenDocuments()
        {
            // Starts as a zero-length array, so no Word object, or an exception before sizing,
            // returns an empty result.
            string[] files = new string[0];
            int count = 0;
            try
            {
                if (wordApplication != null && wordApplication.Documents != null)
                {
                    files = new string[wordApplication.Documents.Count];
                    foreach (Document doc in wordApplication.Documents)
                    {
                        files[count] = doc.FullName;
                        count++;
                    }
                }
            }
            catch (Exception e)
            {
                // If enumeration throws partway, the entries not yet filled stay null in the array
                // that is returned.
                GlobalDS.DebugException(e);
            }

            return files;
        }

        public void SaveDocument(string fileName)
        {
            try
            {
                if (wordApplication != null && wordApplication.Documents != null)
                {
                    foreach (Document doc in wordApplication.Documents)
                    {
                        // The match is an exact, case-sensitive string comparison, so a path
                        // written differently finds no document and nothing is saved.
                        if (doc.FullName.Equals(fileName))
                        {
                            doc.Save();
                            break;
                        }
                    }
                }
            }
            catch (Exception e)
            {
                GlobalDS.DebugException(e);
            }
        }

        public bool OpenDocument(string docName)
        {
            object fileName = docName;
            object readOnly = false;
            object Visible = true;
            // Word's Open takes every argument by reference as an object, and Missing.Value leaves
            // that option at Word's default. readOnly sits in the ReadOnly position, the third,
            // and Visible in the Visible position, the twelfth.
            object missing = System.Reflection.Missing.Value;
            bool opened = false;
            try
            {
                if (wordApplication != null && wordApplication.Documents != null)
                {
                    wordApplication.Visible = true;
                    // Success means Word returned a document object. A failure to open throws, is
                    // caught below and returns false.
                    if (wordApplication.Documents.Open(ref fileName,
                                ref missing, ref readOnly, ref missing, ref missing, ref missing,
                                ref missing, ref missing, ref missing, ref missing, ref missing,
                                ref Visible, ref missing, ref missing, ref missing, ref missing)
                            != null)
                    {
                        opened = true;
                    }
                }
            }
            catch (Exception e)
            {
                GlobalDS.DebugException(e);
            }

            return opened;
        }

        public string RenameDocument(string unSaved, int index)
        {
            string renamedFile = String.Empty;
            object missing = Missing.Value;
            try
            {
                if (GlobalDS.TemporaryFolder != null && wordApplication != null && wordApplication.Documents != null)
                {
                    object fileName;
                    foreach (Document doc in wordApplication.Documents)
                    {
                        if (doc.FullName.Equals(unSaved))
                        {
                            // Example: with TemporaryFolder "C:\Temp\work" and index 3, the
                            // document is saved as "C:\Temp\work\3".
                            fileName = Path.Combine(GlobalDS.TemporaryFolder, index.ToString());
                            doc.SaveAs(ref fileName, ref missing, ref missing, ref missing, ref missing, ref missing, ref missing,
                                       ref missing, ref missing, ref missing, ref missing, ref missing, ref missing, ref missing,
                                       ref missing, ref missing);

                            // FullName is read after SaveAs, so the value returned is the new path
                            // in the temporary folder; it is empty if nothing matched.
                            renamedFile = doc.FullName;
                            break;
                        }
                    }
                }
            }
            catch (Exception e)
            {
                GlobalDS.DebugException(e);
            }
            return renamedFile;
        }

        public string RenameDocument(string unSaved, string newName)
        {
            string renamedFile = String.Empty;
            object missing = Missing.Value;
            try
            {
                if (GlobalDS.TemporaryFolder != null && wordApplication != null && wordApplication.Documents != null)
                {
                    object fileName;
                    foreach (Document doc in wordApplication.Documents)
                    {
                        if (doc.FullName.Equals(unSaved))
                        {
                            // If newName is an absolute path, Path.Combine returns it unchanged,
                            // so the document is saved there instead of in the temporary folder.
                            fileName = Path.Combine(GlobalDS.TemporaryFolder, newName);
                            doc.SaveAs(ref fileName, ref missing, ref missing, ref missing, ref missing, ref missing, ref missing,
                                       ref missing, ref missing, ref missing, ref missing, ref missing, ref missing, ref missing,
                                       ref missing, ref missing);

                            // As in the int overload, FullName is read after SaveAs so the new
                            // path is returned.
                            renamedFile = doc.FullName;
                            break;
                        }
                    }
                }
            }
            catch (Exception e)
            {
                GlobalDS.DebugException(e);
            }
            return renamedFile;
        }

        public static IntPtr GetApplicationWindow()
        {
            // Static and independent of Instance. When several processes share the Word executable
            // name, the first element of the array is used.
            Process[] procs = Process.GetProcessesByName(ApplicationSettingsManager.WordExeName);
            // The handle of Word's main window, which is no Windows Forms control of this process;
            // IntPtr.Zero when no process with the Word executable name is running.
            return procs.Length > 0 ? procs[0].MainWindowHandle : IntPtr.Zero;
        }
    }
}
