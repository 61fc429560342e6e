using PelsaTor.StuffItPlugIns.DataStructures;

/// <summary>
/// This class implements the singleton pattern
/// as only one object of this class is required at run-time
/// to initialize the CD/DVD burning forms, regardless of what CD/DVD 
/// device user chooses there
/// </summary>
namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    /// <summary>
    /// Holds the disc-burning choices that the burn forms share, across device selection and
    /// options.
    /// </summary>
    internal sealed class CDDVDBurnFormData
    {
        private static CDDVDBurnFormData instance;

        /// <summary>
        /// The constructor is private, so Instance is the only way to get an object.
        /// </summary>
        private CDDVDBurnFormData() {}

        public static CDDVDBurnFormData Instance
        {
            get
            {
                lock ("CDDVDBurnFormDataInstance")
                {
                    if (instance == null)
                    {
                        instance = new CDDVDBurnFormData();
                    }
                }
                return instance;
            }
        }

        #region private data members

        /// <summary>
        /// This holds '\0' until a device is chosen.
        /// </summary>
        char burnDeviceLetter;
        bool burnSafeSpeed;
        string burnLabel;
        bool burnAppendable;
        bool burnPreEraseRW;
        bool burnRename;
        /// <summary>
        /// The default is Cancel, so if no form sets an action, the burn does not go ahead.
        /// </summary>
        ActionID selectedAction = ActionID.Cancel;

        #endregion

        #region public properties

        /// <summary>
        /// this property is used to set the device drive
        /// that user has chose in Media Selection Form to burn the disc
        /// </summary>
        public char BurnDeviceLetter
        {
            set
            {
                burnDeviceLetter = value;
            }

            get
            {
                return burnDeviceLetter;
            }
        }

        /// <summary>
        /// this property is used to set the burn option for "Safer,Slower" speed
        /// </summary>
        public bool BurnSafeSpeed
        {
            set
            {
                burnSafeSpeed = value;
            }

            get
            {
                return burnSafeSpeed;
            }
        }

        /// <summary>
        /// this property is used to set the burn option for "Label"
        /// </summary>
        public string BurnLabel
        {
            set
            {
                burnLabel = value;
            }

            get
            {
                return burnLabel;
            }
        }

        /// <summary>
        /// this property is used to set the burn option for "Append data"
        /// </summary>
        public bool BurnAppendable
        {
            set
            {
                burnAppendable = value;
            }

            get
            {
                return burnAppendable;
            }
        }

        /// <summary>
        /// this property is used to set the burn option for "PreEraseRW"
        /// </summary>
        public bool BurnPreEraseRW
        {
            set
            {
                burnPreEraseRW = value;
            }

            get
            {
                return burnPreEraseRW;
            }
        }

        /// <summary>
        /// this property is used to set the burn option if user wants files renamed
        /// while burning on CD/DVD
        /// </summary>
        public bool BurnRename
        {
            set
            {
                burnRename = value;
            }

            get
            {
                return burnRename;
            }
        }

        /// <summary>
        /// this property is used to set the user action to proceed or quit
        /// </summary>
        public ActionID UserAction
        {
            set
            {
                selectedAction = value;
            }

            get
            {
                return selectedAction;
            }
        }
        #endregion

        /// <summary>
        /// After Destroy, the next Instance call builds a new object with default values, with no
        /// device, false options and Cancel.
        /// </summary>
        public static void Destroy()
        {
            lock("CDDVDBurnFormDataInstance")
            {
                instance = null;
            }
        }
    }
}
