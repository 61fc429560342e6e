using System;
using System.Collections;

using StuffItActionUI.PhotoshopCS2.Interop;

using PhotoshopCS2 = StuffItActionUI.PhotoshopCS2;

using PelsaTor.StuffItPlugIns.DataStructures;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    /// <summary>
    /// Scales an image in Photoshop so that one chosen side reaches a set size, keeping the aspect
    /// ratio.
    /// </summary>
    internal class ResizeDocuments
    {
        #region Data Members

        DocumentsDimention docDim;

        double resizeTo = 10;

        /// <summary>
        /// This is bound when the object is built, so Photoshop must already be running or the
        /// constructor throws.
        /// </summary>
        private readonly PhotoshopCS2.Interop.Application PhotoShopApplication =
            (PhotoshopCS2.Interop.Application)System.Runtime.InteropServices.Marshal.GetActiveObject
            (ApplicationSettingsManager.PhotoshopApplication);

        #endregion Data Members

        /// <summary>
        /// Parametrized constructor for the ResizeDocuments class
        /// </summary>
        /// <param name="dim">Which dimension is to be checked (height or width)</param>
        /// <param name="newsize">Max height/width to be set</param>
        public ResizeDocuments(DocumentsDimention dim, double newsize)
        {
            docDim = dim;
            resizeTo = newsize;
        }

        /// <summary>
        /// Sets which dimension to be checked (height or width)
        /// </summary>
        public DocumentsDimention SetDimention
        {
            set { docDim = value; }
        }

        /// <summary>
        /// Sets the value of maximum height to be reset
        /// </summary>
        public double SetNewHeight
        {
            // Each setter also chooses the side to match, so the last setter called decides
            // whether height or width is used.
            set { resizeTo = value; docDim = DocumentsDimention.Height; }
        }

        /// <summary>
        /// Sets the value of maximum width to be reset
        /// </summary>
        public double SetNewWidth
        {
            set { resizeTo = value; docDim = DocumentsDimention.Width; }
        }

        /// <summary>
        /// Resizes the image given the criteria for changing image
        /// and returns the true upon success or false upon failure
        /// </summary>
        public bool ResizeFile(string filePath)
        {
            if (PhotoShopApplication == null || string.IsNullOrEmpty(filePath))
                return false;

            // openedHere records that this method opened the document itself, so only that document
            // is closed at the end.
            bool openedHere = false;
            bool isResized = false;

            PhotoshopCS2.Interop.Document doc = null;
            try
            {
                // A document already open in Photoshop is reused and stays open afterwards.
                doc = PhotoShopApp.Instance.GetDocReference(filePath);
                if (doc == null)
                {
                    openedHere = true;
                    doc = PhotoShopApplication.Open(filePath, null);
                    
                    if (doc == null)
                        return false;

                    // The opened document is made active before resizing.
                    PhotoShopApplication.ActiveDocument = doc;
                }
				
				double newHeight;
                double newWidth;
                // The other side is scaled by the same factor. For example, 800x600 with resizeTo
                // 300 by height gives 300/600 = 0.5, so the result is 400x300.
                if (docDim.Equals(DocumentsDimention.Height))
                {
                    newHeight = resizeTo;
                    // A Height or Width of 0 would make this factor infinite or NaN; any failure
                    // in ResizeImage is caught below and returns false.
                    newWidth = doc.Width * (resizeTo / doc.Height);
                }
                else
                {
                    newWidth = resizeTo;                    
                    newHeight = doc.Height  * (resizeTo / doc.Width);  
                }
                
                doc.ResizeImage(newWidth, newHeight, doc.Resolution,
                    StuffItActionUI.PhotoshopCS2.Interop.PsResampleMethod.psBicubicSmoother
                    );
                isResized = true;
            }
            catch
            {
                isResized = false;
            }

            // Saving is tried only after a resize that succeeded, and a failed save turns the
            // result into false.
            if (isResized)
            {
                try
                {                    
                    if (!doc.Saved)                    
                        doc.Save();                    
                }
                catch
                {
                    isResized = false;
                }
            }

            try
            {
                if (doc != null)
                {
                    // Documents the caller already had open are left open; documents opened here
                    // are closed with changes saved.
                    if (openedHere)
                        doc.Close(StuffItActionUI.PhotoshopCS2.Interop.PsSaveOptions.psSaveChanges);
                }
            }
            catch
            {
                isResized = false;
            }

            return isResized;
            
        }

        /// <summary>
        /// Resizes all the given images to the criteria for changing image
        /// and returns the true upon success or false upon failure
        /// </summary>
        public bool ResizeFiles(ArrayList files)
        {
            bool resized = true;
            try
            {
                if (PhotoShopApplication != null && files != null)
                {
                    // Only paths that end in lowercase ".jpg" are resized; all others are skipped
                    // and do not count as failures.
                    foreach (string temp in files)
                        if (temp.EndsWith(".jpg"))
                            if (!ResizeFile(temp))
                                resized = false;
                }
            }
            catch (Exception ex)
            {
                resized = false;
                GlobalDS.DebugException(ex);
            }

            return resized;
        }

    }
}
