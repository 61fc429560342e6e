/*
 * Saves images open in Photoshop as JPEG files through Photoshop's COM automation, either one file
 * or a numbered batch. ConvertFiles builds a numbered destination for each file and passes it to
 * ConvertFile. ConvertFile finds the open document through PhotoShopApp, saves a copy with the
 * options given to the constructor or to SetConversionOptions, and then closes and reopens the
 * source. The Photoshop application object comes from the running instance when an object of this
 * class is created, so creation throws when no such instance is registered.
 */
using System;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    class ConvertToJPEG
    {
        private readonly StuffItActionUI.PhotoshopCS2.Interop.Application PhotoShopApplication = (StuffItActionUI.PhotoshopCS2.Interop.Application)System.Runtime.InteropServices.Marshal.GetActiveObject(ApplicationSettingsManager.PhotoshopApplication);
        private StuffItActionUI.PhotoshopCS2.Interop.JPEGSaveOptionsClass saveOptions;

        public ConvertToJPEG(StuffItActionUI.PhotoshopCS2.Interop.JPEGSaveOptionsClass saveOpts)
        {
            this.saveOptions = saveOpts;
        }

        public StuffItActionUI.PhotoshopCS2.Interop.JPEGSaveOptionsClass SetConversionOptions
        {
            set
            {
                this.saveOptions = value;
            }
        }

        public bool ConvertFile(string filePath, string Destination)
        {
            bool result = false;
            StuffItActionUI.PhotoshopCS2.Interop.Document doc = PhotoShopApp.Instance.GetDocReference(filePath);
            // Only 8-bit-per-channel documents are converted. Any other depth, a document that is
            // not found, or a null path or destination returns false and leaves Photoshop alone.
            if (doc != null && filePath != null && Destination != null && doc.BitsPerChannel.Equals(StuffItActionUI.PhotoshopCS2.Interop.PsBitsPerChannelType.psEightBits))
            {
                PhotoShopApplication.ActiveDocument = doc;
                // The third argument saves the JPEG as a copy, so the open document keeps its
                // source path.
                doc.SaveAs(Destination, this.saveOptions, true, StuffItActionUI.PhotoshopCS2.Interop.PsExtensionType.psLowercaseExtension);
                // Closing saves pending changes to the source path, and the reopen puts the source
                // back into Photoshop.
                doc.Close(StuffItActionUI.PhotoshopCS2.Interop.PsSaveOptions.psSaveChanges);
                PhotoShopApplication.Open(filePath, null);
                result = true;
            }
            return result;
        }

        public bool ConvertFiles(string[] files, string Destination)
        {
            // Starts true, so an empty array or a null argument reports success.
            bool result = true;
            try
            {
                if (files != null && Destination != null)
                {
                    // Example: with Destination "C:\out\pic.jpg", file 2 is saved to
                    // "C:\out\pic_2.jpg".
                    for (int i = 0; i < files.Length; i++)
                    {
                        // A failed file does not stop the loop, so the remaining files are still
                        // converted and the result only records that at least one failed. Each
                        // file's index is appended to Destination's name, so no JPEG overwrites
                        // another.
                        if (!this.ConvertFile(files[i], String.Format("{0}_{1}{2}", System.IO.Path.ChangeExtension(Destination, null), i, System.IO.Path.GetExtension(Destination))))
                            result = false;
                    }
                }
            }
            catch (Exception e)
            {
                // An exception leaves the loop, so files after the one that threw are not
                // converted.
                result = false;
                GlobalDS.DebugException(e);
            }
            return result;
        }
    }
}
