namespace PelsaTor.StuffItPlugIns.DataStructures
{
    /// <summary>
    /// Where the user sends the compressed output; Unknown covers any choice that is not listed.
    /// </summary>
    internal enum DestinationID
    {
        SaveToDisk,
        AttachToEmail,
        CreateFTPProfile,
        BurnCDDVD,
        Unknown
    }

    /// <summary>
    /// The button the user pressed on a wizard form.
    /// </summary>
    internal enum ActionID
    {
        Next,
        Cancel,
        Back,
        Close
    }

    /// <summary>
    /// Basemenu ID in Phase(B) was created to launch required plug-in forms.
    /// enum "MenuActionID" defines if user clicks on either of "Compress"/"UnCompress"
    /// menu item. However in next phase since we plan to include Email Zipping,FTP Zipping and 
    /// burn to CD/DVD options, a new enum "ApplicationID" has been defined to launch the forms for
    /// these "modules". This enum defines ID's for respective forms to be launched and also for processing
    /// the formdata accordingly.
    /// This enum is used by PostUserInputForm class to set the appropriate selections by the user "thru' the forms.
    /// </summary>
    internal enum MenuActionID
    {
        /// <summary>
        /// These values are given explicitly, so they stay stable even if members are reordered.
        /// </summary>
        Compression = 101,
        UnCompression = 102,
        About = 103
    }
    
    #region enum ApplicationID

    /// <summary>
    /// Host applications are numbered in blocks of 1100: 1101 and up for Microsoft Office, then
    /// 2201, 3301 and 4401 for the CS2, CS3 and CS4 suites.
    /// </summary>
    internal enum ApplicationID
    {
        #region MicroSoft Applications
        /// <summary>
        /// Word
        /// </summary>
        MSWord = 1101,
        /// <summary>
        /// Excel
        /// </summary>
        MSExcel = 1102,
        /// <summary>
        /// PowerPoint
        /// </summary>
        MSPowerPoint = 1103,
        #endregion

        #region Photoshop CS2
        /// <summary>
        /// Photoshop CS2
        /// </summary>
        PhotoShopCS2 = 2201,
        /// <summary>
        /// Indesign CS2
        /// </summary>
        IndesignCS2 = 2202,
        /// <summary>
        /// Illustrator CS2
        /// </summary>
        IllustratorCS2 = 2203,
        #endregion

        #region Photoshop CS3
        /// <summary>
        /// PhotoShop Cs3
        /// </summary>
        PhotoShopCS3 = 3301,
        IndesignCS3 = 3302,
        IllustratorCS3 = 3303,
        #endregion

        #region Photoshop CS4
        PhotoShopCS4 = 4401,
        IndesignCS4 = 4402,
        IllustratorCS4 = 4403
        #endregion
    }

    #endregion

    /// <summary>
    /// This enumeration defines the Dimentions with which we resize the document for 
    /// email option. It is either the height or width that we decide to resize.
    /// </summary>
    internal enum DocumentsDimention
    {
        /// <summary>
        /// The side ResizeDocuments sets to the target size; the other side is scaled to keep the
        /// aspect ratio.
        /// </summary>
        Height,
        Width    
    }
}
