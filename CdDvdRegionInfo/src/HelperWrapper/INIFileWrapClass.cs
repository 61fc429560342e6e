/*
 * Collects archiving, folder-filter, compression, application, FTP and burning settings through
 * plain get/set properties, plus an ordered list of file paths, and writes all of them as one INI
 * file. The constructor sets the output path and empties most string settings. Callers then set
 * properties and call AddFile in any order, and finally call SaveINIFile, which rewrites the whole
 * file in one pass. The properties only store values and check nothing, so each value is saved
 * exactly as last set. WriteKey formats every key=value line and turns flags into 1 or 0.
 */
using System.Runtime.InteropServices;
using System;
using System.Globalization;
using System.IO;

namespace HelperWrapper
{
	public class INIFileWrapClass : IDisposable
	{
		/// <summary>
		/// Slots below iniFilesCount hold the added paths in call order, and SaveINIFile reads only
		/// those slots. Slots above it stay null until they are filled.
		/// </summary>
		private Array iniFilesArray;
		private int iniFilesCount;
		private String _iniFileName;
		/// <summary>
		/// UInt32 options such as this one are stored and saved as raw decimal numbers, with no
		/// range checks. Their meaning is left to whatever reads the INI file.
		/// </summary>
		private UInt32 _archiveWizardType;
		private bool _archiveKeepArchive;
		private String _archiveInfoName;
		private bool _archiveInfoEncrypt;
		private String _archiveInfoPassword;
		private UInt32 _archiveInfoFormat;
		private bool _archiveInfoOneArchivePerItem;
		private bool _archiveInfoTimestamp;
		private Int64 _archiveInfoSegmentSize;

		private bool _formatMakeIndex;

		private bool _folderFilterFolderFilterState;
		private String _folderFilterMask;
		private bool _folderFilterByDate;
		private UInt32 _folderFilterDateType;
		/// <summary>
		/// Both dates are DateTime.MinValue until set, and an unset date is still saved in the
		/// sortable layout.
		/// </summary>
		private DateTime _folderFilterDateStart;
		private DateTime _folderFilterDateEnd;
		private UInt32 _folderFilterSince;
		private bool _folderFilterAddArchived;
		private bool _folderFilterResetArchived;
		private bool _folderFilterSystemAndHidden;

		private UInt32 _sitxCompressionMethod;
		private UInt32 _sitxCompressionLevel;
		private UInt32 _sitxCompressionMemory;
		private UInt32 _sitxEncryptionMethod;
		private bool _sitxUseOptimizers;
		private bool _sitxUseBlockMode;
		private UInt32 _sitxRedundancyLevel;
		private UInt32 _sitxTextEncoding;
		private bool _sitxEmbedJPGThumbnails;
		private bool _sitxZipRecompression;

		private UInt32 _zipCompressionMethod;
		private UInt32 _zipCompressionLevel;
		private UInt32 _zipEncryptionMethod;
		private UInt32 _bZipCompressionLevel;
		private UInt32 _gZipCompressionLevel;

		private bool _appOptionsUseEncryption;
		private bool _appOptionsDeleteSrc;
		private bool _appOptionsCompressOrig;
		private bool _appOptionsCompressArcs;
    private UInt32 _appOptionsForkHandling;
    private UInt32 _appOptionsAddConflictMethod;
    private bool _appOptionsAddMergeContents;
		private UInt32 _appOptionsCompressFolderMethod;
		private String _appOptionsDefaultCompressFolder;

		/// <summary>
		/// Null until assigned. SaveINIFile writes the profile as its ToString text, or as an empty
		/// value when it is null.
		/// </summary>
		private FTPProfileWrapClass _fTPProfile;
    private bool _addMD5FileToFTP;

    /// <summary>
    /// Stays '\0' until set. SaveINIFile writes that case as an empty DeviceLetter instead of a NUL
    /// character.
    /// </summary>
    private char _burnDeviceLetter;
    private bool _burnSafeSpeed;
    /// <summary>
    /// InitRefernceObjects does not reset this field, so the label stays null until set and is
    /// saved as an empty Label value.
    /// </summary>
    private String _burnLabel;
    private bool _burnAppendable;
    private bool _burnPreEraseRW;
    private bool _burnRename;

    public INIFileWrapClass(String iniFileName)
    {
			// Runs before the assignment below so that the caller's path replaces the empty
			// default instead of being reset by it.
			InitRefernceObjects();
			_iniFileName = iniFileName;
			// A string array with 256 slots.
			iniFilesArray = Array.CreateInstance(typeof(String), 256);
			iniFilesCount = 0;
    }
		private void pd() {}

		/// <summary>
		/// Gives every string setting except the burn label an empty default, so an untouched
		/// setting is saved as a bare "Key=" line.
		/// </summary>
		private void InitRefernceObjects()
		{
			_iniFileName = "";
			_archiveInfoName = "";
			_archiveInfoPassword = "";
			_folderFilterMask = "";
			_appOptionsDefaultCompressFolder = "";
		}

		/// <summary>
		/// Appends a path without checking for duplicates or empty text, so the same path added
		/// twice appears under two File keys. When the buffer is full it is replaced by a copy 256
		/// slots longer. For example, the 257th call finds a count of 256 equal to the length of
		/// 256, grows the buffer to 512 slots, then stores the path at index 256.
		/// </summary>
		public void AddFile(String addFile)
		{
			if (iniFilesCount >= iniFilesArray.Length)
			{
				Array tmpArray;
				int newCount = iniFilesArray.Length + 256; //grow buffer in chunks
				// The element type of the new array comes from the argument, so this line needs a
				// non-null path. A null path is stored only while there is spare room.
				tmpArray = Array.CreateInstance(addFile.GetType(), newCount);
				// Copies the old slots first so that existing paths keep their indices and order.
				Array.Copy(iniFilesArray, tmpArray, iniFilesArray.Length);
				iniFilesArray = tmpArray;
			}
			// Stores before incrementing, so iniFilesCount always equals both the number of stored
			// paths and the next free index.
			iniFilesArray.SetValue(addFile, iniFilesCount);
			iniFilesCount ++;
		}
		
		/// <summary>
		/// A virtual hook that lets subclasses release their own resources. This base version has
		/// nothing to free, because SaveINIFile closes its writer itself. U1 marshals the flag as a
		/// single byte.
		/// </summary>
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)]bool disposing)
		{
		}

		/// <summary>
		/// Can be changed after construction. SaveINIFile writes to whatever path is set when it is
		/// called.
		/// </summary>
		public String IniFileName
		{
			get 
			{
				return _iniFileName;
			}
			set
			{
				_iniFileName = value;
			}
		}

		public UInt32 ArchiveWizardType
		{
			get 
			{
				return _archiveWizardType;
			}
			set
			{
				_archiveWizardType = value;
			}
		}

		public bool ArchiveKeepArchive 
		{
			// U1 marshals this flag as a single byte, as on the other bool accessors. U2 on
			// BurnDeviceLetter does the same for its two-byte character.
			[return: MarshalAs(UnmanagedType.U1)]
			get 
			{
				return _archiveKeepArchive;
			}
			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				_archiveKeepArchive = value;
			}
		}

		public String ArchiveInfoName
		{
			get 
			{
				return _archiveInfoName;
			}
			set
			{
				_archiveInfoName = value;
			}
		}

		public bool ArchiveInfoEncrypt
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get 
			{
				return _archiveInfoEncrypt;
			}
			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				_archiveInfoEncrypt = value;
			}
		}

		/// <summary>
		/// SaveINIFile writes this text into the [ArchiveInfo] section exactly as given.
		/// </summary>
		public String ArchiveInfoPassword
		{
			get 
			{
				return _archiveInfoPassword;
			}
			set
			{
				_archiveInfoPassword = value;
			}
		}

		public UInt32 ArchiveInfoFormat
		{
			get 
			{
				return _archiveInfoFormat;
			}
			set
			{
				_archiveInfoFormat = value;
			}
		}

		public bool ArchiveInfoOneArchivePerItem
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get 
			{
				return _archiveInfoOneArchivePerItem;
			}
			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				_archiveInfoOneArchivePerItem = value;
			}
		}

		public bool ArchiveInfoTimestamp
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get 
			{
				return _archiveInfoTimestamp;
			}
			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				_archiveInfoTimestamp = value;
			}
		}

		/// <summary>
		/// Accepts any Int64 value, including zero or a negative number, and saves it unchanged.
		/// </summary>
		public Int64 ArchiveInfoSegmentSize
		{
			get 
			{
				return _archiveInfoSegmentSize;
			}
			set
			{
				_archiveInfoSegmentSize = value;
			}
		}

		public bool FormatMakeIndex
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get 
			{
				return _formatMakeIndex;
			}
			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				_formatMakeIndex = value;
			}
		}

		public bool FolderFilterFolderFilterState
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get 
			{
				return _folderFilterFolderFilterState;
			}
			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				_folderFilterFolderFilterState = value;
			}
		}

		public String FolderFilterMask
		{
			get 
			{
				return _folderFilterMask;
			}
			set
			{
				_folderFilterMask = value;
			}
		}

		public bool FolderFilterByDate
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get 
			{
				return _folderFilterByDate;
			}
			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				_folderFilterByDate = value;
			}
		}

		public UInt32 FolderFilterDateType
		{
			get 
			{
				return _folderFilterDateType;
			}
			set
			{
				_folderFilterDateType = value;
			}
		}

		/// <summary>
		/// Saved with the invariant pattern yyyy-MM-ddTHH:mm:ss, which keeps the time to the second
		/// and drops milliseconds and time zone.
		/// </summary>
		public DateTime FolderFilterDateStart
		{
			get 
			{
				return _folderFilterDateStart;
			}
			set
			{
				_folderFilterDateStart = value;
			}
		}

		public DateTime FolderFilterDateEnd
		{
			get 
			{
				return _folderFilterDateEnd;
			}
			set
			{
				_folderFilterDateEnd = value;
			}
		}

		public UInt32 FolderFilterSince
		{
			get 
			{
				return _folderFilterSince;
			}
			set
			{
				_folderFilterSince = value;
			}
		}

		public bool FolderFilterAddArchived
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get 
			{
				return _folderFilterAddArchived;
			}
			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				_folderFilterAddArchived = value;
			}
		}

		public bool FolderFilterResetArchived
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get 
			{
				return _folderFilterResetArchived;
			}
			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				_folderFilterResetArchived = value;
			}
		}

		public bool FolderFilterSystemAndHidden
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get 
			{
				return _folderFilterSystemAndHidden;
			}
			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				_folderFilterSystemAndHidden = value;
			}
		}

		public UInt32 SitxCompressionMethod
		{
			get 
			{
				return _sitxCompressionMethod;
			}
			set
			{
				_sitxCompressionMethod = value;
			}
		}

		public UInt32 SitxCompressionLevel
		{
			get 
			{
				return _sitxCompressionLevel;
			}
			set
			{
				_sitxCompressionLevel = value;
			}
		}

		public UInt32 SitxCompressionMemory
		{
			get 
			{
				return _sitxCompressionMemory;
			}
			set
			{
				_sitxCompressionMemory = value;
			}
		}

		public UInt32 SitxEncryptionMethod
		{
			get 
			{
				return _sitxEncryptionMethod;
			}
			set
			{
				_sitxEncryptionMethod = value;
			}
		}

		public bool SitxUseOptimizers
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get 
			{
				return _sitxUseOptimizers;
			}
			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				_sitxUseOptimizers = value;
			}
		}

		public bool SitxUseBlockMode
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get 
			{
				return _sitxUseBlockMode;
			}
			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				_sitxUseBlockMode = value;
			}
		}

		public UInt32 SitxRedundancyLevel
		{
			get 
			{
				return _sitxRedundancyLevel;
			}
			set
			{
				_sitxRedundancyLevel = value;
			}
		}
		
		public UInt32 SitxTextEncoding
		{
			get 
			{
				return _sitxTextEncoding;
			}
			set
			{
				_sitxTextEncoding = value;
			}
		}

		public bool SitxEmbedJPGThumbnails
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get 
			{
				return _sitxEmbedJPGThumbnails;
			}
			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				_sitxEmbedJPGThumbnails = value;
			}
		}

		public bool SitxZipRecompression
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get 
			{
				return _sitxZipRecompression;
			}
			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				_sitxZipRecompression = value;
			}
		}

		public UInt32 ZipCompressionMethod
		{
			get 
			{
				return _zipCompressionMethod;
			}
			set
			{
				_zipCompressionMethod = value;
			}
		}

		public UInt32 ZipCompressionLevel
		{
			get 
			{
				return _zipCompressionLevel;
			}
			set
			{
				_zipCompressionLevel = value;
			}
		}

		public UInt32 ZipEncryptionMethod
		{
			get 
			{
				return _zipEncryptionMethod;
			}
			set
			{
				_zipEncryptionMethod = value;
			}
		}

		public UInt32 BZipCompressionLevel
		{
			get 
			{
				return _bZipCompressionLevel;
			}
			set
			{
				_bZipCompressionLevel = value;
			}
		}

		public UInt32 GZipCompressionLevel
		{
			get 
			{
				return _gZipCompressionLevel;
			}
			set
			{
				_gZipCompressionLevel = value;
			}
		}

		public bool AppOptionsUseEncryption
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get 
			{
				return _appOptionsUseEncryption;
			}
			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				_appOptionsUseEncryption = value;
			}
		}

		public bool AppOptionsDeleteSrc
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get 
			{
				return _appOptionsDeleteSrc;
			}
			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				_appOptionsDeleteSrc = value;
			}
		}

		public bool AppOptionsCompressOrig
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get 
			{
				return _appOptionsCompressOrig;
			}
			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				_appOptionsCompressOrig = value;
			}
		}

		public bool AppOptionsCompressArcs
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get 
			{
				return _appOptionsCompressArcs;
			}
			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				_appOptionsCompressArcs = value;
			}
		}

    public UInt32 AppOptionsForkHandling
    {
      get 
      {
        return _appOptionsForkHandling;
      }
      set
      {
        _appOptionsForkHandling = value;
      }
    }

    public UInt32 AppOptionsAddConflictMethod
    {
      get 
      {
        return _appOptionsAddConflictMethod;
      }
      set
      {
        _appOptionsAddConflictMethod = value;
      }
    }

    public bool AppOptionsAddMergeContents
    {
      [return: MarshalAs(UnmanagedType.U1)]
			get 
      {
        return _appOptionsAddMergeContents;
      }
      [param: MarshalAs(UnmanagedType.U1)]
			set
      {
        _appOptionsAddMergeContents = value;
      }
    }

		public UInt32 AppOptionsCompressFolderMethod
		{
			get 
			{
				return _appOptionsCompressFolderMethod;
			}
			set
			{
				_appOptionsCompressFolderMethod = value;
			}
		}

		public String AppOptionsDefaultCompressFolder
		{
			get 
			{
				return _appOptionsDefaultCompressFolder;
			}
			set
			{
				_appOptionsDefaultCompressFolder = value;
			}
		}

		public FTPProfileWrapClass FTPProfile
		{
			get 
			{
				return _fTPProfile;
			}
			set
			{
				_fTPProfile = value;
			}
		}

    public bool AddMD5FileToFTP
    {
      [return: MarshalAs(UnmanagedType.U1)]
			get 
      {
        return _addMD5FileToFTP;
      }
      [param: MarshalAs(UnmanagedType.U1)]
			set
      {
        _addMD5FileToFTP = value;
      }
    }

    /// <summary>
    /// Any character is accepted. Only '\0' is treated specially when saving.
    /// </summary>
    public char BurnDeviceLetter
    {
      [return: MarshalAs(UnmanagedType.U2)]
			get 
      {
        return _burnDeviceLetter;
      }
      [param: MarshalAs(UnmanagedType.U2)]
			set
      {
        _burnDeviceLetter = value;
      }
    }

    public bool BurnSafeSpeed
    {
      [return: MarshalAs(UnmanagedType.U1)]
			get 
      {
        return _burnSafeSpeed;
      }
      [param: MarshalAs(UnmanagedType.U1)]
			set
      {
        _burnSafeSpeed = value;
      }
    }

    public String BurnLabel
    {
      get 
      {
        return _burnLabel;
      }
      set
      {
        _burnLabel = value;
      }
    }

    public bool BurnAppendable
    {
      [return: MarshalAs(UnmanagedType.U1)]
			get 
      {
        return _burnAppendable;
      }
      [param: MarshalAs(UnmanagedType.U1)]
			set
      {
        _burnAppendable = value;
      }
    }

    public bool BurnPreEraseRW
    {
      [return: MarshalAs(UnmanagedType.U1)]
			get 
      {
        return _burnPreEraseRW;
      }
      [param: MarshalAs(UnmanagedType.U1)]
			set
      {
        _burnPreEraseRW = value;
      }
    }

    public bool BurnRename
    {
      [return: MarshalAs(UnmanagedType.U1)]
			get 
      {
        return _burnRename;
      }
      [param: MarshalAs(UnmanagedType.U1)]
			set
      {
        _burnRename = value;
      }
    }

		/// <summary>
		/// Writes every setting and the added paths to IniFileName, in the sections that the
		/// command-line tool reads with -s. The tool appends its own [CmdLine] and [ArcNames]
		/// sections to the same file.
		/// </summary>
		public void SaveINIFile()
		{
			// Opening with append set to false truncates any existing file, so each save replaces
			// the whole content. The using block flushes and closes the writer even if a later
			// write throws.
			using (StreamWriter ini = new StreamWriter(_iniFileName, false))
			{
				// Each section header is followed directly by its keys. Keys such as
				// CompressionMethod and CompressionLevel appear in several sections and are told
				// apart only by the header above them.
				ini.WriteLine("[Archive]");
				WriteKey(ini, "WizardType", _archiveWizardType);
				WriteKey(ini, "KeepArchive", _archiveKeepArchive);
				ini.WriteLine("[ArchiveInfo]");
				WriteKey(ini, "Name", _archiveInfoName);
				WriteKey(ini, "Encrypt", _archiveInfoEncrypt);
				WriteKey(ini, "Password", _archiveInfoPassword);
				WriteKey(ini, "Format", _archiveInfoFormat);
				WriteKey(ini, "OneArchivePerItem", _archiveInfoOneArchivePerItem);
				WriteKey(ini, "Timestamp", _archiveInfoTimestamp);
				WriteKey(ini, "SegmentSize", _archiveInfoSegmentSize);
				ini.WriteLine("[Format]");
				WriteKey(ini, "MakeIndex", _formatMakeIndex);
				ini.WriteLine("[FolderFilter]");
				WriteKey(ini, "FolderFilterState", _folderFilterFolderFilterState);
				WriteKey(ini, "Mask", _folderFilterMask);
				WriteKey(ini, "ByDate", _folderFilterByDate);
				WriteKey(ini, "DateType", _folderFilterDateType);
				// The date is turned into text here with the invariant culture, so neither
				// WriteKey's plain formatting nor the current culture can change its layout.
				WriteKey(ini, "DateStart", _folderFilterDateStart.ToString("s", CultureInfo.InvariantCulture));
				WriteKey(ini, "DateEnd", _folderFilterDateEnd.ToString("s", CultureInfo.InvariantCulture));
				WriteKey(ini, "Since", _folderFilterSince);
				WriteKey(ini, "AddArchived", _folderFilterAddArchived);
				WriteKey(ini, "ResetArchived", _folderFilterResetArchived);
				WriteKey(ini, "SystemAndHidden", _folderFilterSystemAndHidden);
				ini.WriteLine("[Sitx]");
				WriteKey(ini, "CompressionMethod", _sitxCompressionMethod);
				WriteKey(ini, "CompressionLevel", _sitxCompressionLevel);
				WriteKey(ini, "CompressionMemory", _sitxCompressionMemory);
				WriteKey(ini, "EncryptionMethod", _sitxEncryptionMethod);
				WriteKey(ini, "UseOptimizers", _sitxUseOptimizers);
				WriteKey(ini, "UseBlockMode", _sitxUseBlockMode);
				WriteKey(ini, "RedundancyLevel", _sitxRedundancyLevel);
				WriteKey(ini, "TextEncoding", _sitxTextEncoding);
				WriteKey(ini, "EmbedJPGThumbnails", _sitxEmbedJPGThumbnails);
				WriteKey(ini, "ZipRecompression", _sitxZipRecompression);
				ini.WriteLine("[Zip]");
				WriteKey(ini, "CompressionMethod", _zipCompressionMethod);
				WriteKey(ini, "CompressionLevel", _zipCompressionLevel);
				WriteKey(ini, "EncryptionMethod", _zipEncryptionMethod);
				ini.WriteLine("[BZip]");
				WriteKey(ini, "CompressionLevel", _bZipCompressionLevel);
				ini.WriteLine("[GZip]");
				WriteKey(ini, "CompressionLevel", _gZipCompressionLevel);
				ini.WriteLine("[AppOptions]");
				WriteKey(ini, "UseEncryption", _appOptionsUseEncryption);
				WriteKey(ini, "DeleteSrc", _appOptionsDeleteSrc);
				WriteKey(ini, "CompressOrig", _appOptionsCompressOrig);
				WriteKey(ini, "CompressArcs", _appOptionsCompressArcs);
				WriteKey(ini, "ForkHandling", _appOptionsForkHandling);
				WriteKey(ini, "AddConflictMethod", _appOptionsAddConflictMethod);
				WriteKey(ini, "AddMergeContents", _appOptionsAddMergeContents);
				WriteKey(ini, "CompressFolderMethod", _appOptionsCompressFolderMethod);
				WriteKey(ini, "DefaultCompressFolder", _appOptionsDefaultCompressFolder);
				ini.WriteLine("[FTP]");
				// Written as the text its ToString returns, or as an empty value when the profile
				// is null.
				WriteKey(ini, "FTPProfile", _fTPProfile);
				WriteKey(ini, "AddMD5FileToFTP", _addMD5FileToFTP);
				ini.WriteLine("[Burn]");
				// An unset letter is '\0'. For example, 'E' is saved as DeviceLetter=E and '\0' as
				// DeviceLetter= with nothing after it.
				WriteKey(ini, "DeviceLetter", _burnDeviceLetter == '\0' ? "" : _burnDeviceLetter.ToString());
				WriteKey(ini, "SafeSpeed", _burnSafeSpeed);
				WriteKey(ini, "Label", _burnLabel);
				WriteKey(ini, "Appendable", _burnAppendable);
				WriteKey(ini, "PreEraseRW", _burnPreEraseRW);
				WriteKey(ini, "Rename", _burnRename);
				// Only the added paths are written, in the order they were added.
				ini.WriteLine("[Files]");
				// Count tells a reader how many File keys follow. With two added paths the section
				// reads Count=2, File1=first path, File2=second path.
				WriteKey(ini, "Count", iniFilesCount);
				for (int i = 0; i < iniFilesCount; i++)
				{
					// Keys are numbered from 1 while the array index starts at 0, hence i + 1.
					WriteKey(ini, "File" + (i + 1), iniFilesArray.GetValue(i));
				}
			}
		}

		/// <summary>
		/// Writes one key; a flag is written as 1 or 0 and a missing value as an empty string.
		/// </summary>
		private static void WriteKey(StreamWriter ini, String key, object value)
		{
			// Flags are mapped to 1 or 0 first, because otherwise a bool would be written as True
			// or False.
			if (value is bool)
			{
				value = (bool)value ? 1 : 0;
			}
			// A null value, such as an unset label or FTP profile, formats as an empty string,
			// giving a line like Label=. Numbers, characters and strings are written as their
			// ToString text.
			ini.WriteLine("{0}={1}", key, value);
		}

		// IDisposable implementation

		public void Dispose()
		{
			// Passes true to mark this as an explicit Dispose call. SuppressFinalize then tells
			// the runtime not to run a finalizer for this object.
			Dispose(true);
			GC.SuppressFinalize(this);
		}
	}
}
