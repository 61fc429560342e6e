using System;
using System.Collections;
using System.IO;
using System.Windows.Forms;
using HelperWrapper;
using PelsaTor.StuffItPlugIns.ActionUILibraryCS3;
using PelsaTor.StuffItPlugIns.ActionUILibraryCS4;
using PelsaTor.StuffItPlugIns.DataStructures;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    /// <summary>
    /// Data shared by the library for one compression: the host, the chosen destination, the
    /// settings file for the command-line tool and the archives it made. Destroy starts afresh.
    /// </summary>
    internal sealed class GlobalDS
    {
        private static GlobalDS instance;

        private object applicationObject;
        private ApplicationID applicationID = ApplicationID.MSWord;
        private DestinationID destination = DestinationID.SaveToDisk;
        private string iniFileName = string.Empty;
        private readonly ArrayList targetArchives = new ArrayList();

        /// <summary>
        /// The settings written for the command-line tool; CreateINIFile fills it.
        /// </summary>
        public INIFileWrapClass iniFileObj = new INIFileWrapClass(string.Empty);

        private GlobalDS()
        {
        }

        public static GlobalDS Instance
        {
            get
            {
                lock ("GlobalDSInstance")
                {
                    if (instance == null)
                        instance = new GlobalDS();
                }
                return instance;
            }
        }

        public static void Destroy()
        {
            lock ("GlobalDSInstance")
            {
                instance = null;
            }
        }

        /// <summary>
        /// Process Id of Photoshop, kept with the other process-wide values in ApplicationGlobals.
        /// </summary>
        public static int PhotoshopPID
        {
            get { return ApplicationGlobals.Instance.PhotoshopPID; }
            set { ApplicationGlobals.Instance.PhotoshopPID = value; }
        }

        /// <summary>
        /// The folder where unsaved and converted documents are written; it is created on first
        /// use under the system's temporary folder.
        /// </summary>
        public static string TemporaryFolder
        {
            get
            {
                ApplicationGlobals globals = ApplicationGlobals.Instance;
                if (globals.TemporaryFolder == null)
                {
                    string folder = Path.Combine(Path.GetTempPath(), "StuffItPlugIns");
                    Directory.CreateDirectory(folder);
                    globals.TemporaryFolder = folder;
                }
                return globals.TemporaryFolder;
            }
            set { ApplicationGlobals.Instance.TemporaryFolder = value; }
        }

        /// <summary>
        /// Writes the exception to the library's debug log in the application data folder; when
        /// the log cannot be written, the user is told that logging failed.
        /// </summary>
        public static void DebugException(Exception e)
        {
            try
            {
                string logFile = Path.Combine(Instance.ApplicationDataPath, ApplicationSettingsManager.DebugLogFile);
                File.AppendAllText(logFile, string.Format("{0:u} {1}{2}", DateTime.Now, e, Environment.NewLine));
            }
            catch
            {
                MessageBox.Show(LanguageResources.Messages.DebugFailed);
            }
        }

        /// <summary>
        /// The user's folder for the library's own files (the stored configuration, the debug
        /// log); it is created when missing.
        /// </summary>
        public string ApplicationDataPath
        {
            get
            {
                string path = Path.Combine(
                    Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                    Path.Combine("PelsaTor", "StuffItPlugIns"));
                Directory.CreateDirectory(path);
                return path;
            }
        }

        /// <summary>
        /// The host's application object, handed in by the add-in.
        /// </summary>
        public object ApplicationObject
        {
            get { return applicationObject; }
            set { applicationObject = value; }
        }

        public ApplicationID ApplicationID
        {
            get { return applicationID; }
            set { applicationID = value; }
        }

        public DestinationID Destination
        {
            get { return destination; }
            set { destination = value; }
        }

        public string INIFileName
        {
            get { return iniFileName; }
            set { iniFileName = value; }
        }

        /// <summary>
        /// The archives that the command-line tool made, read back from the settings file.
        /// </summary>
        public ArrayList TargetArchives
        {
            get { return targetArchives; }
        }

        /// <summary>
        /// The documents of the host that ApplicationID names.
        /// </summary>
        public IDocuments Documents
        {
            get
            {
                switch (applicationID)
                {
                    case ApplicationID.MSExcel:
                        return ExcelApp.Instance;
                    case ApplicationID.MSPowerPoint:
                        return PowerPointApp.Instance;
                    case ApplicationID.PhotoShopCS2:
                        return PhotoShopApp.Instance;
                    case ApplicationID.PhotoShopCS3:
                        return PhotoShopCS3App.Instance;
                    case ApplicationID.PhotoShopCS4:
                        return PhotoShopCS4App.Instance;
                    default:
                        return MSWordApp.Instance;
                }
            }
        }
    }
}
