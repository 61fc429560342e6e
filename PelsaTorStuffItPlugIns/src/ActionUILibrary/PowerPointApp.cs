/*
 * Drives PowerPoint through its COM automation interface, with one shared instance for the whole
 * process. The constructor uses an application object already held in GlobalDS if there is one,
 * and otherwise attaches to a running PowerPoint. Once attached, it makes PowerPoint visible. If
 * neither source works, the field stays null and the next read of Instance tries again.
 * Presentations are found by exact comparison of full names. The rename overloads save a
 * presentation into GlobalDS.TemporaryFolder and report the name PowerPoint records for it
 * afterwards, leaving it open.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Diagnostics;
using System.IO;

using Microsoft.Office.Core;
using StuffItActionUI.Powerpoint.Interop;

using PowerPoint = StuffItActionUI.Powerpoint;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    internal sealed class PowerPointApp : IDocuments
    {

        #region Fields

        static PowerPointApp instance;

        /// <summary>
        /// Null when attaching failed; Instance treats such an instance as unusable and replaces
        /// it.
        /// </summary>
        private readonly PowerPoint.Interop.Application powerPointApplication;

        private readonly GlobalDS globals = GlobalDS.Instance;

        #endregion

        #region Constructor

        PowerPointApp()
        {
            try
            {
                // If GlobalDS.ApplicationObject holds something that is not a PowerPoint
                // Application, the cast throws, and the catch below leaves the field null.
                powerPointApplication = globals.ApplicationObject != null ? (PowerPoint.Interop.Application)globals.ApplicationObject :
                (PowerPoint.Interop.Application)Marshal.GetActiveObject(ApplicationSettingsManager.PowerPointApplication);
            }
            catch (Exception innerException)
            {
                powerPointApplication = null;
                
                GlobalDS.DebugException(innerException);
            }

            if (powerPointApplication != null)
            {
                powerPointApplication.Visible = MsoTriState.msoTrue;
            }

        }

        #endregion

        #region Singleton Instance

        /// <summary>
        /// Internal method for get the only instance of a class available.
        /// </summary>
        public static PowerPointApp Instance
        {
            get
            {
                lock ("PowerPointInstance")
                {
                    // A failed attach is retried: while PowerPoint is unavailable, each read
                    // builds a new PowerPointApp and logs the failure again.
                    if (instance == null || instance.powerPointApplication == null)
                        instance = new PowerPointApp();
                }
                return instance;
            }
        }

        #endregion

        #region Public Methods

        public string[] GetAllOpenDocuments()
        {
            string[] allDocs = new string[0];

            try
            {
                if (powerPointApplication != null && powerPointApplication.Presentations != null)
                {
                    // Sized from Count; there is no Name fallback, so if any FullName read throws,
                    // the catch returns the array with that slot and all later ones still null.
                    allDocs = new string[powerPointApplication.Presentations.Count];
                    int contr = 0;
                    foreach (Presentation pre in powerPointApplication.Presentations)
                    {
                        allDocs[contr] =  pre.FullName;
                        contr++;
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalDS.DebugException(ex);
            }

            return allDocs;
        }

        /// <summary>
        /// Opens the given document file.
        /// </summary>
        /// <param name="docName">Document File Name</param>
        /// <returns>Returns true if the document was opened.</returns>
        public bool OpenDocument(string docName)
        {
            MsoTriState readOnly = MsoTriState.msoFalse;
            bool openedSuccessfully = false;
            try
            {
                if (powerPointApplication != null && powerPointApplication.Presentations != null)
                {
                    powerPointApplication.Visible = MsoTriState.msoTrue;
                    // The arguments after the file name are ReadOnly, Untitled and WithWindow, so
                    // the file opens editable, titled by its file name, in its own window; success
                    // means a non-null Presentation came back.
                    if (powerPointApplication.Presentations.Open(docName, readOnly, MsoTriState.msoFalse, MsoTriState.msoTrue) != null)
                    {
                        openedSuccessfully = true;
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalDS.DebugException(ex);
            }

            return openedSuccessfully;
        }

        /// <summary>
        /// Save the given document. 
        /// </summary>
        public void SaveDocument(string fileName)
        {
            try
            {
                if (powerPointApplication != null && powerPointApplication.Presentations != null)
                {
                    foreach (Presentation oDocument in powerPointApplication.Presentations)
                    {
                        // Ordinal, case-sensitive match; a null fileName matches nothing, so
                        // nothing is saved, and only the first match is saved.
                        if (oDocument.FullName.Equals(fileName))
                        {
                            oDocument.Save();                       
                            break;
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
        /// Opens and Since the Unsaved document has no reference save it to some temporary location.
        /// </summary>
        /// <param name="unSaved"> Document Name that need to be saved.</param>
        /// <param name="index">Index to save with.</param>
        /// <returns>Returns the document name if successful or an empty string.</returns>
        public string RenameDocument(string unSaved,int index)
        {

            string fileName = string.Empty;

            try
            {

                // A null TemporaryFolder skips the save entirely and returns the empty string.
                if (GlobalDS.TemporaryFolder != null && powerPointApplication != null && powerPointApplication.Presentations != null)
                {
                    foreach (Presentation oDocument in powerPointApplication.Presentations)
                    {
                        // Matches on FullName, whereas the Photoshop overload matches on the bare
                        // Name.
                        if (oDocument.FullName.Equals(unSaved))
                        {
                            // No extension is added here: index 2 with TemporaryFolder C:\Temp is
                            // passed as C:\Temp\2. The third argument asks PowerPoint to embed
                            // TrueType fonts.
                            oDocument.SaveAs(Path.Combine(GlobalDS.TemporaryFolder,index.ToString()),
                            PowerPoint.Interop.PpSaveAsFileType.ppSaveAsDefault
                             , MsoTriState.msoCTrue);


                            // Read after SaveAs, so it reports the name PowerPoint now records for
                            // the presentation rather than the path passed in; unlike the
                            // Photoshop rename, the presentation stays open.
                            fileName = oDocument.FullName;
                            break;
                        }
                    }
                
                }

            }
            catch (Exception ex)
            {
                GlobalDS.DebugException(ex);
            }
            return fileName;
        }

        public string RenameDocument(string unSaved, string newName)
        {
            string fileName = string.Empty;

            try
            {

                if (GlobalDS.TemporaryFolder != null && powerPointApplication != null && powerPointApplication.Presentations != null)
                {
                    foreach (Presentation oDocument in powerPointApplication.Presentations)
                    {
                        if (oDocument.FullName.Equals(unSaved))
                        {
                            // newName is used as given, with no extension appended; a null newName
                            // makes Path.Combine throw, which is logged and yields the empty
                            // string.
                            string tempName = Path.Combine(GlobalDS.TemporaryFolder, newName);
                            oDocument.SaveAs(tempName,
                            PowerPoint.Interop.PpSaveAsFileType.ppSaveAsDefault
                             , MsoTriState.msoCTrue);

                            fileName = oDocument.FullName;
                            break;
                        }
                    }

                }

            }
            catch (Exception ex)
            {
                GlobalDS.DebugException(ex);
            }
            return fileName;
        }

        /// <summary>
        /// Returns the handle of the main window of the first PowerPoint process, or IntPtr.Zero
        /// when none runs.
        /// </summary>
        public static IntPtr GetApplicationWindow()
        {
            // Unlike the Photoshop version, it records no process Id, shows no message when
            // nothing is found, and lets exceptions from the process lookup reach the caller.
            Process[] procs = Process.GetProcessesByName(ApplicationSettingsManager.PowerPointExeName);
            return procs.Length > 0 ? procs[0].MainWindowHandle : IntPtr.Zero;
        }


        #endregion
    }
}
