' Shows the Windows shell folder picker and returns the chosen file-system directory, or an empty
' string on cancel. The constructor fixes the owner window and callback, each BrowseForFolder
' overload resets root and flags, and DoBrowse stores the start path, runs the modal dialog and
' converts the result through GetFSPath. While the dialog is open the shell calls
' BrowseCallbackProc, which selects the start folder once and then mirrors each new selection into
' the status text.
Imports System.Runtime.InteropServices

Public Class FolderBrowser

#Region "Browse For Folder API Declarations"

  Private Structure BROWSEINFO
    Public hOwner As IntPtr
    Public pidlRoot As Integer
    Public pszDisplayName As String
    Public lpszTitle As String
    Public ulFlags As Integer
    Public lpfn As fbCallBack
    Public lParam As IntPtr
    Public iImage As Integer
  End Structure

  <DllImport("shell32.dll", CharSet:=CharSet.Ansi)> _
  Private Shared Function SHBrowseForFolder(ByRef lpBrowseInfo As BROWSEINFO) As IntPtr
  End Function

  <DllImport("shell32.dll", EntryPoint:="SHGetPathFromIDList", CharSet:=CharSet.Ansi)> _
  Private Shared Function SHGetPathFromIDList(ByVal pidl As IntPtr, ByVal pszPath As System.Text.StringBuilder) As Integer
  End Function

  <DllImport("shell32.dll", CharSet:=CharSet.Ansi)> _
  Private Shared Function SHGetSpecialFolderLocation(ByVal hWnd As IntPtr, ByVal nFolder As Integer, ByRef pidl As Integer) As Integer
  End Function

  <DllImport("ole32.dll")> _
  Private Shared Sub CoTaskMemFree(ByVal addr As IntPtr)
  End Sub

  <DllImport("user32.dll", EntryPoint:="SendMessage")> _
  Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal uMsg As Integer, ByVal lParam As Integer, ByVal lpData As Integer) As Integer
  End Function

  <DllImport("user32.dll", EntryPoint:="SendMessage")> _
  Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal uMsg As Integer, ByVal lParam As Integer, ByVal lpData As String) As Integer
  End Function

  Private Const BIF_RETURNONLYFSDIRS As Short = 1

  Private Const BIF_NEWDIALOGSTYLE As Short = &H40S

  Private Const BFFM_INITIALIZED As Integer = 1

  Private Const BFFM_SELCHANGED As Integer = 2

  Private Const BFFM_SETSTATUSTEXT As Integer = &H400 + 100

  Private Const BFFM_SETSELECTIONA As Integer = &H400 + 102

  Private Const MAX_PATH As Short = 512

#End Region

  Private Delegate Function fbCallBack(ByVal hWnd As IntPtr, ByVal uMsg As Integer, ByVal lParam As Integer, ByVal lpData As Integer) As Integer

  ''' <summary>
  ''' True from the start of DoBrowse until the dialog reports initialization, so selection changes
  ''' in that window leave the status text alone.
  ''' </summary>
  Private InitBoolean As Boolean = False

  Private NewUIBoolean As Boolean = False

  Private BrowseInfoStructure As BROWSEINFO

  Private Function DoBrowse(ByVal StartPathString As String) As String

    Dim ReturnPidlIntPtr As IntPtr

    Dim ReturnPathString As String = String.Empty

    If NewUIBoolean Then

      ' With NewUI on, the flags become 1 + &H40 = 65; both overloads reset ulFlags first, so the
      ' bit does not add up over repeated calls.
      BrowseInfoStructure.ulFlags += BIF_NEWDIALOGSTYLE

    End If

    InitBoolean = True

    ' The start path is copied to unmanaged ANSI memory so the shell can hand its address back to
    ' BrowseCallbackProc as lpData; it is freed only after the dialog closes, because the callback
    ' reads it while the dialog runs.
    BrowseInfoStructure.lParam = Marshal.StringToHGlobalAnsi(StartPathString)

    BrowseInfoStructure.pszDisplayName = Space(MAX_PATH)

    ' Blocks until the dialog closes and returns a zero pointer on cancel.
    ReturnPidlIntPtr = SHBrowseForFolder(BrowseInfoStructure)

    If GetFSPath(ReturnPidlIntPtr).Equals(String.Empty) Then

    Else

      ReturnPathString = GetFSPath(ReturnPidlIntPtr)

    End If

    CoTaskMemFree(ReturnPidlIntPtr)

    Marshal.FreeHGlobal(BrowseInfoStructure.lParam)

    Return ReturnPathString

  End Function

  Private Function BrowseCallbackProc(ByVal hWnd As IntPtr, ByVal uMsg As Integer, ByVal lParam As Integer, ByVal lpData As Integer) As Integer

    Select Case uMsg

      Case BFFM_INITIALIZED

        ' With wParam TRUE the shell treats lpData as a path string, so this selects the start
        ' folder that DoBrowse stored in the structure's lParam.
        SendMessage(hWnd, BFFM_SETSELECTIONA, ONE, lpData)

        InitBoolean = False

      Case BFFM_SELCHANGED

        If Not InitBoolean Then

          SendMessage(hWnd, BFFM_SETSTATUSTEXT, ZERO, GetFSPath(New System.IntPtr(lParam)))

        End If

    End Select

  End Function

  ''' <summary>
  ''' Converts a shell item list to a path in a 512-character buffer; a zero pointer and a failed
  ''' conversion both yield an empty string, so callers cannot tell a cancel from an item with no
  ''' file-system path.
  ''' </summary>
  Private Function GetFSPath(ByVal pidl As IntPtr) As String

    Dim path As System.Text.StringBuilder = New System.Text.StringBuilder(MAX_PATH)

    Dim bRet As Integer

    GetFSPath = ""

    If pidl.Equals(IntPtr.Zero) Then

      Return GetFSPath

    Else

      bRet = SHGetPathFromIDList(pidl, path)

      If bRet.Equals(ONE) Then

        Return path.ToString

      Else

        Return GetFSPath

      End If
    End If

  End Function

  Public Sub New(ByVal Handle As IntPtr)

    BrowseInfoStructure.hOwner = Handle

    BrowseInfoStructure.lpfn = New fbCallBack(AddressOf BrowseCallbackProc)

  End Sub

  Public Function BrowseForFolder() As String

    ' A zero root starts the tree at the desktop.
    BrowseInfoStructure.pidlRoot = 0

    BrowseInfoStructure.ulFlags = BIF_RETURNONLYFSDIRS

    Return DoBrowse("")

  End Function

  Public Function BrowseForFolder(ByVal StartPathString As String) As String

    BrowseInfoStructure.pidlRoot = 0

    BrowseInfoStructure.ulFlags = BIF_RETURNONLYFSDIRS

    Return DoBrowse(StartPathString)

  End Function

  Public Property Title() As String

    Get

      Return BrowseInfoStructure.lpszTitle

    End Get

    Set(ByVal titleString As String)

      BrowseInfoStructure.lpszTitle = titleString

    End Set

  End Property

  Public Property NewUI() As Boolean

    Get

      Return NewUIBoolean

    End Get

    Set(ByVal Value As Boolean)

      NewUIBoolean = Value

    End Set

  End Property

End Class
