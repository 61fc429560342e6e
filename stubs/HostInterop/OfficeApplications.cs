// Stand-in for the type libraries of Word, Excel and PowerPoint (StuffItActionUI.*.Interop and
// Microsoft.Office.Core.MsoTriState) and for the three programs themselves: one application
// object whose documents are real files. Open reads a file, Save and SaveAs write it, FullName
// and Name report it. Only the members that the plug-ins call are here.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;

namespace Microsoft.Office.Core
{
    public enum MsoTriState
    {
        msoTrue = -1,
        msoFalse = 0,
        msoCTrue = 1,
        msoTriStateMixed = -2,
        msoTriStateToggle = -3
    }
}

namespace StuffItActionUI.WinWord.Interop
{
    public interface Application
    {
        Documents Documents { get; }
        bool Visible { get; set; }
    }

    public interface Documents : IEnumerable
    {
        int Count { get; }
        Document Open(ref object FileName, ref object ConfirmConversions, ref object ReadOnly, ref object AddToRecentFiles,
            ref object PasswordDocument, ref object PasswordTemplate, ref object Revert, ref object WritePasswordDocument,
            ref object WritePasswordTemplate, ref object Format, ref object Encoding, ref object Visible,
            ref object OpenAndRepair, ref object DocumentDirection, ref object NoEncodingDialog, ref object XMLTransform);
    }

    public interface Document
    {
        string FullName { get; }
        string Name { get; }
        void Save();
        void SaveAs(ref object FileName, ref object FileFormat, ref object LockComments, ref object Password,
            ref object AddToRecentFiles, ref object WritePassword, ref object ReadOnlyRecommended, ref object EmbedTrueTypeFonts,
            ref object SaveNativePictureFormat, ref object SaveFormsData, ref object SaveAsAOCELetter, ref object Encoding,
            ref object InsertLineBreaks, ref object AllowSubstitutions, ref object LineEnding, ref object AddBiDiMarks);
    }
}

namespace StuffItActionUI.Excel.Interop
{
    public enum XlSaveAsAccessMode
    {
        xlExclusive = 3,
        xlNoChange = 1,
        xlShared = 2
    }

    public interface Application
    {
        Workbooks Workbooks { get; }
        bool Visible { get; set; }
    }

    public interface Workbooks : IEnumerable
    {
        int Count { get; }
        Workbook Open(string Filename, object UpdateLinks, object ReadOnly, object Format, object Password,
            object WriteResPassword, object IgnoreReadOnlyRecommended, object Origin, object Delimiter, object Editable,
            object Notify, object Converter, object AddToMru, object Local, object CorruptLoad);
    }

    public interface Workbook
    {
        string FullName { get; }
        string Name { get; }
        void Save();
        void SaveAs(object Filename, object FileFormat, object Password, object WriteResPassword,
            object ReadOnlyRecommended, object CreateBackup, XlSaveAsAccessMode AccessMode, object ConflictResolution,
            object AddToMru, object TextCodepage, object TextVisualLayout, object Local);
    }
}

namespace StuffItActionUI.Powerpoint.Interop
{
    using Microsoft.Office.Core;

    public enum PpSaveAsFileType
    {
        ppSaveAsPresentation = 1,
        ppSaveAsDefault = 11
    }

    public interface Application
    {
        Presentations Presentations { get; }
        MsoTriState Visible { get; set; }
    }

    public interface Presentations : IEnumerable
    {
        int Count { get; }
        Presentation Open(string FileName, MsoTriState ReadOnly, MsoTriState Untitled, MsoTriState WithWindow);
    }

    public interface Presentation
    {
        string FullName { get; }
        string Name { get; }
        void Save();
        void SaveAs(string FileName, PpSaveAsFileType FileFormat, MsoTriState EmbedTrueTypeFonts);
    }
}

namespace OfficeStandIn
{
    using Microsoft.Office.Core;
    using Word = StuffItActionUI.WinWord.Interop;
    using Excel = StuffItActionUI.Excel.Interop;
    using PowerPoint = StuffItActionUI.Powerpoint.Interop;

    /// <summary>
    /// One open document: a file on disk, or an unsaved one that has only a name.
    /// </summary>
    public class OfficeDocument : Word.Document, Excel.Workbook, PowerPoint.Presentation
    {
        private readonly OfficeApplication application;

        internal OfficeDocument(OfficeApplication application, string fullName, byte[] content)
        {
            this.application = application;
            FullName = fullName;
            Content = content;
        }

        public string FullName { get; private set; }

        public string Name
        {
            get { return Path.GetFileName(FullName); }
        }

        public byte[] Content { get; set; }

        /// <summary>
        /// True for a document that was never written to a file.
        /// </summary>
        public bool IsUnsaved
        {
            get { return !Path.IsPathRooted(FullName); }
        }

        /// <summary>
        /// Writes the document to its file; an unsaved document, which has none, stays as it is.
        /// </summary>
        public void Save()
        {
            if (!IsUnsaved)
                File.WriteAllBytes(FullName, Content);
        }

        /// <summary>
        /// Writes the document under a new name, which it keeps; a name without an extension gets
        /// the program's own.
        /// </summary>
        public void SaveAs(string fileName)
        {
            // Both versions add the same extension here, so a program made with "12.0" still adds
            // .doc, .xls or .ppt, where Office 2007 adds .docx, .xlsx or .pptx by default.
            if (!Path.HasExtension(fileName))
                fileName += application.DefaultExtension;
            FullName = Path.GetFullPath(fileName);
            Save();
        }

        /// <summary>
        /// Only FileName is used. FileFormat and every other argument are ignored, so the same
        /// bytes are written whatever format is asked for, where Word would convert the document to
        /// that format.
        /// </summary>
        void Word.Document.SaveAs(ref object FileName, ref object FileFormat, ref object LockComments, ref object Password,
            ref object AddToRecentFiles, ref object WritePassword, ref object ReadOnlyRecommended, ref object EmbedTrueTypeFonts,
            ref object SaveNativePictureFormat, ref object SaveFormsData, ref object SaveAsAOCELetter, ref object Encoding,
            ref object InsertLineBreaks, ref object AllowSubstitutions, ref object LineEnding, ref object AddBiDiMarks)
        {
            SaveAs((string)FileName);
        }

        /// <summary>
        /// FileFormat, AccessMode and the other arguments are ignored here, so the bytes are
        /// written unchanged, where Excel would write the chosen format.
        /// </summary>
        void Excel.Workbook.SaveAs(object Filename, object FileFormat, object Password, object WriteResPassword,
            object ReadOnlyRecommended, object CreateBackup, Excel.XlSaveAsAccessMode AccessMode, object ConflictResolution,
            object AddToMru, object TextCodepage, object TextVisualLayout, object Local)
        {
            SaveAs((string)Filename);
        }

        /// <summary>
        /// FileFormat and EmbedTrueTypeFonts are ignored here, where PowerPoint would save in the
        /// chosen format.
        /// </summary>
        void PowerPoint.Presentation.SaveAs(string FileName, PowerPoint.PpSaveAsFileType FileFormat, MsoTriState EmbedTrueTypeFonts)
        {
            SaveAs(FileName);
        }
    }

    /// <summary>
    /// The open documents of the program, in the order they were opened.
    /// </summary>
    public class OfficeDocuments : Word.Documents, Excel.Workbooks, PowerPoint.Presentations
    {
        private readonly OfficeApplication application;
        private readonly List<OfficeDocument> documents = new List<OfficeDocument>();

        internal OfficeDocuments(OfficeApplication application)
        {
            this.application = application;
        }

        public int Count
        {
            get { return documents.Count; }
        }

        public OfficeDocument this[int index]
        {
            get { return documents[index]; }
        }

        public IEnumerator GetEnumerator()
        {
            return documents.ToArray().GetEnumerator();
        }

        /// <summary>
        /// Opens a file as a document; a file that is open already is not opened twice.
        /// </summary>
        public OfficeDocument Open(string fileName)
        {
            string fullName = Path.GetFullPath(fileName);
            OfficeDocument document = documents.Find(d => d.FullName == fullName);
            if (document == null)
            {
                document = new OfficeDocument(application, fullName, File.ReadAllBytes(fullName));
                documents.Add(document);
            }
            return document;
        }

        /// <summary>
        /// Adds an unsaved document named as the program names new ones (Document1, Book1, ...).
        /// </summary>
        public OfficeDocument Add(string text)
        {
            OfficeDocument document = new OfficeDocument(application, application.NewDocumentName + (documents.Count + 1),
                System.Text.Encoding.UTF8.GetBytes(text));
            documents.Add(document);
            return document;
        }

        /// <summary>
        /// Every argument but FileName is ignored, so a document opened with ReadOnly can still be
        /// saved over its file here, which Word would not do.
        /// </summary>
        Word.Document Word.Documents.Open(ref object FileName, ref object ConfirmConversions, ref object ReadOnly, ref object AddToRecentFiles,
            ref object PasswordDocument, ref object PasswordTemplate, ref object Revert, ref object WritePasswordDocument,
            ref object WritePasswordTemplate, ref object Format, ref object Encoding, ref object Visible,
            ref object OpenAndRepair, ref object DocumentDirection, ref object NoEncodingDialog, ref object XMLTransform)
        {
            return Open((string)FileName);
        }

        Excel.Workbook Excel.Workbooks.Open(string Filename, object UpdateLinks, object ReadOnly, object Format, object Password,
            object WriteResPassword, object IgnoreReadOnlyRecommended, object Origin, object Delimiter, object Editable,
            object Notify, object Converter, object AddToMru, object Local, object CorruptLoad)
        {
            return Open(Filename);
        }

        PowerPoint.Presentation PowerPoint.Presentations.Open(string FileName, MsoTriState ReadOnly, MsoTriState Untitled, MsoTriState WithWindow)
        {
            return Open(FileName);
        }
    }

    /// <summary>
    /// Word, Excel or PowerPoint, chosen by name ("Word", "Excel", "PowerPoint").
    /// </summary>
    public partial class OfficeApplication : Word.Application, Excel.Application, PowerPoint.Application
    {
        private readonly OfficeDocuments documents;

        public OfficeApplication(string program) : this(program, "11.0")
        {
        }

        /// <summary>
        /// The program with its version: "11.0" (Office 2003) or "12.0" (Office 2007, the ribbon).
        /// </summary>
        public OfficeApplication(string program, string version)
        {
            Version = version;
            documents = new OfficeDocuments(this);
            switch (program.ToLowerInvariant())
            {
                case "excel":
                    Name = "Microsoft Excel";
                    DefaultExtension = ".xls";
                    NewDocumentName = "Book";
                    break;
                case "powerpoint":
                    Name = "Microsoft PowerPoint";
                    DefaultExtension = ".ppt";
                    NewDocumentName = "Presentation";
                    break;
                default:
                    Name = "Microsoft Word";
                    DefaultExtension = ".doc";
                    NewDocumentName = "Document";
                    break;
            }
            CommandBars = new CommandBars();
            CommandBars.AddBuiltIn("Standard", "&New", "&Open...", "&Save", "&Print");
            CommandBars.AddBuiltIn(Name == "Microsoft Excel" ? "Worksheet Menu Bar" : "Menu Bar", "&File", "&Edit", "&View", "&Tools", "&Help");
            CommandBars.AddBuiltIn("File", "&New...", "&Open...", "&Close", "&Save", "Save &As...", "E&xit");
            CommandBars.AddBuiltIn("Tools", "&Spelling...", "&Customize...", "&Options...");
            CommandBars.AddBuiltIn("Help", "&Help", "&About");
        }

        public string Version { get; private set; }

        /// <summary>
        /// The built-in bars and menus.
        /// </summary>
        public CommandBars CommandBars { get; private set; }

        public OfficeApplication Application
        {
            get { return this; }
        }

        public string Name { get; private set; }

        /// <summary>
        /// The title of the program's window, which names the program.
        /// </summary>
        public string Caption
        {
            get { return Name; }
        }

        public string DefaultExtension { get; private set; }
        public string NewDocumentName { get; private set; }
        public bool Visible { get; set; }

        public OfficeDocuments Documents
        {
            get { return documents; }
        }

        Word.Documents Word.Application.Documents
        {
            get { return documents; }
        }

        public Excel.Workbooks Workbooks
        {
            get { return documents; }
        }

        public PowerPoint.Presentations Presentations
        {
            get { return documents; }
        }

        MsoTriState PowerPoint.Application.Visible
        {
            get { return Visible ? MsoTriState.msoTrue : MsoTriState.msoFalse; }
            // Setting msoFalse hides the application here without complaint, while PowerPoint
            // itself refuses to hide its window and raises an error. Any value other than
            // msoFalse, such as msoTriStateMixed, counts as visible.
            set { Visible = value != MsoTriState.msoFalse; }
        }
    }
}
