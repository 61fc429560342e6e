namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    /// <summary>
    /// Process-wide state shared by the plug-in forms: the host's PID and the folder for temporary
    /// files.
    /// </summary>
    internal sealed class ApplicationGlobals
    {
        #region Data members

        /// <summary>
        /// Process Id of Photoshop Application.
        /// It is also used to set the parent of MessageBox.
        /// </summary>
        public int PhotoshopPID;
        public string TemporaryFolder;

        static ApplicationGlobals instance;
                
        #endregion Data members

        /// <summary>
        /// The instance is created on first access; the public constructor still allows separate
        /// instances.
        /// </summary>
        public static ApplicationGlobals Instance
        {
            get
            {
                lock ("ApplicationGlobalsInstance")
                {
                    if (instance == null)
                        instance = new ApplicationGlobals();
                }
                return instance;
            }
        }
        
        public ApplicationGlobals() { }
        
    }
}
