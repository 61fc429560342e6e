/*
 * Keeps the email form's settings in one shared instance: the chosen action, the send options and
 * the signature text. The signature starts as the localized default from Messages and may be
 * edited, while OriginalSignature keeps that default so it can be restored. Destroy drops the
 * instance, and the next Instance access builds a fresh one with the defaults.
 */
using PelsaTor.StuffItPlugIns.DataStructures;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    sealed class EmailFormData
    {
        private static EmailFormData instance;

        public static EmailFormData Instance
        {
            get
            {
                // The check and the creation run under the lock, so concurrent first accesses
                // build only one instance.
                lock ("EmailFormDataInstance")
                {
                    if (instance == null)
                        instance = new EmailFormData();
                }
                return instance;
            }
        }

        private readonly string originalSignature;
        /// <summary>
        /// Keeping the archive is the default until the form changes it.
        /// </summary>
        private bool keepArchiveAfterSend = true;
        private bool addMD5ToEmail, emailSignature;
        private string signature;
        /// <summary>
        /// Close is the action until the user picks another.
        /// </summary>
        private ActionID selectedAction = ActionID.Close;

        static EmailFormData()
        {
        }

        private EmailFormData()
        {
            // Read once per instance, so a new text takes effect only after Destroy.
            originalSignature = LanguageResources.Messages.OriginalSignature;
            signature = originalSignature;
        }

        public ActionID UserAction
        {
            get { return selectedAction; }
            set { selectedAction = value; }
        }

        public string OriginalSignature
        {
            get { return originalSignature; }
        }

        public bool EmailSignature
        {
            get { return emailSignature; }
            set { emailSignature = value; }
        }

        public bool AddMD5ToEmail
        {
            get { return addMD5ToEmail; }
            set { addMD5ToEmail = value; }
        }

        public bool KeepArchiveAfterSend
        {
            get { return keepArchiveAfterSend; }
            set { keepArchiveAfterSend = value; }
        }

        public string Signature
        {
            get { return signature; }
            set { signature = value; }
        }

        public static void Destroy()
        {
            // This is the same literal as in Instance, and string literals are interned, so
            // Destroy and Instance exclude each other.
            lock ("EmailFormDataInstance")
            {
                instance = null;
            }
        }
    }
}
