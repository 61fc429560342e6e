using System;
using System.Collections.Generic;
using System.Collections;
using System.IO;
using System.Windows.Forms;


using PelsaTor.StuffItPlugIns.DataStructures;

using StuffItActionUI;

namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
    /// <summary>
    /// This class Holds all the controls on the Choose File(s) Form.
    /// It implements the Singleton pattern.
    /// </summary>
    internal sealed class ChooseFilesFormData
    {
        /// <summary>
        /// openDocuments mirrors the application's open documents. selectedFiles is what the user
        /// has chosen to compress.
        /// </summary>
        private static ChooseFilesFormData instance;
        private readonly ArrayList openDocuments = new ArrayList();
        private readonly ArrayList selectedFiles = new ArrayList();
        /// <summary>
        /// The action defaults to Close until the form sets another.
        /// </summary>
        private ActionID selectedAction = ActionID.Close;
        
        private bool addDateTime;
        private bool addXofYSequence;
        private bool renameArchives;
        private string strRootName;

        public ChooseFilesFormData()
        {
        }

        #region Public Methods

        /// <summary>
        /// Gets an instance of this class.
        /// This is a singleton class. To use an instance, 
        /// use the static Instance property to get an instance of this class.
        /// Then call the member functions of the instance.
        /// </summary>
        public static ChooseFilesFormData Instance
        {
            get
            {
                lock ("ChooseFilesFormDataInstance")
                {
                    if (instance == null)
                    {
                        instance = new ChooseFilesFormData();
                    }
                }
                return instance;
            }
        }

        /// <summary>
        /// Gets or sets the selected action.
        /// </summary>
        public ActionID UserAction
        {
            get { return this.selectedAction; }
            set { this.selectedAction = value; }
        }

        /// <summary>
        /// Gets the open documents in the application
        /// </summary>
        public ArrayList OpenDocuments
        {
            get { return this.openDocuments; }
        }

        /// <summary>
        /// Gets the ist of the selected files specified by the user
        /// </summary>
        public ArrayList SelectedFiles
        {
            get { return this.selectedFiles; }
        }

        /// <summary>
        /// Gets the status of the Checkbox for the 'Rename archives' control 
        /// </summary>
        public bool RenameArchives
        {
            get { return this.renameArchives; }
            set
            {
                this.renameArchives = value;
            }
        }

        /// <summary>
        /// Gets or sets the root name
        /// </summary>
        public string RootName
        {
            get { return this.strRootName; }
            set { this.strRootName = value; }
        }

        /// <summary>
        /// Gets the status of the Checkbox for the 'Add date and time' control 
        /// </summary>
        public bool AddDateTime
        {
            get { return addDateTime; }
            set
            {
                addDateTime = value;
            }
        }

        /// <summary>
        /// Gets the status of the Checkbox for the 'Add X of Y sequence' control
        /// </summary>
        public bool AddXofYSequence
        {
            get { return addXofYSequence; }
            set
            {
                addXofYSequence = value;
            }
        }

        /// <summary>
        /// Destroys a instance. Use this method to destroy the instance and release all the resources.
        /// </summary>
        public static void Destroy()
        {
            lock ("ChooseFilesFormDataInstance")
            {
                // The next call to Instance builds a fresh object with empty lists and cleared
                // options.
                instance = null;
            }
        }
        #endregion

        #region File list methods

        /// <summary>
        /// Adds the files to the Collection if it is not already added.
        /// </summary>
        /// <param name="fileName"></param>
        public void AddFile(string fileName)
        {
            // Contains compares strings exactly, so paths that differ only in case are both kept.
            if (!this.selectedFiles.Contains(fileName))
            {
                this.selectedFiles.Add(fileName);
            }
        }

        /// <summary>
        /// Adds File or Folders Paths
        /// </summary>
        /// <param name="fileList"></param>
        public void AddOpenDocuments(string[] fileList)
        {
            // The open-document list is replaced each time. Selected files build up across calls,
            // so earlier choices stay.
            this.openDocuments.Clear();
            // Throws if fileList is null.
            this.openDocuments.AddRange(fileList);
            foreach (string file in fileList)
            {
                AddFile(file);
            }
        }

        /// <summary>
        /// Removes the path from both lists. Paths not present are ignored.
        /// </summary>
        public void RemoveFile(string fileName)
        {
            if (this.selectedFiles.Contains(fileName))
            {
                this.selectedFiles.Remove(fileName);
            }

            if (this.openDocuments.Contains(fileName))
            {
                this.openDocuments.Remove(fileName);
            }

        }

        #endregion
    }

}
