/*
 * Holds the state of the compression options form as a shared singleton. Persisted options live in
 * a wrapped CompressionConfig that most properties read and write directly. The password, its
 * confirmation, the chosen action and the lists of converted items live only on this object.
 * Instance loads the wrapped configuration through CompressionConfig.GetConfiguration on first
 * use, SaveConfiguration hands that same wrapped object to PutConfiguration, and Destroy drops the
 * instance so the next access reloads it. The Validate methods check the encryption input and then
 * the destination, turn each problem into an Error object, and treat internal exceptions as no
 * error.
 */
using System;

using PelsaTor.StuffItPlugIns.ActionUILibrary.Configuration;

using PelsaTor.StuffItPlugIns.DataStructures;


namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    public class CompressionFormData : CompressionConfig
    {
        #region Constructor_Destructor

        /// <summary>
        /// Private, so Instance is the only creator. A null configuration is replaced by a fresh
        /// CompressionConfig so the forwarding properties never dereference null. Although the
        /// class derives from CompressionConfig, the forwarding properties work on this wrapped
        /// object, not on this object's own inherited state.
        /// </summary>
        CompressionFormData(CompressionConfig conf)
        {
            this.config = conf == null ? new CompressionConfig() : conf;

        }

        #endregion

        #region private_membervariables

        CompressionConfig config;

        /// <summary>
        /// Null means not yet resolved. DefaultArchiveFolder fills it on the first successful
        /// lookup and sets it back to null after a failure, so the lookup is retried.
        /// </summary>
        string defaultArchiveFolder = null;

        #endregion

        #region Properties

        static CompressionFormData instance = null;

        /// <summary>
        /// Lazily loads the saved configuration under a lock on an interned string literal. The
        /// setter bypasses the lock and can install any object, including null, which makes the
        /// next get load again.
        /// </summary>
        internal static CompressionFormData Instance
        {
            get
            {


                lock ("CompressionFormDataInstance")
                {
                    if (instance == null)
                    {
                        CompressionConfig c = CompressionConfig.GetConfiguration();

                        instance = new CompressionFormData(c);
                    }
                }

                return instance;


            }
            set { instance = value; }

        }
        /// <summary>
        /// The next Instance access builds a new object from a fresh GetConfiguration call, so
        /// edits made before this without SaveConfiguration are not carried over.
        /// </summary>
        internal static void Destroy()
        {
            lock ("CompressionFormDataInstance")
            {
                instance = null;
            }
        }


        string confirmString = string.Empty;

        System.Collections.ArrayList convertedDocs = new System.Collections.ArrayList();

        System.Collections.ArrayList convertedSources = new System.Collections.ArrayList();

        /// <summary>
        /// The password and its confirmation are kept here rather than in the wrapped
        /// configuration, so SaveConfiguration does not pass them on.
        /// </summary>
        string passowrdString = string.Empty;

        /// <summary>
        /// Starts as Close until UserAction is set.
        /// </summary>
        ActionID selectedAction = ActionID.Close;

        internal ActionID UserAction
        {
            get { return this.selectedAction; }
            set { this.selectedAction = value; }
        }

        internal bool Convert
        {
            get { return this.config.converToJPG; }
            set { this.config.converToJPG = value; }
        }

        internal int Quality
        {
            get { return this.config.qualityLevel; }
            set { this.config.qualityLevel = value; }
        }

        internal bool Resize
        {
            get { return this.config.resizeFiles; }
            set { this.config.resizeFiles = value; }
        }

        internal double ResizeTo
        {
            get { return this.config.resizeTo; }
            set { this.config.resizeTo = value; }
        }

        internal int ResizeIndex
        {
            get { return this.config.resizeIndex; }
            set { this.config.resizeIndex = value; }
        }

        /// <summary>
        /// The stored name is kept raw, and the getter adds the extension for the current format on
        /// every read. Format index 0 means .sitx and any other index means .zip, with a
        /// case-insensitive suffix check. For example, "Report" at index 0 gives "Report.sitx",
        /// "Backup.ZIP" at index 1 stays unchanged, and "Report.zip" at index 0 gives
        /// "Report.zip.sitx". A null or empty stored name yields an empty string.
        /// </summary>
        internal string ArchiveName
        {
            get
            {
                if (string.IsNullOrEmpty(this.config.archiveName))
                {
                    return string.Empty;
                }

                if (this.config.formatIndex.Equals(0))
                {
                    if (this.config.archiveName.EndsWith(".sitx", StringComparison.CurrentCultureIgnoreCase))
                    {
                        return this.config.archiveName;
                    }
                    else
                    {
                        return
                            string.Format("{0}.sitx", this.config.archiveName);
                    }
                }
                else
                {
                    if (this.config.archiveName.EndsWith(".zip", StringComparison.CurrentCultureIgnoreCase))
                    {
                        return this.config.archiveName;
                    }
                    else
                    {

                        return
                            string.Format("{0}.zip", this.config.archiveName);
                    }

                }

            }
            // Stores exactly what is given, with no extension added, so changing FormatIndex later
            // changes what the getter returns.
            set { this.config.archiveName = value; }
        }

        internal int FormatIndex
        {
            get { return this.config.formatIndex; }
            set { this.config.formatIndex = value; }
        }

        internal bool Encrypt
        {
            get { return this.config.encrypt; }
            set { this.config.encrypt = value; }
        }

        internal string Passowrd
        {
            get { return this.passowrdString; }
            set { this.passowrdString = value; }
        }

        internal string Confirm
        {
            get { return this.confirmString; }
            set { this.confirmString = value; }
        }

        internal int DestinationIndex
        {
            get { return this.config.destinationIndex; }
            set { this.config.destinationIndex = value; }
        }

        internal string BrowseString
        {
            get { return this.config.browseString; }
            set { this.config.browseString = value; }
        }

        /// <summary>
        /// Resolves to a "My Archives" folder under the user's Personal folder, creates it if it is
        /// absent, and caches the path.
        /// </summary>
        internal string DefaultArchiveFolder
        {
            get
            {
                if (this.defaultArchiveFolder == null)
                {
                    try
                    {

                        this.defaultArchiveFolder =
                            Environment.GetFolderPath(Environment.SpecialFolder.Personal);

                        this.defaultArchiveFolder =
                            System.IO.Path.Combine
                            (this.defaultArchiveFolder, "My Archives");

                        if (!System.IO.Directory.Exists(this.defaultArchiveFolder))
                        {

                            System.IO.Directory.CreateDirectory(this.defaultArchiveFolder);
                        }

                        return this.defaultArchiveFolder;

                    }
                    catch (Exception ex)
                    {
                        // On any failure, such as the directory not being creatable, the cache is
                        // cleared and the error logged. Control then falls through to return the
                        // Personal folder itself, which is not cached, so the next read tries
                        // again.
                        this.defaultArchiveFolder = null;

                        GlobalDS.DebugException(
                            ex
                            );

                    }
                }
                else
                {
                    return this.defaultArchiveFolder;
                }

                return
                    Environment.GetFolderPath(
                    Environment.SpecialFolder.Personal
                    );

            }
        }

        /// <summary>
        /// The setters replace the whole list, so null can be stored, and code holding the old list
        /// no longer sees the one in use.
        /// </summary>
        internal System.Collections.ArrayList ConvertedDocs
        {
            get { return this.convertedDocs; }
            set { this.convertedDocs = value; }
        }

        internal System.Collections.ArrayList ConvertedSources
        {
            get { return this.convertedSources; }
            set { this.convertedSources = value; }
        }

        #endregion

        /// <summary>
        /// Goes through Instance, so calling this before any other access first loads the
        /// configuration and then writes that same data back.
        /// </summary>
        public static void SaveConfiguration()
        {
            CompressionConfig.PutConfiguration(
                CompressionFormData.Instance.config
                );

        }

        /// <summary>
        /// Returns null when encryption is off or the two entries match. If either entry is missing
        /// the result is EnterValidPassword, and if both are present but differ it is
        /// InValidPassword. string.Equals here is ordinal and case-sensitive, so "abc" and "ABC"
        /// fail. An exception is logged and also yields null, which callers read as valid.
        /// </summary>
        internal Error ValidateEncryptionData()
        {
            try
            {

                Error e = null;
                if (this.Encrypt)
                {
                    if
                        (
                            (string.IsNullOrEmpty(this.Passowrd))
                            ||
                            string.IsNullOrEmpty(this.Confirm)
                        )
                    {

                        e =
                            Error.GetErrorObject(ErrorID.EnterValidPassword);

                    }
                    else if (!this.Passowrd.Equals(this.Confirm))
                    {
                        e = Error.GetErrorObject(ErrorID.InValidPassword);


                    }

                }
                return e;
            }
            catch (Exception ex)
            {

                GlobalDS.DebugException(
                    ex
                    );

            }

            return null;
        }

        /// <summary>
        /// Checks run in order. An empty ArchiveName fails, which happens only when the raw stored
        /// name is null or empty, since the getter otherwise appends an extension. A
        /// DestinationIndex other than 0 then passes without further checks, while index 0 needs
        /// BrowseString to name an existing directory. For example, index 0 with BrowseString
        /// pointing to a deleted folder returns InValidDestination. Exceptions are logged and
        /// return null.
        /// </summary>
        internal Error ValidateDestination()
        {
            Error e = null;

            try
            {


                if (string.IsNullOrEmpty(this.ArchiveName))
                {
                    e =
                        Error.GetErrorObject(ErrorID.InValidDestination);
                    return e;
                }

                if (this.DestinationIndex != 0)
                {
                    return e;
                }

                if
                    (
                        (string.IsNullOrEmpty(this.BrowseString))
                        ||
                        (!System.IO.Directory.Exists(this.BrowseString))

                    )
                {
                    e =
                        Error.GetErrorObject(ErrorID.InValidDestination);

                }

                return e;

            }
            catch (Exception ex)
            {

                GlobalDS.DebugException(
                    ex
                    );

            }

            return null;
        }

        /// <summary>
        /// The destination is checked only when the encryption check passes, so at most one Error
        /// is returned and an encryption problem hides any destination problem. Null means both
        /// checks passed or threw.
        /// </summary>
        internal Error ValidateData()
        {
            Error e = null;

            try
            {

                if ((e = this.ValidateEncryptionData()) == null)
                {
                    e = this.ValidateDestination();
                }
            }
            catch (Exception ex)
            {

                GlobalDS.DebugException(
                    ex
                    );

            }


            return e;
        }


    }
}
