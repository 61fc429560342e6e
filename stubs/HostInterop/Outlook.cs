// Stand-in for Outlook's type library (Microsoft.Office.Interop.Outlook) and for Outlook itself:
// an application with an explorer and its menus, inspectors that open new mails, and mails whose
// attachments hold the bytes of real files. Called members only; a host raises a mail's Open and
// Send events through Display and Send.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using Microsoft.Office.Core;

namespace Microsoft.Office.Interop.Outlook
{
    public delegate void InspectorsEvents_NewInspectorEventHandler(Inspector Inspector);
    public delegate void ItemEvents_10_OpenEventHandler(ref bool Cancel);
    public delegate void ItemEvents_10_SendEventHandler(ref bool Cancel);

    public interface Application
    {
        string Version { get; }
        Inspectors Inspectors { get; }
        Inspector ActiveInspector();
        Explorer ActiveExplorer();
    }

    public interface Inspectors : IEnumerable
    {
        int Count { get; }
        event InspectorsEvents_NewInspectorEventHandler NewInspector;
    }

    public interface Inspector
    {
        object CurrentItem { get; }
        CommandBars CommandBars { get; }
    }

    public interface Explorer
    {
        CommandBars CommandBars { get; }
    }

    public interface MailItem
    {
        Attachments Attachments { get; }
        bool Saved { get; }
        event ItemEvents_10_OpenEventHandler Open;
        event ItemEvents_10_SendEventHandler Send;
    }

    public interface Attachments : IEnumerable
    {
        int Count { get; }
        Attachment Item(object Index);
        Attachment Add(object Source, object Type = null, object Position = null, object DisplayName = null);
    }

    public interface Attachment
    {
        string FileName { get; }
        void SaveAsFile(string Path);
        void Delete();
    }

    /// <summary>
    /// Outlook, with its version ("11.0" or "12.0").
    /// </summary>
    public class ApplicationClass : Application, Explorer
    {
        private readonly InspectorsClass inspectors = new InspectorsClass();
        private readonly CommandBars explorerBars = new CommandBars();

        public ApplicationClass(string version)
        {
            Version = version;
            explorerBars.AddBuiltIn("Menu Bar", "&File", "&Edit", "&View", "&Tools", "&Actions", "&Help");
            explorerBars.AddBuiltIn("Tools", "&Send/Receive", "Address &Book...", "Rules and Alerts...", "&Options...");
            explorerBars.AddBuiltIn("Help", "Microsoft Office Outlook &Help", "&About Microsoft Office Outlook");
        }

        public string Version { get; private set; }

        public Inspectors Inspectors
        {
            get { return inspectors; }
        }

        public InspectorsClass InspectorWindows
        {
            get { return inspectors; }
        }

        public CommandBars CommandBars
        {
            get { return explorerBars; }
        }

        public Inspector ActiveInspector()
        {
            return inspectors.Active;
        }

        public Explorer ActiveExplorer()
        {
            return this;
        }
    }

    public class InspectorsClass : Inspectors
    {
        private readonly List<InspectorClass> inspectors = new List<InspectorClass>();

        public event InspectorsEvents_NewInspectorEventHandler NewInspector;

        public int Count
        {
            get { return inspectors.Count; }
        }

        internal InspectorClass Active
        {
            get { return inspectors.Count == 0 ? null : inspectors[inspectors.Count - 1]; }
        }

        /// <summary>
        /// Opens a window on a new mail, as the New Mail command does: NewInspector is raised
        /// before the mail's Open.
        /// </summary>
        public MailItemClass NewMail()
        {
            MailItemClass mail = new MailItemClass();
            InspectorClass inspector = new InspectorClass(mail);
            inspectors.Add(inspector);
            if (NewInspector != null)
                NewInspector(inspector);
            mail.Display();
            return mail;
        }

        public IEnumerator GetEnumerator()
        {
            return inspectors.ToArray().GetEnumerator();
        }
    }

    public class InspectorClass : Inspector
    {
        internal InspectorClass(object item)
        {
            CurrentItem = item;
            CommandBars = new CommandBars();
            CommandBars.AddBuiltIn("Insert", "&File...", "It&em...", "&Picture...", "&Hyperlink...");
        }

        public object CurrentItem { get; private set; }
        public CommandBars CommandBars { get; private set; }
    }

    public class MailItemClass : MailItem
    {
        private readonly AttachmentsClass attachments = new AttachmentsClass();

        public event ItemEvents_10_OpenEventHandler Open;
        public event ItemEvents_10_SendEventHandler Send;

        public Attachments Attachments
        {
            get { return attachments; }
        }

        /// <summary>
        /// True once the mail went out.
        /// </summary>
        public bool Saved { get; private set; }

        public bool Sent { get; private set; }

        /// <summary>
        /// Shows the mail, raising Open.
        /// </summary>
        public void Display()
        {
            bool cancel = false;
            if (Open != null)
                Open(ref cancel);
        }

        /// <summary>
        /// Sends the mail, raising Send first; false when a handler cancels it.
        /// </summary>
        public bool SendMail()
        {
            bool cancel = false;
            if (Send != null)
                Send(ref cancel);
            // Saved here only means that the mail went out. In Outlook, Saved tells whether the
            // item has no unsaved changes, so adding an attachment would clear it there but leaves
            // it unchanged here.
            Sent = Saved = !cancel;
            return Sent;
        }
    }

    public class AttachmentsClass : Attachments
    {
        private readonly List<AttachmentClass> attachments = new List<AttachmentClass>();

        public int Count
        {
            get { return attachments.Count; }
        }

        /// <summary>
        /// The attachment at a position counted from 1.
        /// </summary>
        public Attachment Item(object Index)
        {
            return attachments[Convert.ToInt32(Index) - 1];
        }

        /// <summary>
        /// Attaches a copy of the file at Source, at Position (counted from 1) or at the end.
        /// </summary>
        public Attachment Add(object Source, object Type = null, object Position = null, object DisplayName = null)
        {
            string path = ((string)Source).Replace('\\', System.IO.Path.DirectorySeparatorChar);
            AttachmentClass attachment = new AttachmentClass(this, System.IO.Path.GetFileName(path), File.ReadAllBytes(path));
            // Position here sets the attachment's place in the list. In Outlook, Position places
            // the attachment within the body text of the item instead.
            int position = Position == null ? attachments.Count : Math.Min(Convert.ToInt32(Position) - 1, attachments.Count);
            attachments.Insert(Math.Max(0, position), attachment);
            return attachment;
        }

        internal void Remove(AttachmentClass attachment)
        {
            attachments.Remove(attachment);
        }

        public IEnumerator GetEnumerator()
        {
            return attachments.ToArray().GetEnumerator();
        }
    }

    public class AttachmentClass : Attachment
    {
        private readonly AttachmentsClass owner;

        internal AttachmentClass(AttachmentsClass owner, string fileName, byte[] content)
        {
            this.owner = owner;
            FileName = fileName;
            Content = content;
        }

        public string FileName { get; private set; }
        public byte[] Content { get; private set; }

        public void SaveAsFile(string Path)
        {
            File.WriteAllBytes(Path.Replace('\\', System.IO.Path.DirectorySeparatorChar), Content);
        }

        public void Delete()
        {
            owner.Remove(this);
        }
    }
}
