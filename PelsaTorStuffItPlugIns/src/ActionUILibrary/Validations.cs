using System;
using LR = PelsaTor.StuffItPlugIns.ActionUILibrary.LanguageResources;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    enum ErrorID
    {
        IsNull,
        IsEmptyString,
        IsInvalidString,
        InValidPassword,
        InValidDestination,
        EnterValidPassword,
        Unknown
    }

    /// <summary>
    /// Stateless checks on user-entered text; each returns an Error to show, or null when the input
    /// passes.
    /// </summary>
    class Validations
    {
        /// <summary>
        /// This method validates given string for NULL, Empty or white space and returns an Error object accordingly.
        /// </summary>
        /// <param name="userString">String that is to be vaidated.</param>
        /// <returns>Returns Error object on failure.</returns>
        public static Error IsStringValidate(string userString)
        {
            Error validateResult = null;

            try
            {
                #region String validations for NULL, Empty or white space

                // Null and "" get their own ErrorIDs, so callers can tell a missing value from an
                // empty one.
                switch (userString)
                {
                    case null:
                        validateResult = Error.GetErrorObject(ErrorID.IsNull);
                        break;
                    case "":
                        validateResult = Error.GetErrorObject(ErrorID.IsEmptyString);
                        break;
                    // A string made only of white space, such as "   ", trims to "" and is
                    // reported as IsEmptyString, the same as a truly empty one.
                    default: // white space check
                        if(string.IsNullOrEmpty(userString.Trim()))
                            validateResult = Error.GetErrorObject(ErrorID.IsEmptyString);
                        break;
                }

                #endregion
            }
            catch (Exception ex)
            {
                // On an unexpected exception the caller gets null, which looks the same as valid
                // input.
                GlobalDS.DebugException(ex);
                return null;
            }

            return validateResult;
        }
    }
}
