using System;
using PelsaTor.StuffItPlugIns.DataStructures;
using System.Reflection;
using System.IO;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using PelsaTor.StuffItPlugIns;
using PelsaTor.StuffItPlugIns.ActionUILibrary.Forms;


namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
	#region Class DestinationsFormData
	/// <summary>
	/// This class aggregates all the form data of the various destinations
	/// </summary>
	internal sealed class DestinationsFormData
	{
		#region instance Member declarations
		private static DestinationsFormData instance = null;
		#endregion

		#region Single Instances
		private readonly CDDVDBurnFormData objCDDVDBurnFormData;
		private readonly EmailFormData objEmailFormData;
		private readonly FTPFormData objFTPFormData;
		#endregion

		#region Constructor
		/// <summary>
		/// private constructor DestinationsFormData
		/// </summary>
		private DestinationsFormData()
		{
			// Each component instance is captured once, at construction. A component reset on its
			// own would leave this aggregate pointing at the old object until Destroy clears it as
			// well.
			this.objEmailFormData = EmailFormData.Instance;
			this.objFTPFormData = FTPFormData.Instance;
			this.objCDDVDBurnFormData = CDDVDBurnFormData.Instance;
		}
		#endregion

		#region Instance
		/// <summary>
		/// static property Instance
		/// </summary>
		public static DestinationsFormData Instance
		{
			get
			{
				// The creation and the reset in Destroy both lock on this same string literal.
				// Literals with equal text are interned to one object, so the null check, the
				// construction and the reset are serialized against each other.
				lock ("DestinationsFormDataInstance")
				{
					if (instance == null)
					{
						instance = new DestinationsFormData();
					}
				}

				return instance;
			}
		}
		#endregion

		#region CDDVD Methods
		#region Burn Selected Drive
		/// <summary>
		/// property BurnDeviceLetter
		/// </summary>
		public char BurnDeviceLetter
		{
			get
			{
				return objCDDVDBurnFormData.BurnDeviceLetter;
			}

			set
			{
				objCDDVDBurnFormData.BurnDeviceLetter = value;
			}
		}
		#endregion

		#region Burn at Safe
		/// <summary>
		/// property BurnSafeSpeed
		/// </summary>
		public bool BurnSafeSpeed
		{
			get
			{
				return objCDDVDBurnFormData.BurnSafeSpeed;
			}

			set
			{
				objCDDVDBurnFormData.BurnSafeSpeed = value;
			}
		}
		#endregion

		#region Volume Label
		/// <summary>
		/// property BurnLabel
		/// </summary>
		public string BurnLabel
		{
			get
			{
				return objCDDVDBurnFormData.BurnLabel;
			}

			set
			{
				objCDDVDBurnFormData.BurnLabel = value;
			}
		}
		#endregion

		#region Appendable
		/// <summary>
		/// property BurnAppendable
		/// </summary>
		public bool BurnAppendable
		{
			get
			{
				return objCDDVDBurnFormData.BurnAppendable;
			}

			set
			{
				objCDDVDBurnFormData.BurnAppendable = value;
			}
		}
		#endregion

		#region Pre Erase
		/// <summary>
		/// property BurnPreEraseRW
		/// </summary>
		public bool BurnPreEraseRW
		{
			get
			{
				return objCDDVDBurnFormData.BurnPreEraseRW;
			}

			set
			{
				objCDDVDBurnFormData.BurnPreEraseRW = value;
			}
		}
		#endregion

		#region Rename Originals
		/// <summary>
		/// property BurnRename
		/// </summary>
		public bool BurnRename
		{
			get
			{
				return objCDDVDBurnFormData.BurnRename;
			}

			set
			{
				objCDDVDBurnFormData.BurnRename = value;
			}
		}
		#endregion
		#endregion

		#region UserAction
		/// <summary>
		/// property UserAction
		/// </summary>
		public ActionID UserAction
		{
			get
			{
				// The answer follows whichever destination is currently selected globally. A
				// destination with no form of its own reports Next.
				switch (GlobalDS.Instance.Destination)
				{
					case DestinationID.AttachToEmail:
						return objEmailFormData.UserAction;
					case DestinationID.CreateFTPProfile:
						return objFTPFormData.UserAction;
					case DestinationID.BurnCDDVD:
						return objCDDVDBurnFormData.UserAction;
					default:
						return ActionID.Next;
				}
			}
		}
		#endregion

		#region Original Signature
		/// <summary>
		/// property OriginalSignature
		/// </summary>
		public string OriginalSignature
		{
			get
			{
				return objEmailFormData.OriginalSignature;
			}
		}
		#endregion

		#region Use Signature
		/// <summary>
		/// property EmailSignature
		/// </summary>
		public bool EmailSignature
		{
			get
			{
				return objEmailFormData.EmailSignature;
			}
			set
			{
				objEmailFormData.EmailSignature = value;
			}
		}
		#endregion

		#region Email : Create MD5 Hash File
		/// <summary>
		/// property AddMD5ToEmail
		/// </summary>
		public bool AddMD5ToEmail
		{
			get
			{
				return objEmailFormData.AddMD5ToEmail;
			}
			set
			{
				objEmailFormData.AddMD5ToEmail = value;
			}
		}
		#endregion

		#region FTP : Create MD5 Hash File
		/// <summary>
		/// property AddMD5ToFTP
		/// </summary>
		public bool AddMD5ToFTP
		{
			get
			{
				return objFTPFormData.AddMD5ToFTP;
			}
			set
			{
				objFTPFormData.AddMD5ToFTP = value;
			}
		}
		#endregion

		#region Keep plugin created archive after delivery
		/// <summary>
		/// property KeepArchiveAfterSend
		/// </summary>
		public bool KeepArchiveAfterSend
		{
			get
			{
				// Only the FTP destination reads the FTP setting. Every other destination,
				// including CD/DVD burning, returns the e-mail form's value.
				return (GlobalDS.Instance.Destination == DestinationID.CreateFTPProfile) ? objFTPFormData.KeepArchiveAfterSend 
					: objEmailFormData.KeepArchiveAfterSend;
			}
		}
		#endregion

		#region FTP Profile
		/// <summary>
		/// property FtpProfile
		/// </summary>
		public HelperWrapper.FTPProfileWrapClass FtpProfile
		{
			get
			{
				return objFTPFormData.ftpProfileObj;
			}
			set
			{
				objFTPFormData.ftpProfileObj = value;
			}
		}
		#endregion

		#region Signature
		/// <summary>
		/// property Signature
		/// </summary>
		public string Signature
		{
			get
			{
				return objEmailFormData.Signature;
			}
			set
			{
				objEmailFormData.Signature = value;
			}
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Destroy the single instance created
		/// </summary>
		/// <returns>void</returns>
		public static void Destroy()
		{
			// The component singletons are cleared before this aggregate. The next Instance call
			// then builds a new aggregate that captures the fresh component instances, not the
			// discarded ones.
			EmailFormData.Destroy();
			CDDVDBurnFormData.Destroy();
			FTPFormData.Destroy();

			lock ("DestinationsFormDataInstance")
			{
				instance = null;
			}
		}
		#endregion
	}
	#endregion
	
	#region Class ExcelApp
	/// <summary>
	/// This class encapsulates the Excel application
	/// </summary>
	internal sealed class ExcelApp : IDocuments
	{
		#region instance Member declarations
		private static ExcelApp instance = null;
		private readonly StuffItActionUI.Excel.Interop.Application excelApplication = null;
		private readonly GlobalDS globals = GlobalDS.Instance;
		#endregion

		#region Constructor
		/// <summary>
		/// private constructor ExcelApp
		/// </summary>
		private ExcelApp()
		{
			try
			{
				if (globals != null)
				{
					// An application object supplied by the host is preferred. Otherwise the code
					// attaches to an already running instance by the name held in the settings. If
					// this fails, the field stays null and every method below returns an empty
					// result, false or nothing.
					this.excelApplication = globals.ApplicationObject != null ? (StuffItActionUI.Excel.Interop.Application)globals.ApplicationObject :
						(StuffItActionUI.Excel.Interop.Application)Marshal.GetActiveObject(ApplicationSettingsManager.ExcelApplication);
				}
			}
			catch (Exception ex)
			{
				this.excelApplication = null;
				GlobalDS.DebugException(ex);
			}

			if (excelApplication != null)
			{
				// The attached application is made visible.
				this.excelApplication.Visible = true;
			}
		}
		#endregion

		#region Instance
		/// <summary>
		/// static property Instance
		/// </summary>
		public static ExcelApp Instance
		{
			get
			{
				// The instance is created once and reused once it holds an application. A failed
				// attach is tried again on the next access.
				lock ("ExcelInstance")
				{
					if (instance == null || instance.excelApplication == null)
					{
						instance = new ExcelApp();
					}
				}

				return instance;
			}
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Get all Open Office documents Ex: excel
		/// </summary>
		/// <returns>Filenames with complete path</returns>
		public string[] GetAllOpenDocuments()
		{
			string[] fileNames = new string[0];

			try
			{
				if (this.excelApplication != null && this.excelApplication.Workbooks != null)
				{
					int i = 0;
					// The array is sized from Count before enumerating. Any exception during the
					// walk yields an empty array rather than a partial list.
					int count = this.excelApplication.Workbooks.Count;
					fileNames = new string[count];
					foreach (StuffItActionUI.Excel.Interop.Workbook excelDoc in this.excelApplication.Workbooks)
					{
						fileNames[i] = excelDoc.FullName;
						i++;
					}
				}
			}
			catch (Exception ex)
			{
				fileNames = new string[0];
				GlobalDS.DebugException(ex);
			}

			return fileNames;
		}

		/// <summary>
		/// Open the document
		/// </summary>
		/// <param name="docName">document name with path</param>
		/// <returns>true if document has been opened successfully, else false</returns>
		public bool OpenDocument(string docName)
		{
			// Reference: http://msdn.microsoft.com/en-us/library/microsoft.office.interop.excel.workbooks.open.aspx
			object missing = System.Reflection.Missing.Value;
			// The interop call takes its optional arguments as objects, so the flags are boxed
			// here. Missing.Value leaves a parameter at Excel's default.
			object unmissingFalse = false;
			object unmissingTrue = true;

			bool result = false;

			try
			{
				if (this.excelApplication != null && this.excelApplication.Workbooks != null)
				{
					// The third argument is ReadOnly, set to false so the workbook can later be
					// saved or re-saved. A non-null workbook counts as success.
					if (this.excelApplication.Workbooks.Open(docName, missing, unmissingFalse,
							missing, missing, missing, missing, missing, missing, missing, 
							missing, unmissingTrue, missing, missing, missing) != null)
						result = true;
				}
			}
			catch (Exception ex)
			{
				GlobalDS.DebugException(ex);
			}

			return result;
		}

		/// <summary>
		/// Save the Doc to the file
		/// </summary>
		/// <param name="fileName">name with path</param>
		public void SaveDocument(string fileName)
		{
			try
			{
				// If no open workbook matches the name, nothing is saved and no error is reported.
				StuffItActionUI.Excel.Interop.Workbook docRef = this.GetDocReference(fileName);
				if (docRef != null)
					docRef.Save();
			}
			catch (Exception ex)
			{
				GlobalDS.DebugException(ex);
			}
		}

		/// <summary>
		/// Give new name to unsaved document
		/// </summary>
		/// <param name="unSaved">unsaved fileName with path</param>
		/// <param name="index">index of file</param>
		/// <returns>Full Path of the File</returns>
		public string RenameDocument(string unSaved, int index)
		{
			// Reference: http://msdn.microsoft.com/en-us/library/bb241226.aspx
			string renamedFile = string.Empty;
			object missing = System.Reflection.Missing.Value;

			try
			{
				StuffItActionUI.Excel.Interop.Workbook docRef = this.GetDocReference(unSaved);
				
				if (docRef != null)
				{
					if (GlobalDS.TemporaryFolder != null)
					{
						// The file name is only the index, with no extension. For example, index 3
						// gives "3" inside the temporary folder, and Excel chooses the format and
						// extension.
						object fileName = Path.Combine(GlobalDS.TemporaryFolder, index.ToString());
						docRef.SaveAs(fileName, missing, missing, missing, missing, missing,
							StuffItActionUI.Excel.Interop.XlSaveAsAccessMode.xlNoChange, missing, missing, missing, missing, missing);
					}
					
					// FullName is read after SaveAs, so it reflects the new location. If there is
					// no temporary folder, the workbook is not saved and its current name is
					// returned. If the workbook is not found or an error occurs, an empty string
					// is returned.
					renamedFile = docRef.FullName;
				}
			}
			catch (Exception ex)
			{
                GlobalDS.DebugException(ex);
			}

			return renamedFile;
		}

		/// <summary>
		/// Give new name to unsaved document
		/// </summary>
		/// <param name="unSaved">unsaved fileName with path</param>
		/// <param name="newName">new name</param>
		/// <returns>Full Path of the File</returns>
		public string RenameDocument(string unSaved, string newName)
		{
			// Reference: http://msdn.microsoft.com/en-us/library/bb241226.aspx
			string renamedFile = string.Empty;
			object missing = System.Reflection.Missing.Value;

			try
			{
				StuffItActionUI.Excel.Interop.Workbook docRef = this.GetDocReference(unSaved);

				if (docRef != null)
				{
					if (GlobalDS.TemporaryFolder != null)
					{
						// newName is combined as given, so any extension it carries is kept. An
						// absolute newName would replace the temporary folder path entirely.
						object fileName = Path.Combine(GlobalDS.TemporaryFolder, newName);
						docRef.SaveAs(fileName, missing, missing, missing, missing, missing,
							StuffItActionUI.Excel.Interop.XlSaveAsAccessMode.xlNoChange, missing, missing, missing, missing, missing);
					}

					renamedFile = docRef.FullName;
				}
			}
			catch (Exception ex)
			{
				GlobalDS.DebugException(ex);
			}

			return renamedFile;
		}

		/// <summary>
		/// Get the reference of the Doc
		/// </summary>
		/// <param name="docName">Document Name with fullpath</param>
		/// <returns>Document Reference</returns>
		public StuffItActionUI.Excel.Interop.Workbook GetDocReference(string docName)
		{
			StuffItActionUI.Excel.Interop.Workbook docRef = null;

			try
			{
				if (this.excelApplication != null && this.excelApplication.Workbooks != null)
				{
					foreach (StuffItActionUI.Excel.Interop.Workbook excelDoc in this.excelApplication.Workbooks)
					{
						// The match is an exact, case-sensitive comparison of the full path, and
						// the first match wins. Callers must pass the name exactly as
						// GetAllOpenDocuments reported it.
						if (excelDoc.FullName.Equals(docName))
						{
							docRef = excelDoc;
							break;
						}
					}
				}
			}
			catch (Exception ex)
			{
				docRef = null;
				GlobalDS.DebugException(ex);
			}

			return docRef;
		}

		#endregion
	}
	#endregion
}
