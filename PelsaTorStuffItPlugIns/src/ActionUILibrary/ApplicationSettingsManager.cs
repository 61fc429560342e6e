/*
 * Loads a fixed set of string settings from the application's appSettings through
 * AppSettingsReader and exposes them as static read-only properties: an application name,
 * application identifiers and executable names for Excel, Word, PowerPoint and Photoshop, an
 * archive field name, and three file names. Every static property goes through Instance, so the
 * first read of any one of them builds the single shared object and performs all the reads at
 * once. Values are fixed after construction, because the fields are readonly and nothing reloads
 * them.
 */
using System.Configuration;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    public class ApplicationSettingsManager
    {
        #region Constructor_Destructor

        /// <summary>
        /// Private by default, so Instance is the only way to build one. The keys are read one
        /// after another, and AppSettingsReader.GetValue throws when a key is absent from
        /// appSettings.
        /// </summary>
        ApplicationSettingsManager()
        {

            // The reads are all-or-nothing: if any one throws, the catch below overwrites every
            // field with its built-in default, including values already read successfully. For
            // example, if ApplicationName and the Excel keys exist but WordApplicationName is
            // missing, ApplicationName still ends up as the default text rather than the
            // configured one.
            try
            {
                // The reader has to exist before the Read* helpers run, since each of them calls
                // GetValue on this field.
                this.reader = new AppSettingsReader();

                this.applicationName = this.ReadApplicationName();

                this.excelApplicationName = this.ReadExcelApplicationName();

                this.wordApplicationName = this.ReadWordApplicationName();
                this.powerPointApplicationName = this.ReadPowerPointApplicationName();
                this.photoshopApplicationName = this.ReadPhotoshopApplicationName();

                this.iniArchiveFieldName = this.ReadINIArchiveFieldName();
                this.photoshopExeName = this.ReadPhotoshopExeName();
                this.excelExeName = this.ReadExcelExeName();
                this.wordExeName = this.ReadWordExeName();
                this.powerPointExeName = this.ReadPowerPointExeName();

                this.compressionFile = this.ReadCompressionFile();
                this.debugLogFile = this.ReadDebugLogFile();

                this.licenseFile = this.ReadLicenseFile();
            }
            catch
            {
                // Defaults used when the configuration cannot be read. The reader field may still
                // hold the object created above, but it is not used after construction.
                this.applicationName = "StuffIt Plug-Ins";

                this.excelApplicationName = "Excel.Application";

                this.wordApplicationName = "Word.Application";
                this.powerPointApplicationName = "PowerPoint.Application";
                this.photoshopApplicationName = "Photoshop.Application";

                this.photoshopExeName = "Photoshop";

                this.iniArchiveFieldName = "[ArcNames]";
                this.excelExeName = "EXCEL";
                this.wordExeName = "WORD";
                this.powerPointExeName = "POWER";

                this.compressionFile = "Compression";
                this.debugLogFile = "DebugLogFile";

                this.licenseFile = "License.html";
            }
        }

        #endregion

        #region private_membervariables

        /// <summary>
        /// The empty-string initializer never survives, because both the try path and the catch
        /// path of the constructor assign this field.
        /// </summary>
        private readonly string applicationName = string.Empty;

        private readonly string excelApplicationName;
        private readonly string excelExeName;

        private readonly string iniArchiveFieldName;

        private readonly string photoshopApplicationName;
        private readonly string photoshopExeName;

        private readonly string powerPointApplicationName;
        private readonly string powerPointExeName;

        /// <summary>
        /// Used only by the private Read* helpers, which are called solely from the constructor.
        /// </summary>
        private readonly AppSettingsReader reader;
        private readonly string wordApplicationName;
        private readonly string wordExeName;

        readonly string compressionFile;
        readonly string debugLogFile;

        readonly string licenseFile;

        #endregion

        #region Properties_Methods

        /// <summary>
        /// Created lazily by Instance and never reset, so the settings are read once for the
        /// lifetime of the class.
        /// </summary>
        static ApplicationSettingsManager instance = null;

        public static ApplicationSettingsManager Instance
        {

            get
            {

                // Locking on a string literal works because literals are interned, so every call
                // locks the same object. The null check inside the lock lets only the first caller
                // construct the instance.
                lock ("ApplicationSettingsManagerInstance")
                {
                    if (instance == null)
                    {
                        instance = new ApplicationSettingsManager();
                    }
                }

                return instance;

            }
        }

        /// <summary>
        /// Each static property below reads through Instance, so whichever one is touched first
        /// triggers loading of all the settings.
        /// </summary>
        public static string ApplicationName
        {
            get { return Instance.applicationName; }
        }

        public static string ExcelApplication
        {
            get { return Instance.excelApplicationName; }
        }

        public static string WordApplication
        {
            get { return Instance.wordApplicationName; }
        }

        public static string PowerPointApplication
        {
            get { return Instance.powerPointApplicationName; }
        }

        public static string PhotoshopApplication
        {
            get { return Instance.photoshopApplicationName; }
        }

        public static string IniArchiveFieldName
        {
            get { return Instance.iniArchiveFieldName; }
        }

        public static string PhotoshopExeName
        {
            get { return Instance.photoshopExeName; }
        }

        public static string ExcelExeName
        {
            get { return Instance.excelExeName; }
        }

        public static string WordExeName
        {
            get { return Instance.wordExeName; }
        }

        public static string PowerPointExeName
        {
            get { return Instance.powerPointExeName; }
        }

        public static string CompressionFile
        {
            get { return Instance.compressionFile; }

        }

        public static string DebugLogFile
        {
            get { return Instance.debugLogFile; }

        }

        public static string LicenseFile
        {
            get { return Instance.licenseFile; }

        }


        /// <summary>
        /// Each helper fetches one appSettings key as a string and casts the result. A missing key
        /// makes GetValue throw, which the constructor turns into the full set of defaults.
        /// </summary>
        private string ReadApplicationName()
        {

            return (string)this.reader.GetValue("ApplicationName", typeof (string));
        }

        private string ReadExcelApplicationName()
        {
            return (string)this.reader.GetValue("ExcelApplicationName", typeof (string));
        }

        private string ReadWordApplicationName()
        {
            return (string)this.reader.GetValue("WordApplicationName", typeof (string));
        }

        private string ReadPowerPointApplicationName()
        {
            return (string)this.reader.GetValue("PowerPointApplicationName", typeof (string));
        }

        private string ReadPhotoshopApplicationName()
        {
            return (string)this.reader.GetValue("PhotoshopApplicationName", typeof (string));
        }

        private string ReadINIArchiveFieldName()
        {

            return (string)this.reader.GetValue("INIArchiveFieldName", typeof (string));
        }

        private string ReadPhotoshopExeName()
        {

            return (string)this.reader.GetValue("PhotoshopExeName", typeof (string));
        }

        private string ReadExcelExeName()
        {

            return (string)this.reader.GetValue("ExcelExeName", typeof(string));
        }

        private string ReadWordExeName()
        {

            return (string)this.reader.GetValue("WordExeName", typeof(string));
        }

        private string ReadPowerPointExeName()
        {

            return (string)this.reader.GetValue("PowerPointExeName", typeof(string));
        }

        private string ReadCompressionFile()
        {

            return
                (string)this.reader.GetValue
                ("CompressionFile", typeof(string));

        }

        private string ReadDebugLogFile()
        {

            return
                (string)this.reader.GetValue
                ("DebugLogFile", typeof(string));

        }


        private string ReadLicenseFile()
        {

            return
                (string)this.reader.GetValue
                ("LicenseFile", typeof(string));

        }

        #endregion
    }
}
