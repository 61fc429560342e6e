/*
 * Shows the error's message in an OK-only message box titled with the application name; a null
 * error shows nothing.
 */
namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    class ErrorHandler
    {
        public static void DisplayError(Error error)
        {

            if (error != null)
            {
                System.Windows.Forms.MessageBox.Show(error.ErrMessage,
                    LanguageResources.Messages.ApplicationName,
                    System.Windows.Forms.MessageBoxButtons.OK);
            }
        }
    }
}
