using System;
using System.IO;
using AnonymousMail;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary 
{
    /// <summary>
	/// This class sends the files to the destinations selected.
    /// This a a singleton class.
    /// Instantiate using the Instance property.
	/// </summary>
    internal sealed class SendToDestination
	{
        /// <summary>
        /// Single shared instance. Instance creates it on first use and Destroy clears it.
        /// </summary>
        private static SendToDestination instance = null;

        #region Public Members

        /// <summary>
        /// An instance of this class, SendToDestination.
        /// This is a singleton class.
        /// To use an instance, use the static Instance property to get an instance of this class.
        /// Then call the member functions of the instance.
        /// </summary>
        public static SendToDestination Instance
        {
            get
            {
                // Destroy locks the same string literal, so creating the instance and clearing it
                // cannot interleave.
                lock ("SendToDestinationInstance")
                {
                    if (instance == null)
                    {
                        instance = new SendToDestination();
                    }
                }
                return instance;
            }
        }

        /// <summary>
        /// This method must be called by the Form when it is closed. 
        /// The form will be closed in Close and Open actions.
        /// </summary>
        public static void Destroy()
        {
            // The steps run in order. If one throws, the rest are skipped, the exception is only
            // logged, and the instance stays set.
            try
            {
                // Destroy the singleton objects
                DestinationsFormData.Destroy();
                CompressionFormData.Destroy();
                GlobalDS.Destroy();

                // Make the instance null.
                lock ("SendToDestinationInstance")
                {
                    instance = null;
                }
            }
            catch (Exception exception)
            {
                GlobalDS.DebugException(exception);
            }
        }

        /// <summary>
        /// Send the archive to the destinations.
        /// If the user select email client as the destination, open email client and attach the archive.
        /// </summary>
        /// <returns></returns>
        public bool Send()
        {
            bool isSuccess = true;
            try
            {
                // Only destination index 1 does any work. Any other index returns true without
                // sending anything.
                if (compressionData.DestinationIndex.Equals(1))
                {
                    isSuccess = LaunchEMailClient();
                }
            }
            catch (Exception exc)
            {
                isSuccess = false;
                GlobalDS.DebugException(exc);
            }
            return isSuccess;
        }

        #endregion

        #region Private Members

        /// <summary>
        /// These fields keep the singletons that existed when this object was built. After Destroy,
        /// only a new SendToDestination picks up the new ones.
        /// </summary>
        private readonly GlobalDS globals = GlobalDS.Instance;
        private readonly CompressionFormData compressionData = CompressionFormData.Instance;
        private readonly DestinationsFormData objoptionsData = DestinationsFormData.Instance;

        public SendToDestination()
        {
        }

        /// <summary>
        /// Send the file to the selected email client.
        /// </summary>
        [STAThread]
        private bool LaunchEMailClient()
		{
            bool isSuccess = true;
            string toAddress = string.Empty;
            string[] ccAddress = new string[]{ };
            string[] bccAddress = new string[]{ };
            string signature = string.Empty;
            string addMD5Name = string.Empty;
            // A random folder under the temp path keeps the checksum file from clashing with
            // earlier sends.
            string tempSendArchiveFolder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            try
            {
                // Create a MD5 File
                Directory.CreateDirectory(tempSendArchiveFolder);
                if (objoptionsData.AddMD5ToEmail)
                {
                    // The checksum covers only the first archive. If TargetArchives is empty this
                    // throws, the outer catch handles it, and the method returns false.
                    string md5Output = HelperWrapper.MD5FileClass.CreateMD5FileFrom((string)globals.TargetArchives[0]);
                    
                    addMD5Name = Path.Combine(tempSendArchiveFolder, "archive_0_MD5.txt");
                    TextWriter md5Writer = new StreamWriter(addMD5Name);
                    md5Writer.WriteLine(md5Output);
                    md5Writer.Close();
                    
                    // The checksum file goes into TargetArchives, so it is attached to the mail.
                    // It is also deleted with the archives when they are not kept.
                    globals.TargetArchives.Add(addMD5Name);
                }
                               
                if (objoptionsData.EmailSignature)
                {
                    signature = objoptionsData.Signature;
                }
                AnonymousMailClass EmailClient = new AnonymousMail.AnonymousMailClass( toAddress, ccAddress, bccAddress, ccAddress, LanguageResources.Messages.EmailSubject, globals.TargetArchives, toAddress, signature);
                isSuccess = EmailClient.SendMail();
                // The temp folder is removed whether or not SendMail succeeded. A failed
                // delete is logged and does not change the result.
                if (tempSendArchiveFolder != null)
                {
                    try
                    {
                        if (Directory.Exists(tempSendArchiveFolder))
                        {
                            Directory.Delete(tempSendArchiveFolder, true);
                        }

                    }
                    catch (Exception ex)
                    {
                        GlobalDS.DebugException(ex);
                    }
                }

                // Archives that were not sent are kept.
                if (isSuccess && !objoptionsData.KeepArchiveAfterSend)
                {
                    // The list includes the checksum file added above, if there is one.
                    foreach (string targetArchive in globals.TargetArchives)
                    {
                        try
                        {
                            if (File.Exists(targetArchive))
                            {
                                File.Delete(targetArchive);
                            }
                        }
                        catch (Exception exception)
                        {
                            GlobalDS.DebugException(exception);
                        }
                    }
                    
                }
            }
            catch (Exception exc)
            {
                isSuccess = false;
                GlobalDS.DebugException(exc);
            }
            return isSuccess;
        }
        #endregion
    }
}
