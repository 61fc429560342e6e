// Stand-in for Photoshop's CS2, CS3 and CS4 type libraries (StuffItActionUI.Photoshop*.Interop):
// types and called members only, with no program behind them. The plug-ins find Photoshop through
// Marshal.GetActiveObject, which Mono lacks, so their Photoshop paths end in their own failure
// branches here.
using System.Collections;

namespace StuffItActionUI.PhotoshopCS2.Interop
{
    public enum PsExtensionType { psLowercase = 2, psLowerCase = 2, psLowercaseExtension = 2, psUppercase = 3 }
    public enum PsSaveOptions { psSaveChanges = 1, psDoNotSaveChanges = 2, psPromptToSaveChanges = 3 }
    public enum PsBitsPerChannelType { psOneBit = 1, psEightBits = 8, psSixteen = 16, psThirtyTwo = 32 }
    public enum PsResampleMethod { psNoResampling = 1, psNearestNeighbor = 2, psBilinear = 3, psBicubic = 4, psBicubicSharper = 5, psBicubicSmoother = 6 }
    public enum PsDialogModes { psDisplayAllDialogs = 1, psDisplayErrorDialogs = 2, psDisplayNoDialogs = 3 }

    public interface Application
    {
        Documents Documents { get; }
        Document ActiveDocument { get; set; }
        PsDialogModes DisplayDialogs { get; set; }
        Document Open(string Document, object As);
    }

    public interface Documents : IEnumerable
    {
        int Count { get; }
    }

    public interface Document
    {
        string FullName { get; }
        string Name { get; }
        bool Saved { get; }
        double Width { get; }
        double Height { get; }
        double Resolution { get; }
        PsBitsPerChannelType BitsPerChannel { get; }
        void Save();
        void SaveAs(string SaveIn, object Options, object AsCopy, PsExtensionType ExtensionType);
        void Close(PsSaveOptions Saving);
        void ResizeImage(object Width, object Height, object Resolution, PsResampleMethod ResampleMethod);
    }

    public class JPEGSaveOptionsClass
    {
        /// <summary>
        /// In this stub, Quality is only a stored number with no Photoshop object behind it. In
        /// Photoshop's type library, this class is a COM class whose settings reach Photoshop when
        /// it is passed to SaveAs.
        /// </summary>
        public int Quality { get; set; }
    }
}
namespace StuffItActionUI.PhotoshopCS3.Interop
{
    public enum PsExtensionType { psLowercase = 2, psLowerCase = 2, psLowercaseExtension = 2, psUppercase = 3 }
    public enum PsSaveOptions { psSaveChanges = 1, psDoNotSaveChanges = 2, psPromptToSaveChanges = 3 }
    public enum PsBitsPerChannelType { psOneBit = 1, psEightBits = 8, psSixteen = 16, psThirtyTwo = 32 }
    public enum PsResampleMethod { psNoResampling = 1, psNearestNeighbor = 2, psBilinear = 3, psBicubic = 4, psBicubicSharper = 5, psBicubicSmoother = 6 }
    public enum PsDialogModes { psDisplayAllDialogs = 1, psDisplayErrorDialogs = 2, psDisplayNoDialogs = 3 }

    public interface Application
    {
        Documents Documents { get; }
        Document ActiveDocument { get; set; }
        PsDialogModes DisplayDialogs { get; set; }
        Document Open(string Document, object As, object AsSmartObject);
    }

    public interface Documents : IEnumerable
    {
        int Count { get; }
    }

    public interface Document
    {
        string FullName { get; }
        string Name { get; }
        bool Saved { get; }
        double Width { get; }
        double Height { get; }
        double Resolution { get; }
        PsBitsPerChannelType BitsPerChannel { get; }
        void Save();
        void SaveAs(string SaveIn, object Options, object AsCopy, PsExtensionType ExtensionType);
        void Close(PsSaveOptions Saving);
        void ResizeImage(object Width, object Height, object Resolution, PsResampleMethod ResampleMethod);
    }

    public class JPEGSaveOptionsClass
    {
        /// <summary>
        /// As in the CS2 namespace, Quality is only a stored value here, with no Photoshop object
        /// behind it.
        /// </summary>
        public int Quality { get; set; }
    }
}
namespace StuffItActionUI.PhotoshopCS4.Interop
{
    public enum PsExtensionType { psLowercase = 2, psLowerCase = 2, psLowercaseExtension = 2, psUppercase = 3 }
    public enum PsSaveOptions { psSaveChanges = 1, psDoNotSaveChanges = 2, psPromptToSaveChanges = 3 }
    public enum PsBitsPerChannelType { psOneBit = 1, psEightBits = 8, psSixteen = 16, psThirtyTwo = 32 }
    public enum PsResampleMethod { psNoResampling = 1, psNearestNeighbor = 2, psBilinear = 3, psBicubic = 4, psBicubicSharper = 5, psBicubicSmoother = 6 }
    public enum PsDialogModes { psDisplayAllDialogs = 1, psDisplayErrorDialogs = 2, psDisplayNoDialogs = 3 }

    public interface Application
    {
        Documents Documents { get; }
        Document ActiveDocument { get; set; }
        PsDialogModes DisplayDialogs { get; set; }
        Document Open(string Document, object As, object AsSmartObject);
    }

    public interface Documents : IEnumerable
    {
        int Count { get; }
    }

    public interface Document
    {
        string FullName { get; }
        string Name { get; }
        bool Saved { get; }
        double Width { get; }
        double Height { get; }
        double Resolution { get; }
        PsBitsPerChannelType BitsPerChannel { get; }
        void Save();
        void SaveAs(string SaveIn, object Options, object AsCopy, PsExtensionType ExtensionType);
        void Close(PsSaveOptions Saving);
        void ResizeImage(object Width, object Height, object Resolution, PsResampleMethod ResampleMethod);
    }

    public class JPEGSaveOptionsClass
    {
        /// <summary>
        /// As in the CS2 namespace, Quality is only a stored value here, with no Photoshop object
        /// behind it.
        /// </summary>
        public int Quality { get; set; }
    }
}
