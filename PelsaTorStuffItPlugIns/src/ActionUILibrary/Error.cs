/*
 * Builds an Error value that pairs an ErrorID with its localized text from
 * LanguageResources.Messages, so a failure can be reported by ID and its message shown.
 */
using PelsaTor.StuffItPlugIns.DataStructures;
using System.Windows.Forms;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    /// <summary>
    /// Simple Error Handle Class
    /// Use Error param to get the Error ID
    /// ErrMessage will give the error message
    /// </summary>
    internal class Error
    {
        public ErrorID ErrID;
        public string ErrMessage;

        /// <summary>
        /// Returns a new object on each call. Each listed ID selects its own text: InValidPassword
        /// gives the password-confirmation mismatch message, while EnterValidPassword gives the
        /// invalid-password message.
        /// </summary>
        public static Error GetErrorObject(ErrorID errID)
        {
            Error err = new Error();
            err.ErrID = errID;
            switch (errID)
            {
                case ErrorID.IsNull:
                    err.ErrMessage = LanguageResources.Messages.NullValueError;
                    break;
                case ErrorID.IsEmptyString:
                    err.ErrMessage = LanguageResources.Messages.EmptyStringError;
                    break;
                case ErrorID.IsInvalidString:
                    err.ErrMessage = LanguageResources.Messages.InvalidStringError;
                    break;
                case ErrorID.InValidPassword:
                    err.ErrMessage = LanguageResources.Messages.PasswordConfirmNotmatchingError;
                    break;
				case ErrorID.InValidDestination:
					err.ErrMessage = LanguageResources.Messages.InvalidDestinationError;
					break;
                case ErrorID.EnterValidPassword:
                    err.ErrMessage = LanguageResources.Messages.InvalidPasswordError;
                    break;
                // Any ID without its own case lands here and gets the unknown-error text, so
                // ErrMessage is set for every input.
                default:
                    err.ErrMessage = LanguageResources.Messages.UnKnownError;
                    break;
            }
            return err;
        }
    }
}
