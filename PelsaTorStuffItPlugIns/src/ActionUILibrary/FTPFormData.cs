/*
 * Keeps one shared instance of choices gathered from an action form: the chosen action, whether to
 * keep the archive after sending, whether to add MD5, and an FTP profile object. Instance creates
 * it on first access; Destroy drops it, so the next Instance call starts over from defaults.
 */
using PelsaTor.StuffItPlugIns.DataStructures;
using PelsaTor.StuffItPlugIns.ActionUILibrary.Configuration;
using HelperWrapper;



namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
   // this class contains the data collected thru the actionUI form 
   internal sealed class FTPFormData
   {
      private static FTPFormData instance;
      private bool keepArchiveAfterSend = true;
      public HelperWrapper.FTPProfileWrapClass ftpProfileObj = new HelperWrapper.FTPProfileWrapClass(0);
      /// <summary>
      /// Starts as Cancel, so the action reads as cancelled until something sets UserAction.
      /// </summary>
      private PelsaTor.StuffItPlugIns.DataStructures.ActionID selectedAction = PelsaTor.StuffItPlugIns.DataStructures.ActionID.Cancel;
      private bool addMD5ToFTP = false;

      public static FTPFormData Instance
      {
         get
         {
            // Identical string literals are interned, so this lock and the one in Destroy share
            // one object and creation cannot interleave with a reset.
            lock("FTPFormDataInstance")
            {
               if (instance == null)
                  instance = new FTPFormData();
            }
            return instance;
         }
      }

      #region Public_Property

      public PelsaTor.StuffItPlugIns.DataStructures.ActionID UserAction
      {
         get { return selectedAction; }
         set
         {
            selectedAction = value;
         }
      }


      public bool KeepArchiveAfterSend
      {
         get { return keepArchiveAfterSend; }
         set { keepArchiveAfterSend = value; }
      }

      public bool AddMD5ToFTP
      {
         get { return addMD5ToFTP; }
         set { addMD5ToFTP = value; }
      }

      #endregion Public_Property

      #region Public_Method

      public static void Destroy()
      {
         lock("FTPFormDataInstance")
            instance = null;
      }

      #endregion Public_Method
   }
}
