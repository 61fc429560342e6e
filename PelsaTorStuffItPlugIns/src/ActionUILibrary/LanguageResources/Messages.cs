/*
 * Supplies the user-facing message texts as static properties that share one lazily built
 * instance. The constructor locates a .resx file in the folder returned by ResourcesPath, named
 * after the application's current culture tag. It gives every field an English default and then
 * replaces the values whose keys appear in that file. Every static property reads through
 * Instance, so the first read of any message loads the texts, and they stay fixed from then on.
 */
using System;
using System.IO;
using System.Resources;
using System.Collections;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary.LanguageResources
{
    public class Messages
    {
        #region Private Variables

        /// <summary>
        /// Created on first access through Instance; nothing in this class resets it.
        /// </summary>
        private static Messages instance;

        /// <summary>
        /// Static, but used only while the constructor runs and closed at its end.
        /// </summary>
        private static ResXResourceReader reader;

        /// <summary>
        /// One field per message. InitializeMessagesToDefault gives each field an English default,
        /// and ReadMessages can replace it with the file entry that has the matching key.
        /// </summary>
        private string applicationName;
        private string canNotFindPSExe;
        private string debugFailed;
        private string emailSubject;
        private string emptyStringError;
        private string invalidArchiveName;
        private string invalidCharsInArchiveName;
        private string invalidCharsInRootName;
        private string invalidDestinationError;
        private string invalidDiscLabel;
        private string invalidPasswordError;
        private string invalidPathName;
        private string invalidPortNumber;
        private string invalidResizeValue;
        private string invalidServerName;
        private string invalidStringError;
        private string invalidUserName;
        private string noFilesSelected;
        private string nullValueError;
        private string originalSignature;
        private string passwordConfirmNoMatch;
        private string saveProfile;
        private string selectArchiveTitle;
        private string selectDocumentsToAdd;
        private string selectProfile;
        private string unKnownError;

        #endregion Private Variables

        #region Constructor

        /// <summary>
        /// An explicit static constructor keeps the type from being marked beforefieldinit, so
        /// static initialization happens only when the type is first used.
        /// </summary>
        static Messages()
        {
        }

        /// <summary>
        /// Private, so Instance is the only way to build the messages.
        /// </summary>
        private Messages()
        {
            try
            {
                // Example: with culture tag "en-US" the file name is
                // "StuffItPlugIns.ActionUILibrary.en-US.resx" inside the resources folder.
                String MessageFilePath = Path.Combine(
                                              HelperWrapper.StuffItInstallPath.ResourcesPath(),
                                             String.Format("StuffItPlugIns.ActionUILibrary.{0}.resx", System.Windows.Forms.Application.CurrentCulture.IetfLanguageTag)
                                         );
                reader = new ResXResourceReader(MessageFilePath);
            }
            catch (Exception e)
            {
                // Null tells the steps below to keep the defaults and to skip Close. Errors while
                // reading the file itself are handled by ReadMessages instead.
                reader = null;
                GlobalDS.DebugException(e);
            }

            // Defaults come first, so a key that the file lacks keeps its default. When the file
            // is missing or reading throws, they overwrite every value that was read before the
            // failure.
            InitializeMessagesToDefault();
            if ((reader == null) || (!ReadMessages()))
            {
                InitializeMessagesToDefault();
            }

            // Nothing reads the file after construction, so the reader can be closed once the
            // values are copied into fields.
            if (reader != null)
                reader.Close();
        }

        #endregion Constructor

        #region Static Properties

        public static string CanNotFindPSExe
        {
            get
            {
                // Like every static property here, this goes through Instance, so whichever
                // message is read first triggers the file load.
                return Instance.canNotFindPSExe;
            }
        }

        /// <summary>
        /// Application Name value
        /// </summary>
        public static string ApplicationName
        {
            get
            {
                // The default comes from ApplicationSettingsManager.ApplicationName rather than a
                // fixed English string, and the file's ApplicationName key can replace it.
                return Instance.applicationName;
            }
        }

        /// <summary>
        /// Messages Instance
        /// </summary>
        public static Messages Instance
        {
            get
            {
                // The null check and the construction run under the lock, so two threads reading a
                // message at the same time build only one instance.
                lock ("MessagesInstance")
                {
                    if (instance == null)
                        instance = new Messages();
                }
                // Returned outside the lock. This is sound because the field only changes from
                // null to an instance and never back.
                return instance;
            }
        }

        /// <summary>
        /// DebugFailed value
        /// </summary>
        public static string DebugFailed
        {
            get
            {
                return Instance.debugFailed;
            }
        }

        /// <summary>
        /// Unknown Error value
        /// </summary>
        public static string UnKnownError
        {
            get
            {
                return Instance.unKnownError;
            }
        }

        /// <summary>
        /// Null Value Error value
        /// </summary>
        public static string NullValueError
        {
            get
            {
                return Instance.nullValueError;
            }
        }

        /// <summary>
        /// Invalid Password Error Message
        /// </summary>
        public static string InvalidPasswordError
        {
            get
            {
                return Instance.invalidPasswordError;
            }
        }

        /// <summary>
        /// Invalid destination error
        /// </summary>
        public static string InvalidDestinationError
        {
            get
            {
                return Instance.invalidDestinationError;
            }
        }

        /// <summary>
        /// Password not match with Confirm password
        /// </summary>
        public static string PasswordConfirmNotmatchingError
        {
            get
            {
                // The resource key for this text is PasswordConfirmNotmatching, which matches
                // neither this property's name nor the field's.
                return Instance.passwordConfirmNoMatch;
            }
        }

        /// <summary>
        /// Empty String error Message.
        /// </summary>
        public static string EmptyStringError
        {
            get
            {
                return Instance.emptyStringError;
            }
        }

        /// <summary>
        /// Invalid String Error Message
        /// </summary>
        public static string InvalidStringError
        {
            get
            {
                return Instance.invalidStringError;
            }
        }

        /// <summary>
        /// Invalid Disk Label
        /// </summary>
        public static string InvalidDiscLabel
        {
            get
            {
                return Instance.invalidDiscLabel;
            }
        }

        /// <summary>
        /// Invalid ServerName
        /// </summary>
        public static string InvalidServerName
        {
            get
            {
                return Instance.invalidServerName;
            }
        }

        /// <summary>
        /// Invalid Path name
        /// </summary>
        public static string InvalidPathName
        {
            get
            {
                return Instance.invalidPathName;
            }
        }

        /// <summary>
        /// Invalid User name
        /// </summary>
        public static string InvalidUserName
        {
            get
            {
                return Instance.invalidUserName;
            }
        }

        /// <summary>
        /// Invalid Port numbeer
        /// </summary>
        public static string InvalidPortNumber
        {
            get
            {
                return Instance.invalidPortNumber;
            }
        }

        /// <summary>
        /// Please save Profile. Current profile is edited.
        /// </summary>
        public static string SaveProfile
        {
            get
            {
                return Instance.saveProfile;
            }
        }

        /// <summary>
        /// Please select profile to update.
        /// </summary>
        public static string SelectProfile
        {
            get
            {
                return Instance.selectProfile;
            }
        }

        /// <summary>
        /// No Files Selected to Archive
        /// </summary>
        public static string NoFilesSelected
        {
            get
            {
                return Instance.noFilesSelected;
            }
        }

        /// <summary>
        /// Root name has invalid characters.
        /// </summary>
        public static string InvalidCharsInRootName
        {
            get
            {
                return Instance.invalidCharsInRootName;
            }
        }

        /// <summary>
        /// ArchiveName have invalid characters.
        /// </summary>
        public static string InvalidCharsInArchiveName
        {
            get
            {
                return Instance.invalidCharsInArchiveName;
            }
        }

        /// <summary>
        /// Invalid ArchiveName
        /// </summary>
        public static string InvalidArchiveName
        {
            get
            {
                return Instance.invalidArchiveName;
            }
        }

        /// <summary>
        /// Invalid Resize value.
        /// </summary>
        public static string InvalidResizeValue
        {
            get
            {
                return Instance.invalidResizeValue;
            }
        }

        /// <summary>
        /// Original Signature
        /// </summary>
        public static string OriginalSignature
        {
            get
            {
                // EmailFormData reads this value as its starting signature, so a resource file can
                // change what new emails carry.
                return Instance.originalSignature;
            }
        }

        /// <summary>
        /// Select Archive Title
        /// </summary>
        public static string SelectArchiveTitle
        {
            get
            {
                return Instance.selectArchiveTitle;
            }
        }

        /// <summary>
        /// Email Subject
        /// </summary>
        public static string EmailSubject
        {
            get
            {
                return Instance.emailSubject;
            }
        }

        /// <summary>
        /// Select Documents to Add.
        /// </summary>
        public static string SelectDocumentsToAdd
        {
            get
            {
                return Instance.selectDocumentsToAdd;
            }
        }

        #endregion Static Properties

        #region Private Methods

        /// <summary>
        /// Initializes all the messages with Default values.
        /// </summary>
        private void InitializeMessagesToDefault()
        {
            // These English texts apply where the resource file could not be read or lacks a key.
            applicationName = ApplicationSettingsManager.ApplicationName;
            // Every one of the 26 fields gets a value here, so each property returns text even
            // when the file is absent or unreadable.
            canNotFindPSExe = "Can not find Process Photoshop.exe";
            debugFailed = "Error! Debug Logging Failed!";
            unKnownError = "Unknown Error!";
            nullValueError = "Error! Null Value!";
            invalidPasswordError = "Please enter a valid password!";
            invalidDestinationError = "Error! Invalid Destination!";
            passwordConfirmNoMatch = "Error! Password is not matching with Confirm Password!";
            emptyStringError = "Error! Empty String!";
            invalidStringError = "Error! Invalid String!";
            invalidDiscLabel = "Error! Invalid Disc Label!";
            invalidServerName = "Error! Invalid Server name!";
            invalidPathName = "Error! Invalid Path name!";
            invalidUserName = "Error! Invalid User name!";
            invalidPortNumber = "Error! Invalid Port Number!";
            saveProfile = "Please save the profile first!";
            selectProfile = "Please! Select profile from list!";
            noFilesSelected = "Error! No Files Selected to Archive";
            invalidCharsInRootName = "Error! RootName has invalid characters";
            invalidCharsInArchiveName = "Error! ArchiveName has invalid characters";
            invalidArchiveName = "Error! Invalid ArchiveName";
            invalidResizeValue = "Error! Invalid Resize value";
            originalSignature = "The file attached to this email was compressed with Stuffit. Go to http://www.archiver.example/expander to download free expansion software.";
            selectArchiveTitle = "Select Archive";
            emailSubject = "Sending StuffIt X Documents";
            selectDocumentsToAdd = "Select Documents to Add";
        }

        /// <summary>
        /// Reads <filename>.resx file
        /// </summary>
        /// <returns>True, if succeeded, else False.</returns>
        private bool ReadMessages()
        {
            // checks resx file not found.
            if (reader == null)
                return false;

            // if true, continue with reading messages.
            bool success = true;
            try
            {
                // Read the messages.
                IDictionaryEnumerator id = reader.GetEnumerator();
                // Each entry is matched by its key. An exception from enumeration, or from a value
                // that is not a string failing the cast, stops reading at that entry.
                while (id.MoveNext())
                {
                    // Keys that are not listed here are ignored, and a key missing from the file
                    // leaves its field at the default.
                    switch ((string)id.Key)
                    {
                        // String switch matching is case-sensitive, so a key that differs only in
                        // case is ignored and its default stays.
                        case ("CanNotFindPSExe"):
                            this.canNotFindPSExe = (string)id.Value;
                            break;
                        // A file entry can also override the application name, which otherwise is
                        // the configured name.
                        case ("ApplicationName"):
                            this.applicationName = (string)id.Value;
                            break;
                        case ("DebugFailed"):
                            this.debugFailed = (string)id.Value;
                            break;
                        case ("UnKnownError"):
                            this.unKnownError = (string)id.Value;
                            break;
                        case ("NullValueError"):
                            this.nullValueError = (string)id.Value;
                            break;
                        case ("InvalidPasswordError"):
                            this.invalidPasswordError = (string)id.Value;
                            break;
                        case ("InvalidDestinationError"):
                            this.invalidDestinationError = (string)id.Value;
                            break;
                        case ("PasswordConfirmNotmatching"):
                            this.passwordConfirmNoMatch = (string)id.Value;
                            break;
                        case ("EmptyStringError"):
                            this.emptyStringError = (string)id.Value;
                            break;
                        case ("InvalidStringError"):
                            this.invalidStringError = (string)id.Value;
                            break;
                        case ("InvalidDiscLabel"):
                            this.invalidDiscLabel = (string)id.Value;
                            break;
                        case ("InvalidServerName"):
                            this.invalidServerName = (string)id.Value;
                            break;
                        case ("InvalidPathName"):
                            this.invalidPathName = (string)id.Value;
                            break;
                        case ("InvalidUserName"):
                            this.invalidUserName = (string)id.Value;
                            break;
                        case ("InvalidPortNumber"):
                            this.invalidPortNumber = (string)id.Value;
                            break;
                        case ("SaveProfile"):
                            this.saveProfile = (string)id.Value;
                            break;
                        case ("SelectProfile"):
                            this.selectProfile = (string)id.Value;
                            break;
                        case ("NoFilesSelected"):
                            this.noFilesSelected = (string)id.Value;
                            break;
                        case ("InvalidCharsInRootName"):
                            this.invalidCharsInRootName = (string)id.Value;
                            break;
                        case ("InvalidCharsInArchiveName"):
                            this.invalidCharsInArchiveName = (string)id.Value;
                            break;
                        case ("InvalidArchiveName"):
                            this.invalidArchiveName = (string)id.Value;
                            break;
                        case ("InvalidResizeValue"):
                            this.invalidResizeValue = (string)id.Value;
                            break;
                        // A localized signature read here becomes EmailFormData's initial and
                        // restorable signature.
                        case ("OriginalSignature"):
                            this.originalSignature = (string)id.Value;
                            break;
                        case ("SelectArchiveTitle"):
                            this.selectArchiveTitle = (string)id.Value;
                            break;
                        case ("EmailSubject"):
                            this.emailSubject = (string)id.Value;
                            break;
                        case ("SelectDocumentsToAdd"):
                            this.selectDocumentsToAdd = (string)id.Value;
                            break;
                    }
                }
            }
            catch (Exception e)
            {
                // The constructor treats false like a missing file and reapplies the defaults over
                // the values read before the failure.
                success = false;
                GlobalDS.DebugException(e);
            }
            return success;
        }
        #endregion Private Methods
    }
}
