' Gathers Windows file-system helpers behind one lazily created shared instance. It opens the
' shell properties dialog through a native call, and converts between absolute paths and %token%
' placeholders for the install folder, known special folders and profile variables. It also builds
' per-user, per-machine and Documents folder paths from a product type, version and product name.
' Registry reads go through the service locator's register object, both for the install folder and
' for an executable's App Paths entry. The remaining methods test attributes, list folders and
' files recursively, strip forbidden characters, read a file's signing certificate and build a
' header XML document; the Try blocks in most of them only rethrow.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml


Public Class clIO
    Implements IIO
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Creates the instance on the first call and returns that same object afterwards; the private
    ''' constructor makes this the only way to obtain one inside the assembly.
    ''' </summary>
    Friend Shared Function GetInstance() As clIO
        If _instance Is Nothing Then _instance = New clIO
        Return _instance
    End Function
#Region "Attributs privés"
    ''' <summary>
    ''' Shared instance handed out by GetInstance; Nothing until the first call.
    ''' </summary>
    Private Shared _instance As clIO
#End Region

    ''' <summary>
    ''' Managed mirror of the native shell-execute parameter block. It is passed by reference to the
    ''' shell call, so the field order and types define the layout the native side reads.
    ''' </summary>
    Private Structure SHELLEXECUTEINFO
        Public cbSize As Integer
        Public fMask As Integer
        Public hwnd As IntPtr
        Public lpVerb As String
        Public lpFile As String
        Public lpParameters As String
        Public lpDirectory As String
        Public nShow As Integer
        Public hInstApp As IntPtr
        Public lpIDList As String
        Public lpClass As String
        Public hkeyClass As IntPtr
        Public dwHotKey As Integer
        Public hIcon As IntPtr
        Public hProcess As IntPtr
    End Structure

    ''' <summary>
    ''' Binds to the shell's ShellExecuteEx export; the structure goes in ByRef so it is marshaled
    ''' as a pointer to the block.
    ''' </summary>
    <DllImport("shell32.dll", EntryPoint:="ShellExecuteEx")>
    Private Shared Function ShellExecute(ByRef s As SHELLEXECUTEINFO) As Integer
    End Function
    Public Sub DisplayFileProperties(_FileName As String, _Parent As Form) Implements IIO.DisplayFileProperties
        Try
            Dim s As SHELLEXECUTEINFO = New SHELLEXECUTEINFO
            ' A missing parent form gives a zero window handle, so the dialog opens without an
            ' owner.
            Dim Parent As IntPtr = If(_Parent Is Nothing, IntPtr.Zero, _Parent.Handle)
            ' The native call checks cbSize, so it is set from the marshaled size of the
            ' structure.
            s.cbSize = Marshal.SizeOf(s)
            s.lpFile = _FileName
            s.nShow = 5 'SHOW
            ' The properties verb needs this mask so the shell invokes it through the item's ID
            ' list.
            s.fMask = &HC 'SEE_MASK_INVOKEIDLIST
            s.lpVerb = "properties"
            s.hwnd = Parent
            ShellExecute(s)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Makes an absolute path portable by replacing known folder prefixes with %name% tokens, the
    ''' reverse of ReplaceSpecialFolderToPath. Every Replace here ignores case and replaces all
    ''' occurrences.
    ''' </summary>
    Public Function ReplacePathToSpecialFolder(_Path As String) As String Implements IIO.ReplacePathToSpecialFolder
        Try
            Dim lsSpecialFolder As New List(Of s_SpecialFolder)
            ' Nothing and empty input come back unchanged before any registry read.
            If _Path Is Nothing Or _Path = "" Then Return _Path
            Dim Key As String = "SOFTWARE\Sysaza\myCADtools\App Paths"
            Dim myCADtoolsPath As String = IoCServiceLocator.GetRdRegister().GetValue(Microsoft.Win32.RegistryHive.LocalMachine, Key, "")

            ' The install folder is substituted first, and only when the registry value names an
            ' existing folder, so a missing or stale value leaves the path alone.
            If IO.Directory.Exists(myCADtoolsPath) Then
                _Path = Replace(_Path, myCADtoolsPath, "%myCADtools%", 1, , CompareMethod.Text)
            End If

            ' Where two entries resolve to the same folder, the earlier one in this list wins,
            ' because after its replacement the later one no longer matches.
            Dim sSpecialF As s_SpecialFolder

            sSpecialF.Emun = System.Environment.SpecialFolder.ApplicationData
            sSpecialF.stName = "%ApplicationData%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.CommonApplicationData
            sSpecialF.stName = "%CommonApplicationData%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.CommonProgramFiles
            sSpecialF.stName = "%CommonProgramFiles%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.Desktop
            sSpecialF.stName = "%Desktop%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.DesktopDirectory
            sSpecialF.stName = "%DesktopDirectory%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.LocalApplicationData
            sSpecialF.stName = "%LocalApplicationData%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.Personal
            sSpecialF.stName = "%MyDocuments%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.ProgramFiles
            sSpecialF.stName = "%ProgramFiles%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.Programs
            sSpecialF.stName = "%Programs%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.StartMenu
            sSpecialF.stName = "%StartMenu%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.Startup
            sSpecialF.stName = "%Startup%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.System
            sSpecialF.stName = "%System%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.Templates
            sSpecialF.stName = "%Templates%"
            lsSpecialFolder.Add(sSpecialF)
            For Each sf As s_SpecialFolder In lsSpecialFolder
                ' GetFolderPath yields an empty string for a folder absent on this machine, and
                ' Replace with an empty search text returns the input unchanged, so such entries
                ' have no effect.
                _Path = Replace(_Path, Environment.GetFolderPath(sf.Emun), sf.stName, 1, , CompareMethod.Text)
            Next
            ' Profile variables are handled only after the list, so a path under roaming
            ' application data becomes %ApplicationData%\... rather than
            ' %USERPROFILE%\AppData\.... Where ALLUSERSPROFILE matches CommonApplicationData, the
            ' earlier token has already taken its place.
            _Path = Replace(_Path, Environ("USERPROFILE"), "%USERPROFILE%", 1, , CompareMethod.Text)
            _Path = Replace(_Path, Environ("ALLUSERSPROFILE"), "%ALLUSERSPROFILE%", 1, , CompareMethod.Text)

            Return _Path
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Expands tokens into absolute folders for the current machine and user. It accepts the tokens
    ''' ReplacePathToSpecialFolder writes, plus %Temp%, two long application-data aliases and a
    ''' web-service token. It returns as soon as no % remains, so plain paths skip the registry and
    ''' folder lookups.
    ''' </summary>
    Public Function ReplaceSpecialFolderToPath(_Path As String) As String Implements IIO.ReplaceSpecialFolderToPath
        Try
            Dim lsSpecialFolder As New List(Of s_SpecialFolder)
            If _Path Is Nothing Or _Path = "" Then Return _Path
            ' Without a % sign there is nothing to expand.
            If (Not (InStr(_Path, "%") > 0)) Then Return _Path

            Dim Key As String = "SOFTWARE\Sysaza\myCADtools\App Paths"
            Dim myCADtoolsPath As String = IoCServiceLocator.GetRdRegister().GetValue(Microsoft.Win32.RegistryHive.LocalMachine, Key, "")
            ' This longer token is replaced before the shorter install token and maps to the
            ' install folder itself, dropping its subfolder name. Swapping the two lines would
            ' keep the subfolder in the result. An empty registry value simply removes the token.
            _Path = Replace(_Path, "%MyCADtools%\ToolBarMyCad", myCADtoolsPath, 1, , CompareMethod.Text)
            _Path = Replace(_Path, "%myCADtools%", myCADtoolsPath, 1, , CompareMethod.Text)

            If (_Path.ToLower.Contains("%myCADservices%".ToLower)) Then
                ' Only the first link returned for the web-service entry is used.
                _Path = Replace(_Path, "%myCADservices%", clmyCAD.GetInstance.GetWebSiteLink(e_SiteWebLink.myCADServices)(0), 1, , CompareMethod.Text)
            End If

            ' Rechecked after each group, so the later lookups run only while tokens remain.
            If (Not (InStr(_Path, "%") > 0)) Then Return _Path


            ' %Temp% resolves to the current user's temporary folder; the two long aliases map to
            ' the common and the local application data folders.
            _Path = Replace(_Path, "%Temp%", My.Computer.FileSystem.SpecialDirectories.Temp, 1, , CompareMethod.Text)
            _Path = Replace(_Path, "%AllUsersApplicationData%", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), 1, , CompareMethod.Text)
            _Path = Replace(_Path, "%CurrentUserApplicationData%", Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), 1, , CompareMethod.Text)
            _Path = Replace(_Path, "%USERPROFILE%", Environ("USERPROFILE"), 1, , CompareMethod.Text)
            _Path = Replace(_Path, "%ALLUSERSPROFILE%", Environ("ALLUSERSPROFILE"), 1, , CompareMethod.Text)

            If (Not (InStr(_Path, "%") > 0)) Then Return _Path

            ' The remaining tokens use the same table as the encoder, so each token it writes,
            ' such as %MyDocuments% for the Personal folder, decodes to the matching folder on
            ' this machine.
            Dim sSpecialF As s_SpecialFolder

            sSpecialF.Emun = System.Environment.SpecialFolder.ApplicationData
            sSpecialF.stName = "%ApplicationData%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.CommonApplicationData
            sSpecialF.stName = "%CommonApplicationData%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.CommonProgramFiles
            sSpecialF.stName = "%CommonProgramFiles%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.Desktop
            sSpecialF.stName = "%Desktop%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.DesktopDirectory
            sSpecialF.stName = "%DesktopDirectory%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.LocalApplicationData
            sSpecialF.stName = "%LocalApplicationData%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.Personal
            sSpecialF.stName = "%MyDocuments%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.ProgramFiles
            sSpecialF.stName = "%ProgramFiles%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.Programs
            sSpecialF.stName = "%Programs%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.StartMenu
            sSpecialF.stName = "%StartMenu%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.Startup
            sSpecialF.stName = "%Startup%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.System
            sSpecialF.stName = "%System%"
            lsSpecialFolder.Add(sSpecialF)
            sSpecialF.Emun = System.Environment.SpecialFolder.Templates
            sSpecialF.stName = "%Templates%"
            lsSpecialFolder.Add(sSpecialF)
            For Each sf As s_SpecialFolder In lsSpecialFolder
                ' A token whose folder is absent expands to an empty string, so %Templates%\x
                ' would become \x.
                _Path = Replace(_Path, sf.stName, Environment.GetFolderPath(sf.Emun), 1, , CompareMethod.Text)
            Next
            Return _Path
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Looks up an executable by file name in the machine-wide App Paths registry key. Only the
    ''' file-name part of _PathName is used. On success _PathName becomes the registered folder
    ''' joined with that name; otherwise the caller's variable is overwritten with an empty string.
    ''' Returns True only when the resulting file exists.
    ''' </summary>
    Public Function GetExePath(ByRef _PathName As String) As Boolean Implements IIO.GetExePath
        Try
            Dim ExeFileName As String = Path.GetFileName(_PathName)

            Dim value As String = IoCServiceLocator.GetRdRegister().GetValue(
                Microsoft.Win32.RegistryHive.LocalMachine,
                "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\" & ExeFileName,
                "Path")

            ' A value naming a folder that no longer exists is treated like no value.
            If value Is Nothing = False AndAlso System.IO.Directory.Exists(value) = True Then
                _PathName = Path.Combine(value, ExeFileName)
            Else
                _PathName = ""
            End If


            If System.IO.File.Exists(_PathName) Then Return True Else Return False

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' With the defaults the result is LocalApplicationData\Sysaza\myCADtools 2021\RdStandard.
    ''' The leading "\" in the product segment makes the editor and product two folder levels.
    ''' </summary>
    Public Function GetUserDataFolderPath(Optional _Version As String = "", Optional _ProductName As String = "", Optional _Editor As String = "Sysaza", Optional _MyProductType As MyProductType = MyProductType.MYCADTOOLS) As String Implements IIO.GetUserDataFolderPath
        Dim result As String
        Try
            ' Only an exact empty string takes the default version. GetAllUserDataFolderPath
            ' instead falls back to the running application's major version.
            If "".Equals(_Version) Then _Version = "2021"
            Dim stSOFTTYPE As String = ""

            Select Case _MyProductType
                Case MyProductType.MYCADTOOLS
                    stSOFTTYPE = "\myCADtools"
                Case MyProductType.MYPDMTOOLS
                    stSOFTTYPE = "\myPDMtools"
                Case MyProductType.SOLIDWATCH
                    stSOFTTYPE = "\SolidWatch"
                Case Else
                    stSOFTTYPE = "\myCADtools"
            End Select

            ' Editor, type folder and version form one argument: editor E, version 2022 and the
            ' default type give E, then the type folder followed by " 2022", under local
            ' application data.
            result = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData), _Editor & stSOFTTYPE & " " & _Version)
            If "".Equals(_ProductName) Then _ProductName = "RdStandard"

            result = System.IO.Path.Combine(result, _ProductName)
            Return result
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Builds Documents\&lt;type folder&gt;\_ProductName, with no version segment. MYCADTOOLS
    ''' shares the Else branch with any unlisted type, and an empty product name returns the type
    ''' folder itself.
    ''' </summary>
    Public Function GetUserDocumentFolderPath(_ProductName As String, Optional _myProductType As MyProductType = MyProductType.MYCADTOOLS) As String Implements IIO.GetUserDocumentFolderPath
        Dim result As String
        Try
            result = My.Computer.FileSystem.SpecialDirectories.MyDocuments

            Select Case _myProductType
                Case MyProductType.MYPDMTOOLS
                    result = IO.Path.Combine(result, "myPDMtools")
                Case MyProductType.SOLIDWATCH
                    result = IO.Path.Combine(result, "SolidWatch")
                Case Else
                    result = IO.Path.Combine(result, "myCADtools")
            End Select
            If "".Equals(_ProductName) Then Return result Else Return IO.Path.Combine(result, _ProductName)

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Forwards to the overload below with the default product type. This keeps the interface
    ''' signature, while callers of the concrete class can still choose the type.
    ''' </summary>
    Public Function GetAllUserDataFolderPath(Optional _Version As String = "", Optional _ProductName As String = "", Optional Editor As String = "Sysaza") As String Implements IIO.GetAllUserDataFolderPath
        Try
            Return GetAllUserDataFolderPath(MyProductType.MYCADTOOLS, _Version, _ProductName, Editor)
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function GetAllUserDataFolderPath(_MyProductType As MyProductType, Optional _Version As String = "", Optional _ProductName As String = "", Optional Editor As String = "Sysaza") As String
        Try
            Dim result As String

            Dim stSOFTTYPE As String = ""

            Select Case _MyProductType
                Case MyProductType.MYCADTOOLS
                    stSOFTTYPE = "\myCADtools"
                Case MyProductType.MYPDMTOOLS
                    stSOFTTYPE = "\myPDMtools"
                Case MyProductType.SOLIDWATCH
                    stSOFTTYPE = "\SolidWatch"
                Case Else
                    stSOFTTYPE = "\myCADtools"
            End Select

            If (_Version <> "") Then
                result = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), Editor & stSOFTTYPE & " " & _Version)
            Else
                ' Without a version, the major part of the running application's ProductVersion is
                ' used: 2021.3.0.1 splits on dots and gives 2021.
                Dim myVersion() As String = System.Windows.Forms.Application.ProductVersion.Split(".")
                result = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), Editor & stSOFTTYPE & " " & myVersion(0))
            End If

            If _ProductName = "" Then _ProductName = "RdStandard"

            result = System.IO.Path.Combine(result, _ProductName)
            Return result
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when every flag in _Attribut is set: ReadOnly Or Hidden needs both, and an
    ''' empty mask yields True for any existing path. An empty path returns False without touching
    ''' the disk, while a missing path makes GetAttributes throw to the caller.
    ''' </summary>
    Public Function GetFileAttributes(_PathName As String, _Attribut As FileAttributes) As Boolean Implements IIO.GetFileAttributes
        Dim _Attributs As FileAttributes
        Try
            If _PathName = "" Then Return False
            _Attributs = System.IO.File.GetAttributes(_PathName)
            If (_Attributs And _Attribut) = _Attribut Then
                Return True
            End If
            Return False
        Catch ex As Exception
            Throw
        End Try
    End Function

    'Création du fichier XML d'en-tête commun.
    Public Function CreateSaveFile(_ToolName As String, _Version As String) As XmlDocument Implements IIO.CreateSaveFile
        Dim XmlDoc As XmlDocument
        Dim Element As XmlNode
        Dim Attribut As XmlAttribute
        Try
            XmlDoc = New XmlDocument()

            ' The single root element is named XML and carries the tool name in upper case, the
            ' version, the user name and today's date in the current culture's short format. The
            ' caller receives the document unsaved.
            Element = XmlDoc.CreateNode(XmlNodeType.Element, "XML", "")
            XmlDoc.AppendChild(Element)

            'Type
            Attribut = XmlDoc.CreateAttribute("Type")
            Attribut.Value = _ToolName.ToUpper
            Element.Attributes.Append(Attribut)

            'Version
            Attribut = XmlDoc.CreateAttribute("Version")
            Attribut.Value = _Version
            Element.Attributes.Append(Attribut)

            'User
            Attribut = XmlDoc.CreateAttribute("User")
            ' Read from the UserName environment variable, so it is empty when that variable is
            ' not set.
            Attribut.Value = Environ("UserName")
            Element.Attributes.Append(Attribut)

            'Date
            Attribut = XmlDoc.CreateAttribute("Date")
            Attribut.Value = Date.Now.ToShortDateString
            Element.Attributes.Append(Attribut)

            Return XmlDoc
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Lists the subfolders of _Path, recursing to every depth unless _OnlyFirstLevel is True. Each
    ''' child's subtree is appended after all direct children: for A with children B and C, where B
    ''' holds D, the result is A\B, A\C, A\B\D.
    ''' </summary>
    Public Function GetDirectories(_Path As String, Optional _OnlyFirstLevel As Boolean = False) As IList(Of String) Implements IIO.GetDirectories
        Try
            Dim result As String()
            Dim swap As String()
            result = Directory.GetDirectories(_Path)
            If _OnlyFirstLevel = False Then
                If ((Not (result Is Nothing)) AndAlso result.Length > 0) Then
                    ' The loop enumerates the array as it stood before the loop, so folders
                    ' appended inside it are not revisited; their own recursive call has already
                    ' listed them.
                    For Each _dir As String In result
                        ' The recursive call uses the default argument, so depth below each child
                        ' is unlimited.
                        swap = GetDirectories(_dir)?.ToArray()
                        If ((Not (swap Is Nothing)) AndAlso swap.Length > 0) Then
                            result = result.Concat(swap).ToArray
                        End If
                    Next
                End If
            End If

            Return If(result IsNot Nothing, result.ToList(), Nothing)

        Catch ex As Exception

            Throw
        End Try
    End Function

    ''' <summary>
    ''' Deletes every occurrence of each character in _ProhibitedCharacters. The default set
    ''' includes the backslash, so a full path collapses into one name. The doubled quotes in the
    ''' literal give the double-quote character twice, which is harmless.
    ''' </summary>
    Public Function RemoveProhibitedCharacters(_PathName As String, Optional _ProhibitedCharacters As String = "\/:*?""""<>|") As String Implements IIO.RemoveProhibitedCharacters
        Try
            For Each RestrictedChar As Char In _ProhibitedCharacters
                _PathName = _PathName.Replace(RestrictedChar, String.Empty)
            Next

            Return _PathName
        Catch ex As Exception
            Throw
        End Try
    End Function


#Region "Methodes IO"

    ''' <summary>
    ''' Any failure to read attributes, including a missing or malformed path, counts as not a
    ''' directory.
    ''' </summary>
    Public Function IsDirectory(path As String) As Boolean Implements IIO.IsDirectory
        Dim attr As FileAttributes
        Try
            attr = File.GetAttributes(path)
            Return (attr And FileAttributes.Directory) = FileAttributes.Directory
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only not-found errors map to False. Other exceptions from GetAttributes, such as an empty
    ''' path or denied access, reach the caller.
    ''' </summary>
    Public Function IsFile(_Path As String) As Boolean Implements IIO.IsFile
        Dim attr As FileAttributes
        Try
            attr = File.GetAttributes(_Path)
            Return (attr And FileAttributes.Directory) <> FileAttributes.Directory
        Catch ex As FileNotFoundException
            Return False
        Catch ex As DirectoryNotFoundException
            Return False
        End Try
    End Function

    Public Function IsReadOnlyFile(_Path As String) As Boolean Implements IIO.IsReadOnlyFile
        Dim attr As FileAttributes
        ' Directories and missing paths return False here, before FileInfo is read.
        If Not IsFile(_Path) Then Return False
        Dim oFileInfo As New FileInfo(_Path)
        attr = oFileInfo.Attributes
        Return (attr And FileAttributes.ReadOnly) = FileAttributes.ReadOnly
    End Function

    ''' <summary>
    ''' Appends the files of _DirectoryPath to the caller's array, descending into subfolders only
    ''' when _OnlyFirstLevel is False. A path that is not a directory leaves the array untouched,
    ''' possibly still Nothing.
    ''' </summary>
    Public Sub GetAllFiles(_DirectoryPath As String, ByRef _FilesInfo() As System.IO.FileInfo, Optional _OnlyFirstLevel As Boolean = True) Implements IIO.GetAllFiles
        If Not IsDirectory(_DirectoryPath) Then Return
        Dim oDirInfo As New System.IO.DirectoryInfo(_DirectoryPath)
        Dim lsFileInfo() As System.IO.FileInfo = oDirInfo.GetFiles

        Dim lsDirInfoT() As DirectoryInfo
        Dim inPreviousLength As Integer
        Dim CompteurArray As Integer

        If _FilesInfo Is Nothing Then
            ' With no array yet, this level's array is taken as it is.
            _FilesInfo = lsFileInfo
        Else
            inPreviousLength = _FilesInfo.Length

            ' The new upper bound is old length plus new count minus one: 3 existing and 2 new
            ' files give index 4, and the loop fills slots 3 and 4. With no new files the size
            ' stays the same.
            ReDim Preserve _FilesInfo(inPreviousLength + lsFileInfo.Length - 1)
            For CompteurArray = 0 To lsFileInfo.Length - 1
                _FilesInfo(inPreviousLength + CompteurArray) = lsFileInfo(CompteurArray)
            Next
        End If

        If _OnlyFirstLevel = False Then
            lsDirInfoT = oDirInfo.GetDirectories
            For Each item As DirectoryInfo In lsDirInfoT
                ' The same ByRef array is threaded through the recursion, so a folder's own files
                ' come before those of its subfolders.
                GetAllFiles(item.FullName, _FilesInfo, _OnlyFirstLevel)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Private, yet reachable through the interface. For an Authenticode-signed file it returns
    ''' three strings: the literal True, the subject followed by the issuer in parentheses, and the
    ''' validity range as French text. An unsigned file or any read error gives Nothing.
    ''' </summary>
    Private Function GetSignature(_PathName As String) As String() Implements IIO.GetSignature
        Dim XCert As System.Security.Cryptography.X509Certificates.X509Certificate = Nothing
        Try
            XCert = System.Security.Cryptography.X509Certificates.X509Certificate.CreateFromSignedFile(_PathName)
            If Not XCert Is Nothing Then
                Return New String() {"True", String.Format("{0} ({1})", XCert.Subject, XCert.GetIssuerName()), String.Format("De {0} à {1}", XCert.GetEffectiveDateString, XCert.GetExpirationDateString)}

            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


#End Region
End Class
