/*
 * Prepares an archive job from the form selections held in shared singleton data objects, hands it
 * to an external command-line helper, and reports the result. Run renames the documents, and can
 * convert them to JPEG and resize them, or else use the selected files as they are. It can then
 * copy the resulting files into a new timestamped backup folder. It then writes a temporary INI
 * file, runs the helper on it, shows the helper's log in a message box and collects the archive
 * entries listed in the INI into globals.TargetArchives. The private steps share state through the
 * singletons and the iniFileName field, so CreateINIFile must run before InvokeHelperApplication
 * and GetAllTargetArchives.
 */
using System;
using System.Text;
using System.Windows.Forms;
using PelsaTor.StuffItPlugIns.DataStructures;
using System.IO;
using System.Diagnostics;
using HelperWrapper;
using System.Runtime.InteropServices;
using PelsaTorData;
using StuffItActionUI;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    /// <summary>
    /// Singletone Class to handle all the Data 
    /// </summary>
    public sealed class CompressionUtility
    {
        /// <summary>
        /// The constructor is public, so code can create instances other than the one Instance
        /// returns; every instance reads the same shared singleton data through its readonly
        /// fields.
        /// </summary>
        public CompressionUtility()
        { }

        static CompressionUtility()
        {
        }

        /// <summary>
        /// Created on first access through Instance and set back to null by Destroy.
        /// </summary>
        private static CompressionUtility instance;
        /// <summary>
        /// Path of the temporary INI file; it is null until CreateINIFile runs, and
        /// InvokeHelperApplication and GetAllTargetArchives read it afterwards.
        /// </summary>
        private string iniFileName;

        /// <summary>
        /// These references are read from the singletons once, when this object is constructed;
        /// after Destroy, the next Instance call builds a new object that reads them again.
        /// </summary>
        private readonly ChooseFilesFormData chooseFileData = ChooseFilesFormData.Instance;
        private readonly CompressionFormData compressionData = CompressionFormData.Instance;
        private readonly GlobalDS globals = GlobalDS.Instance;
        private readonly DestinationsFormData objoptionsData = DestinationsFormData.Instance;

        /// <summary>
        /// Win32 INI reader: it copies the value of a key in a section into the buffer, at most
        /// nSize characters including the terminating null, and returns the number of characters
        /// copied.
        /// </summary>
        [DllImport("kernel32.dll")]
        private static extern uint GetPrivateProfileString(
               string lpAppName,
               string lpKeyName,
               string lpDefault,
               StringBuilder lpReturnedString,
               uint nSize,
               string lpFileName);

        /// <summary>
        /// Get the only instance of this class. 
        /// Creates one if not created previously.
        /// </summary>
        public static CompressionUtility Instance
        {
            get
            {
                if (instance == null)
                {
                    instance = new CompressionUtility();
                }
                return instance;
            }
        }

        /// <summary>
        /// Destroy all the singleton class instance associated with this class. 
        /// </summary>
        public static void Destroy()
        {
            try
            {
                // The data singletons are destroyed first, and then the shared instance is
                // cleared. If any call throws, the exception is only logged, and the calls after
                // it are skipped, including the reset of instance.
                DestinationsFormData.Destroy();
                ChooseFilesFormData.Destroy();
                CompressionFormData.Destroy();
                GlobalDS.Destroy();
                
                lock ("CompressionUtilityInstance")
                {
                        instance = null;
                }
            }
            catch (Exception e)
            {
                GlobalDS.DebugException(e);
            }
        }

        /// <summary>
        /// Function to create the INI file required to invoke the helper application
        /// </summary> 
        /// <returns>Success/failure </returns>
        private bool CreateINIFile()
        {
            bool retStatus = true;

            try
            {
                // GetTempFileName creates a new empty file with a unique name on each call, so
                // every run writes to a fresh INI file; the same path is also stored in globals
                // and in the INI object.
                iniFileName = Path.GetTempFileName();
                globals.INIFileName = iniFileName;
                globals.iniFileObj.IniFileName = iniFileName;
                // A destination outside these four cases leaves ArchiveWizardType and
                // ArchiveKeepArchive at whatever values the shared INI object already held.
                switch (globals.Destination)
                {
                    case DestinationID.SaveToDisk:
                        globals.iniFileObj.ArchiveWizardType = 0;
                        globals.iniFileObj.ArchiveKeepArchive = true;
                        break;
                    case DestinationID.CreateFTPProfile:
                        globals.iniFileObj.ArchiveWizardType = 1;
                        globals.iniFileObj.ArchiveKeepArchive = FTPFormData.Instance.KeepArchiveAfterSend;
                        break;
                    case DestinationID.AttachToEmail:
                        globals.iniFileObj.ArchiveWizardType = 0;
                        globals.iniFileObj.ArchiveKeepArchive = EmailFormData.Instance.KeepArchiveAfterSend;
                        break;
                    case DestinationID.BurnCDDVD:
                        globals.iniFileObj.ArchiveWizardType = 3;
                        globals.iniFileObj.ArchiveKeepArchive = false; 
                        break;
                }

                // A DestinationIndex of 0 places the archive under BrowseString; any other index
                // places it under DefaultArchiveFolder. In both cases the name comes from
                // ArchiveName.
                if (compressionData.DestinationIndex.Equals(0))
                {
                    compressionData.archiveName = "";
                    globals.iniFileObj.ArchiveInfoName = Path.Combine(compressionData.BrowseString,compressionData.ArchiveName);
                }
                else
                {
                    globals.iniFileObj.ArchiveInfoName = Path.Combine(compressionData.DefaultArchiveFolder,compressionData.ArchiveName );
                }
                globals.iniFileObj.ArchiveInfoEncrypt = compressionData.Encrypt;
                globals.iniFileObj.ArchiveInfoPassword = compressionData.Passowrd;
                // The mapping is inverted: form index 0 writes format 1, and any other index
                // writes format 0.
                if (compressionData.FormatIndex.Equals(0))
                {
                    globals.iniFileObj.ArchiveInfoFormat = 1;
                }
                else
                {
                    globals.iniFileObj.ArchiveInfoFormat = 0;
                }
                // From here the values are fixed and written the same way on every run; only the
                // default compress folder and the destination-specific keys below come from user
                // data.
                globals.iniFileObj.ArchiveInfoOneArchivePerItem =false;
                globals.iniFileObj.ArchiveInfoSegmentSize = 0;
                globals.iniFileObj.FormatMakeIndex = false;
                globals.iniFileObj.FolderFilterFolderFilterState = false;
                globals.iniFileObj.FolderFilterMask = string.Empty;
                globals.iniFileObj.FolderFilterByDate = false;
                globals.iniFileObj.SitxCompressionMethod = 5;
                globals.iniFileObj.SitxCompressionLevel = 1;
                globals.iniFileObj.SitxCompressionMemory = 22;
                globals.iniFileObj.SitxEncryptionMethod = 1;
                globals.iniFileObj.SitxUseOptimizers = false;
                globals.iniFileObj.SitxUseBlockMode = true;
                globals.iniFileObj.SitxRedundancyLevel = 0;
                globals.iniFileObj.SitxTextEncoding = 0;
                globals.iniFileObj.SitxEmbedJPGThumbnails = true;
                globals.iniFileObj.SitxZipRecompression = false;
                globals.iniFileObj.ZipCompressionMethod = 1;
                globals.iniFileObj.ZipCompressionLevel = 6;
                globals.iniFileObj.ZipEncryptionMethod = 1;
                globals.iniFileObj.BZipCompressionLevel = 5;
                globals.iniFileObj.GZipCompressionLevel = 6;
                globals.iniFileObj.AppOptionsUseEncryption = false;
                globals.iniFileObj.AppOptionsDeleteSrc = false;
                globals.iniFileObj.AppOptionsCompressOrig = true;
                globals.iniFileObj.AppOptionsCompressArcs = false;
                globals.iniFileObj.AppOptionsForkHandling = 0;
                globals.iniFileObj.AppOptionsAddConflictMethod = 7;
                globals.iniFileObj.AppOptionsAddMergeContents = true;
                globals.iniFileObj.AppOptionsCompressFolderMethod = 0;
                globals.iniFileObj.AppOptionsDefaultCompressFolder = compressionData.DefaultArchiveFolder;

                // The FTP keys are set only for the FTP destination and the burn keys only for the
                // burn destination; otherwise those properties keep whatever the shared INI object
                // held before.
                if (globals.Destination.Equals(DestinationID.CreateFTPProfile))
                {
                    globals.iniFileObj.FTPProfile = objoptionsData.FtpProfile;
                    globals.iniFileObj.AddMD5FileToFTP = objoptionsData.AddMD5ToFTP;
                }
                
                if (globals.Destination.Equals(DestinationID.BurnCDDVD))
                {
                    globals.iniFileObj.BurnDeviceLetter = objoptionsData.BurnDeviceLetter;
                    globals.iniFileObj.BurnSafeSpeed = objoptionsData.BurnSafeSpeed;
                    globals.iniFileObj.BurnLabel = objoptionsData.BurnLabel;
                    globals.iniFileObj.BurnAppendable = objoptionsData.BurnAppendable;
                    globals.iniFileObj.BurnPreEraseRW = objoptionsData.BurnPreEraseRW;
                    globals.iniFileObj.BurnRename = objoptionsData.BurnRename;
                }
                // Run fills ConvertedDocs before this method is called: with converted JPEGs plus
                // unconverted originals, or with the selected files when no conversion is done.
                foreach (string s in compressionData.ConvertedDocs)
                {
                    globals.iniFileObj.AddFile(s);
                }

                // An exception at any point makes this method return false. Run then skips the
                // helper because of the && in its condition.
                globals.iniFileObj.SaveINIFile();
            }
            catch (Exception e)
            {
                retStatus = false;
                GlobalDS.DebugException(e);
            }
            return retStatus;
        }

        /// <summary>
        /// Function to invoke the helper application with the created INI file
        /// as the parameter.
        /// </summary>
        /// <returns>Success/failure </returns>
        private bool InvokeHelperApplication()
        {
            bool retStatus = true;
            try
            {
                // The helper gets -s and the quoted INI path, for example -s "C:\Temp\tmp1A.tmp";
                // the quotes keep a path that contains spaces as one argument.
                using (Process p = Process.Start(CmdLinePath.GetCmdLinePath(), string.Format("-s \"{0}\"", iniFileName)))
                {
                    // This blocks the calling thread until the helper exits, so the log and the
                    // INI are read only after the helper has finished with them.
                    p.WaitForExit();
                    // The log is shown for zero and non-zero exit codes alike. ReadLogFile handles
                    // its own errors, so this method returns true whenever the launch itself did
                    // not throw.
                    ReadLogFile(globals.iniFileObj.IniFileName, p.ExitCode);
                }
            }
            catch (Exception e)
            {
                retStatus = false;
                GlobalDS.DebugException(e);
            }
            return retStatus;
        }

        /// <summary>
        /// Function to read the log file and display the appropriate message.
        /// </summary>
        /// <param name="iniFileName">INI file name to read the logfile name</param>
        /// <param name="exitCode">Exit code to determin the failure/success</param>
        private void ReadLogFile(string iniFileName, int exitCode)
        {
            string logFile = string.Empty;
            string logPath = string.Empty;
            string folder = string.Empty;
            string logFileData = string.Empty;
            string fullLogFilePath = string.Empty;
            // The buffer holds 255 characters, so a longer LogFile value is cut short.
            uint nSize = 255;
            try
            {

                StringBuilder logFielName = new StringBuilder((int)nSize);

                // A null default makes the call return an empty string when the key is missing,
                // which gives a log name of just ".log".
                GetPrivateProfileString(
                                    "CmdLine",
                                    "LogFile",
                                    null,
                                    logFielName,
                                    nSize,
                                    iniFileName);
                logFile = logFielName.ToString().Trim();
                // Only the text before the first null character is kept, in case the buffer holds
                // anything past the terminator.
                logFile = logFile.Split(new Char[] { '\0' })[0];
                folder = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
                logPath = Path.Combine(folder, "PelsaTor");
                logPath = Path.Combine(logPath, "Logs");
                // The helper's log is read from LocalApplicationData\PelsaTor\Logs. A LogFile
                // value of "run1" gives ...\PelsaTor\Logs\run1.log.
                logFile = logFile + ".log";
                fullLogFilePath = Path.Combine(logPath, logFile);

                using (StreamReader logReader = new StreamReader(fullLogFilePath))
                {
                    while (!logReader.EndOfStream)
                    {
                        logFileData = logReader.ReadToEnd();
                    }
                }
                // Cleanup for display: every hyphen is removed, the text is trimmed, and double
                // spaces are collapsed in a single pass. For example, "--- Done  ok ---" becomes "
                // Done  ok " and then "Done ok"; a run of four spaces only shrinks to two.
                logFileData = logFileData.Replace("-", string.Empty);
                logFileData = logFileData.Trim();
                logFileData = logFileData.Replace("  ", " ");
                // A non-zero exit code shows the log with a stop icon; zero shows it as
                // information.
                if (exitCode != 0)
                {
                    MessageBox.Show(logFileData, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Stop);
                }
                else
                {
                    MessageBox.Show(logFileData, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception e)
            {
                // A missing or unreadable log is only logged for debugging, and the user sees no
                // message box.
                GlobalDS.DebugException(e);
            }
        }

        /// <summary>
        /// Convert all the documents in Choose files to JPEG.
        /// </summary>
        /// <returns>Success/failure </returns>
        private bool ConvertAllDocuments()
        {
            bool retStatus;
            try
            {
                // The three branches do the same work with different interop types. Any
                // ApplicationID that is neither of the first two falls into the last branch.
                if (globals.ApplicationID.Equals(ApplicationID.PhotoShopCS2))
                {
                    StuffItActionUI.PhotoshopCS2.Interop.JPEGSaveOptionsClass jpgOptions = new StuffItActionUI.PhotoshopCS2.Interop.JPEGSaveOptionsClass();
                    jpgOptions.Quality = compressionData.Quality;
                    string tempfolder = GlobalDS.TemporaryFolder;
                    ConvertToJPEG convert = new ConvertToJPEG(jpgOptions);
                    for (int i = 0; i < chooseFileData.OpenDocuments.Count; i++)
                    {
                        // Entries that are not strings become null, and FileInfo then throws; the
                        // outer catch ends the whole conversion with false and keeps the files
                        // already converted.
                        FileInfo currentFile = new FileInfo(chooseFileData.OpenDocuments[i] as string);
                        // The target name is the source name with its extension replaced by
                        // _index.jpg. For example, item 2, C:\pics\cat.psd, with the temp folder
                        // T:\tmp gives T:\tmp\cat_2.jpg; the index keeps same-named files from
                        // different folders apart.
                        string dstpath = Path.Combine(tempfolder, currentFile.Name);
                        string compareExtension = currentFile.Extension;
                        // A file without an extension has an empty Extension, which EndsWith
                        // always matches. Nothing is cut in that case, so cat with index 2 gives
                        // cat_2.jpg.
                        if (dstpath.EndsWith(compareExtension))
                        {
                            int length = dstpath.Length - compareExtension.Length;
                            string tempvalue = string.Format("{0}_{1}.jpg", dstpath.Substring(0, length), i);
                            // A document that fails to convert is not recorded here, so
                            // AddNonConvertedDocs later adds its original instead.
                            if ((convert.ConvertFile(chooseFileData.OpenDocuments[i] as string, tempvalue)))
                            {
                                compressionData.ConvertedDocs.Add(tempvalue);
                                // ConvertedSources records the original path so that
                                // AddNonConvertedDocs can tell which selected files already have a
                                // JPEG.
                                compressionData.ConvertedSources.Add(chooseFileData.OpenDocuments[i]);
                            }
                        }
                    }
                }
                else if (globals.ApplicationID.Equals(ApplicationID.PhotoShopCS3))
                {
                    StuffItActionUI.PhotoshopCS3.Interop.JPEGSaveOptionsClass jpgOptions = new StuffItActionUI.PhotoshopCS3.Interop.JPEGSaveOptionsClass();
                    jpgOptions.Quality = compressionData.Quality;
                    string tempfolder = GlobalDS.TemporaryFolder;
                    PelsaTor.StuffItPlugIns.ActionUILibraryCS3.ConvertToJPEG convert = new PelsaTor.StuffItPlugIns.ActionUILibraryCS3.ConvertToJPEG(jpgOptions);
                    for (int i = 0; i < chooseFileData.OpenDocuments.Count; i++)
                    {
                        FileInfo currentFile = new FileInfo(chooseFileData.OpenDocuments[i] as string);
                        string dstpath = Path.Combine(tempfolder, currentFile.Name);
                        string compareExtension = currentFile.Extension;
                        if (dstpath.EndsWith(compareExtension))
                        {
                            int length = dstpath.Length - compareExtension.Length;
                            string tempvalue = string.Format("{0}_{1}.jpg", dstpath.Substring(0, length), i);
                            if ((convert.ConvertFile(chooseFileData.OpenDocuments[i] as string, tempvalue)))
                            {
                                compressionData.ConvertedDocs.Add(tempvalue);
                                compressionData.ConvertedSources.Add(chooseFileData.OpenDocuments[i]);
                            }
                        }
                    }
                }
                else
                {
                    StuffItActionUI.PhotoshopCS4.Interop.JPEGSaveOptionsClass jpgOptions = new StuffItActionUI.PhotoshopCS4.Interop.JPEGSaveOptionsClass();
                    jpgOptions.Quality = compressionData.Quality;
                    string tempfolder = GlobalDS.TemporaryFolder;
                    PelsaTor.StuffItPlugIns.ActionUILibraryCS4.ConvertToJPEG convert = new PelsaTor.StuffItPlugIns.ActionUILibraryCS4.ConvertToJPEG(jpgOptions);
                    for (int i = 0; i < chooseFileData.OpenDocuments.Count; i++)
                    {
                        FileInfo currentFile = new FileInfo(chooseFileData.OpenDocuments[i] as string);
                        string dstpath = Path.Combine(tempfolder, currentFile.Name);
                        string compareExtension = currentFile.Extension;
                        if (dstpath.EndsWith(compareExtension))
                        {
                            int length = dstpath.Length - compareExtension.Length;
                            string tempvalue = string.Format("{0}_{1}.jpg", dstpath.Substring(0, length), i);
                            if ((convert.ConvertFile(chooseFileData.OpenDocuments[i] as string, tempvalue)))
                            {
                                compressionData.ConvertedDocs.Add(tempvalue);
                                compressionData.ConvertedSources.Add(chooseFileData.OpenDocuments[i]);
                            }
                        }
                    }

                }
                // True even if some files did not convert; only an exception produces false.
                retStatus = true;
            }
            catch (Exception e)
            {
                retStatus = false;
                GlobalDS.DebugException(e);
            }
            return retStatus;
        }

        /// <summary>
        /// Resize all the documents in the Choose Files.
        /// </summary>
        /// <returns>Success/failure </returns>
        private bool ResizeAllDocuments()
        {
            bool returnstatus;

            try
            {
                if (globals.ApplicationID.Equals(ApplicationID.PhotoShopCS2))
                {
                    // Only ConvertedDocs is resized, and at this point it holds just the new
                    // JPEGs, because AddNonConvertedDocs runs after resizing. ResizeIndex is cast
                    // directly to the DocumentsDimention enum.
                    ResizeDocuments resize = new ResizeDocuments((DocumentsDimention)compressionData.ResizeIndex, compressionData.ResizeTo);
                    resize.ResizeFiles(compressionData.ConvertedDocs);
                }
                else if (globals.ApplicationID.Equals(ApplicationID.PhotoShopCS3))
                {
                    PelsaTor.StuffItPlugIns.ActionUILibraryCS3.ResizeDocuments resize = new PelsaTor.StuffItPlugIns.ActionUILibraryCS3.ResizeDocuments((DocumentsDimention)compressionData.ResizeIndex, compressionData.ResizeTo);
                    resize.ResizeFiles(compressionData.ConvertedDocs);
                }
                else
                {
                    PelsaTor.StuffItPlugIns.ActionUILibraryCS4.ResizeDocuments resize = new PelsaTor.StuffItPlugIns.ActionUILibraryCS4.ResizeDocuments((DocumentsDimention)compressionData.ResizeIndex, compressionData.ResizeTo);
                    resize.ResizeFiles(compressionData.ConvertedDocs);

                }
                returnstatus = true;
            }
            catch (Exception e)
            {
                returnstatus = false;
                GlobalDS.DebugException(e);
            }
            return returnstatus;
        }

        /// <summary>
        /// Add the orignal files if all the documents in the Choose Files are not converted.
        /// </summary>
        private void AddNonConvertedDocs()
        {
            // This walks SelectedFiles, whereas conversion walks OpenDocuments, so any selected
            // file without a matching entry in ConvertedSources is archived unchanged. Contains
            // compares strings by value and is case-sensitive, so the same path in different case
            // counts as a different file.
            foreach (object oitem in chooseFileData.SelectedFiles)
            {
                if (!compressionData.ConvertedSources.Contains(oitem))
                {
                    compressionData.ConvertedDocs.Add(oitem);
                }
            }
        }

        /// <summary>
        /// Retrieves the names of archives targeted for conversion
        /// </summary>
        /// <returns>Success/failure</returns>
        private bool GetAllTargetArchives()
        {
            bool retStatus = true;
            try
            {
                // The INI is read as plain text after the helper has exited, so any entries the
                // helper wrote into it are included.
                using (TextReader iniReader = new StreamReader(iniFileName))
                {
                    string archiveFieldName;
                    string line;
                    archiveFieldName = ApplicationSettingsManager.IniArchiveFieldName;
                    // Skips lines until one equals IniArchiveFieldName exactly. The archive entries
                    // are the lines that follow it, up to the first empty line or end of file. A file
                    // without that line ends the search at its end, and the list comes out empty.
                    do
                    {
                        line = iniReader.ReadLine();
                    }
                    while (line != null && archiveFieldName != line);
                    // The list is cleared only after the header line has been searched for. If reading
                    // fails before that, the previous list stays.
                    globals.TargetArchives.Clear();
                    while (true)
                    {
                        string archiveEntry = iniReader.ReadLine();
                        if (string.IsNullOrEmpty(archiveEntry))
                        {
                            break;
                        }
                        // Keeps the text after the first '='. For example, Archive1=C:\out\a.zip
                        // gives C:\out\a.zip; a line with no '=' gives IndexOf of -1, so the
                        // substring starts at 0 and the whole line is kept.
                        globals.TargetArchives.Add(archiveEntry.Substring((archiveEntry.IndexOf("=")) + 1));
                    }
                }
            }
            catch (Exception e)
            {
                GlobalDS.DebugException(e);
                retStatus = false;
            }
            return retStatus;
        }

		/// <summary>
		/// Function to Converts the documents, rename them and 
		/// invoke the Helper application.
		/// </summary>
		/// <returns>Success/failure </returns>
		public bool Run(bool moveToBackup, string backupFolderPath)
		{
            bool retStatus = true;
            try
            {
                // Renaming is applied on every run, before any conversion or backup.
                RenameDocuments rename = new RenameDocuments();
                rename.ApplyRename();
                // With conversion on, ConvertedDocs ends up holding the JPEGs followed by the
                // originals of files that were not converted; with conversion off, the selected
                // files are archived as they are.
                if (compressionData.Convert)
                {
                    retStatus = ConvertAllDocuments();
                    
                    if (compressionData.Resize)
                    {
                        // The &= keeps an earlier conversion failure while still recording a
                        // resize failure; resizing is attempted either way.
                        retStatus &= ResizeAllDocuments();
                    }
                    AddNonConvertedDocs();
                }
                else
                {
                    compressionData.ConvertedDocs = chooseFileData.SelectedFiles;
                }
                // The backup copies the files that will be archived, meaning converted JPEGs and
                // unconverted originals, and it happens before the INI is written.
                if (moveToBackup)
                {
                    if (!Directory.Exists(backupFolderPath))
                    {
                        Directory.CreateDirectory(backupFolderPath);
                    }

                    // Checked again because CreateDirectory may not have produced the folder; if
                    // the folder does not exist, the backup is skipped without affecting the
                    // result.
                    if (Directory.Exists(backupFolderPath))
                    {
                        // The folder name is a 4-digit year, then 2-digit month, day, hour, minute
                        // and second, then one digit for tenths of a second, making 15 digits; for
                        // example, 987 milliseconds gives the digit 9. Each part reads
                        // DateTime.Now separately.
                        string currentDateTimeString = string.Format("{0,4:D4}{1,2:D2}{2,2:D2}{3,2:D2}{4,2:D2}{5,2:D2}{6, 1:D1}", DateTime.Now.Year, DateTime.Now.Month,
                       DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second, DateTime.Now.Millisecond / 100);
                        string backupDir = string.Format("{0}\\{1}", backupFolderPath, currentDateTimeString);

                        int index = 1;
                        // If that folder already exists, _1, _2 and so on are appended to the
                        // timestamp until the name is free.
                        while (Directory.Exists(backupDir))
                        {
                            backupDir = string.Format("{0}\\{1}_{2}", backupFolderPath, currentDateTimeString, index);
                            ++index;
                        }
                        Directory.CreateDirectory(backupDir);

                        foreach (object oConverted in compressionData.ConvertedDocs)
                        {
                            try
                            {
                                string srcDocName = (string)oConverted;
                                // Missing files are skipped. A non-string entry throws on the
                                // cast, and the inner catch handles it for that file only.
                                if (!File.Exists(srcDocName))
                                {
                                    continue;
                                }
                                FileInfo srcDoc = new FileInfo(srcDocName);

                                string DstDocPath = Path.Combine(backupDir, srcDoc.Name);
                                string name = srcDoc.Name;
                                // The name is split at the last dot, so photo.v2.jpg gives
                                // photo.v2 and .jpg. A clash then produces photo.v2_1.jpg,
                                // photo.v2_2.jpg, and so on.
                                int pos = name.LastIndexOf(".");
                                string fileExt = string.Empty;
                                string fileName = name;
                                if (pos != -1)
                                {
                                    fileName = name.Substring(0, pos);
                                    fileExt = srcDoc.Extension;
                                }
                                int ctr = 1;
                                while (File.Exists(DstDocPath))
                                {
                                    DstDocPath = Path.Combine(backupDir, string.Format("{0}_{1}{2}", fileName, ctr, fileExt));
                                    ++ctr;
                                }
                                File.Copy(srcDocName, DstDocPath, true);
                            }
                            catch (Exception e)
                            {
                                // A failure to copy one file is logged and never changes the value
                                // Run returns.
                                GlobalDS.DebugException(e);
                            }
                        }
                    }
                }
                // The && means the helper runs only if the INI was written, and the archive list
                // is read only if both steps succeeded.
                if (CreateINIFile() && InvokeHelperApplication())
                {
                    retStatus &= GetAllTargetArchives();
                }
                else
                {
                    retStatus = false;
                }
            }
            catch (Exception e)
            {
                retStatus = false;
                GlobalDS.DebugException(e);
            }
            // False when a conversion, the INI, the helper's launch or its archive list failed.
            return retStatus;
		}
    }
}
