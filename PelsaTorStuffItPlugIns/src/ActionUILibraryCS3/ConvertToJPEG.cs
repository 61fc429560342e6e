using System;

using StuffItActionUI.PhotoshopCS3.Interop;

using PhotoshopCS3 = StuffItActionUI.PhotoshopCS3;
using ActionUILib = PelsaTor.StuffItPlugIns.ActionUILibrary;

namespace PelsaTor.StuffItPlugIns.ActionUILibraryCS3
{
    /// <summary>
    /// Saves open 8-bit Photoshop CS3 documents as JPEG, using options set by the caller.
    /// </summary>
    internal class ConvertToJPEG
    {
        #region Data Members

        /// <summary>
        /// This is bound when the object is built, so Photoshop must already be running or the
        /// constructor throws.
        /// </summary>
        private readonly PhotoshopCS3.Interop.Application PhotoShopApplication =
            (PhotoshopCS3.Interop.Application)System.Runtime.InteropServices.Marshal.GetActiveObject
                (ActionUILib.ApplicationSettingsManager.PhotoshopApplication);

        JPEGSaveOptionsClass saveOptions;

        #endregion

        /// <summary>
        /// Parameterized constructor for ConvertToJPEG class
        /// </summary>        
        public ConvertToJPEG(PhotoshopCS3.Interop.JPEGSaveOptionsClass saveOpts)
        {
            saveOptions = saveOpts;
            // Dialogs are turned off so that SaveAs and Open do not stop to wait for the user
            // during a batch.
            PhotoShopApplication.DisplayDialogs = PhotoshopCS3.Interop.PsDialogModes.psDisplayNoDialogs;
        }

        /// <summary>
        /// Property to set the JPEG conversion options
        /// </summary>
        public PhotoshopCS3.Interop.JPEGSaveOptionsClass SetConversionOptions
        {
            set { saveOptions = value; }
        }

        /// <summary>
        /// Converts the given TIFF file to the JPEG file format and 
        /// returns true upon success or returns false upon failure
        /// </summary>
        public bool ConvertFile(string filePath, string Destination)
        {
            bool converted = false;
            try
            {
                PhotoshopCS3.Interop.Document doc = 
                    PhotoShopCS3App.Instance.GetDocReference(filePath);

                // Only documents already open in Photoshop and using 8 bits per channel are
                // converted; everything else returns false without touching the file.
                if (doc != null && filePath != null && Destination != null && PhotoShopApplication != null &&
                    doc.BitsPerChannel.Equals(PhotoshopCS3.Interop.PsBitsPerChannelType.psEightBits))
                {
                    PhotoShopApplication.ActiveDocument = doc;
                    // The JPEG is written to Destination, with a lowercase extension.
                    doc.SaveAs(Destination, saveOptions, false, PhotoshopCS3.Interop.PsExtensionType.psLowerCase);
                    // The document is closed after SaveAs and the source is opened again, so the
                    // user is left with the source file rather than the JPEG.
                    doc.Close(PhotoshopCS3.Interop.PsSaveOptions.psSaveChanges);

                    PhotoShopApplication.Open(filePath, null,null);
                    converted = true;
                }
            }
            catch
            {
                converted = false;
            }

            return converted;
        }

        /// <summary>
        /// Converts the given array of the TIFF files to the JPEG file format 
        /// and returns true upon success or returns false upon failure
        /// </summary>
        public bool ConvertFiles(string[] files, string Destination)
        {
            bool converted = true;
            try
            {

                if (files != null && Destination != null)
                {
                    // Each file gets its own JPEG: its index is appended to Destination's name, so
                    // C:\out\pic.jpg gives C:\out\pic_0.jpg, C:\out\pic_1.jpg, ... One failure makes
                    // the result false but does not stop the remaining files.
                    for (int i = 0; i < files.Length; i++)
                        if (!ConvertFile(files[i], String.Format("{0}_{1}{2}", System.IO.Path.ChangeExtension(Destination, null), i, System.IO.Path.GetExtension(Destination))))
                            converted = false;
                }
            }
            catch (Exception ex)
            {
                converted = false;
                ActionUILib.GlobalDS.DebugException(ex);
            }

            return converted;
        }
    }
}
