Imports System.IO
Imports System.Xml
Imports System.Windows.Forms


''' <summary>
''' Settings store on top of an XML file, with instances cached by lowercased path or version key.
''' Reads use a fresh forward-only XmlReader per lookup, falling back to an older version's file.
''' Writes go through a lazily loaded XmlDocument that is saved to pPath.
''' </summary>
Public Class DataSettings
    Implements IDataSettings

    ''' <summary>
    ''' Cache shared by every caller. Keys are lowercased before use, so lookups ignore case. One
    ''' instance can sit under two keys: the version/product key and its file path.
    ''' </summary>
    Friend Shared dataSettingsInstances As Dictionary(Of String, DataSettings)
    ''' <summary>
    ''' Fallback reader that GetXMLSetting consults and closes. It is the previous-version file when
    ''' the current file exists; otherwise it is the same object as the main reader.
    ''' </summary>
    Private _DataSettingsAsXmlReaderPreviousVersion As XmlReader
    Private _DataSettingsAsXmlReader As XmlReader

    ''' <summary>
    ''' Drops the whole shared cache, not only this instance. Later LoadDataSettings calls build new
    ''' instances, which load their document from disk again on first use.
    ''' </summary>
    Public Sub ClearInstance() Implements IDataSettings.ClearInstance
        dataSettingsInstances = Nothing
    End Sub

    ''' <summary>
    ''' Returns Nothing until the first LoadDataSettings creates the cache. The key is lowercased to
    ''' match how entries are added, so a Nothing key throws at ToLower.
    ''' </summary>
    Private Shared Function SearchByKey(_key As String) As DataSettings
        If dataSettingsInstances Is Nothing Then Return Nothing
        Dim _DataSettings As DataSettings = Nothing
        Dim lKey = _key.ToLower()
        dataSettingsInstances.TryGetValue(lKey, _DataSettings)
        Return _DataSettings
    End Function


    ''' <summary>
    ''' Constructors are private, so instances come only from LoadDataSettings. This overload leaves
    ''' the path empty, and LoadDataSettings sets it straight after.
    ''' </summary>
    Private Sub New(_Version As String, _ProductName As String)
        _pVersion = _Version
        _pProductName = _ProductName
    End Sub

    Private Sub New(_Path As String)
        _pPath = _Path
    End Sub

    ''' <summary>
    ''' Makes the load-failure warning (Explorer window plus message box) appear at most once per
    ''' instance.
    ''' </summary>
    Private blShowWarn As Boolean = False
    ''' <summary>
    ''' Stops CheckSettings from asking again about an oversized file until a file under the limit
    ''' has been seen.
    ''' </summary>
    Private blAlreadyAsked As Boolean = False

    Public ReadOnly Property pPath As String Implements IDataSettings.pPath
        Get
            Return _pPath
        End Get
    End Property
    Private _pPath As String

    Public ReadOnly Property pVersion As String Implements IDataSettings.pVersion
        Get
            Return _pVersion
        End Get
    End Property
    Private _pVersion As String

    Public ReadOnly Property pProductName As String Implements IDataSettings.pProductName
        Get
            Return _pProductName
        End Get
    End Property
    Private _pProductName As String

    ''' <summary>
    ''' Loaded once on first access and then kept, so SaveXMLSetting, GetXMLKeys and SuppressXMLKey
    ''' work on that in-memory copy and overwrite the file with it. Changes made to the file later
    ''' by other means are lost.
    ''' </summary>
    Private ReadOnly Property pDataSettingsAsXmlDocument As XmlDocument
        Get
            If _pDataSettingsAsXmlDocument Is Nothing Then
                _pDataSettingsAsXmlDocument = GetDataSettingsAsXmlDocument()
            End If
            Return _pDataSettingsAsXmlDocument
        End Get
    End Property
    Private _pDataSettingsAsXmlDocument As XmlDocument
    ''' <summary>
    ''' Unlike the document, a new reader is built on every access, because GetXmlValue consumes and
    ''' closes the reader it is given.
    ''' </summary>
    Private ReadOnly Property pDataSettingsAsXmlReader As XmlReader
        Get
            _pDataSettingsAsXmlReader = GetDataSettingsAsXmlReader()
            Return _pDataSettingsAsXmlReader
        End Get
    End Property
    Private _pDataSettingsAsXmlReader As XmlReader = Nothing

    Private ReadOnly Property pPathOfPreviousVersion As String
        Get
            ' Searches older year folders for an existing file. For an instance created from a
            ' plain path the version is empty, so this yields an empty string and is recomputed on
            ' each access.
            If String.IsNullOrEmpty(_pPathOfPreviousVersion) Then _pPathOfPreviousVersion = GetDataSettingsPath(_pVersion, _pProductName, True)
            Return _pPathOfPreviousVersion
        End Get
    End Property
    Private _pPathOfPreviousVersion As String

    Private ReadOnly Property pPathOfAllUserVersion As String
        Get
            ' Empty when the all-users folder does not exist, so File.Exists on it is False and
            ' this source is skipped.
            If String.IsNullOrEmpty(_pPathOfAllUserVersion) Then _pPathOfAllUserVersion = GetAllUserDataSettingsPath(_pVersion, _pProductName)
            Return _pPathOfAllUserVersion
        End Get
    End Property
    Private _pPathOfAllUserVersion As String

    ''' <summary>
    ''' Writes root/_Key/_Name, creating either element when missing. An empty _Key puts _Name
    ''' directly under the root. If the document was loaded from a previous-version or all-users
    ''' file, saving to _pPath copies that content into the current file.
    ''' </summary>
    Public Sub SaveXMLSetting(_Key As String, _Name As String, _Value As String) Implements IDataSettings.SaveXMLSetting
        Try
            Dim _XmlNode As XmlNode = pDataSettingsAsXmlDocument.DocumentElement
            If Not _XmlNode Is Nothing Then
                Dim _ChildNode As XmlNode
                If Not "".Equals(_Key) Then
                    ' SelectSingleNode takes _Key as an XPath relative to the root, so a plain
                    ' name matches the first child element with that name.
                    _ChildNode = _XmlNode.SelectSingleNode(_Key)
                    If _ChildNode Is Nothing Then
                        _ChildNode = pDataSettingsAsXmlDocument.CreateNode(XmlNodeType.Element, _Key, "")
                        _XmlNode.AppendChild(_ChildNode)
                    End If
                Else
                    _ChildNode = _XmlNode
                End If

                Dim _SubChildNode As XmlNode = _ChildNode.SelectSingleNode(_Name)
                If _SubChildNode Is Nothing Then
                    _SubChildNode = pDataSettingsAsXmlDocument.CreateNode(XmlNodeType.Element, _Name, "")
                    _ChildNode.AppendChild(_SubChildNode)
                End If

                ' Paths are rewritten to special-folder form before storing. GetXmlValue applies
                ' the reverse mapping when reading.
                _SubChildNode.InnerText = IoCServiceLocator.GetRdIO.ReplacePathToSpecialFolder(_Value)
                If Not String.IsNullOrEmpty(_pPath) Then pDataSettingsAsXmlDocument.Save(_pPath)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns the text of _Key/_Name from the current file, else from the fallback file, else the
    ''' default _Value. A key that exists with empty text returns "" rather than the default.
    ''' </summary>
    Public Function GetXMLSetting(_Key As String, _Name As String, _Value As String) As String Implements IDataSettings.GetXMLSetting
        Dim _KeyExist As Boolean
        Try
            Dim _Result As String = GetXmlValue(pDataSettingsAsXmlReader, _Key, _Name, _KeyExist)
            If Not _KeyExist Then
                _Result = GetXmlValue(_DataSettingsAsXmlReaderPreviousVersion, _Key, _Name, _KeyExist)
            End If
            ' Closed on every call because the next access to pDataSettingsAsXmlReader opens new
            ' readers and replaces this field.
            If _DataSettingsAsXmlReaderPreviousVersion IsNot Nothing Then _DataSettingsAsXmlReaderPreviousVersion.Close()
            _Result = If(_KeyExist, _Result, _Value)
            Return _Result
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Only root children that have at least one child node are listed. Keys emptied by
    ''' SuppressXMLKey keep their element but have no children, so they are skipped.
    ''' </summary>
    Public Function GetXMLKeys() As List(Of String) Implements IDataSettings.GetXMLKeys
        Try
            Dim _XmlNode As XmlNode = pDataSettingsAsXmlDocument.DocumentElement
            Dim _ListKeys As List(Of String) = New List(Of String)()
            For Each _ChildNode As XmlElement In _XmlNode.ChildNodes
                If Not _ChildNode.FirstChild Is Nothing Then
                    _ListKeys.Add(_ChildNode.Name)
                End If
            Next
            Return _ListKeys
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Empties the first root child whose name matches exactly (case-sensitive), removing its
    ''' children and attributes but keeping the element, then saves when a path is set.
    ''' </summary>
    Public Sub SuppressXMLKey(_Key As String) Implements IDataSettings.SuppressXMLKey
        Try
            Dim _XmlNode = pDataSettingsAsXmlDocument.DocumentElement

            For Each _ChildNode As XmlElement In _XmlNode.ChildNodes
                If _ChildNode.Name = _Key Then
                    _ChildNode.RemoveAll()
                    Exit For
                End If
            Next
            If Not String.IsNullOrEmpty(_pPath) Then pDataSettingsAsXmlDocument.Save(_pPath)
        Catch ex As Exception
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Normalizes the path to a file (a folder gets DataSettings.xml) and returns the cached
    ''' instance for it, or creates and registers one. Returns Nothing for an empty path or one the
    ''' path-name check rejects.
    ''' </summary>
    Friend Shared Function LoadDataSettings(_Path As String, Optional _CreateFolderIfNotExists As Boolean = True) As IDataSettings
        Try
            If String.IsNullOrEmpty(_Path) Then Return Nothing
            _Path = DataSettings.GetDataSettingsPath(_Path, _CreateFolderIfNotExists)
            If String.IsNullOrEmpty(_Path) Then Return Nothing
            Dim _DataSettings As DataSettings = SearchByKey(_Path)
            If _DataSettings Is Nothing Then
                _DataSettings = New DataSettings(_Path)
                If dataSettingsInstances Is Nothing Then dataSettingsInstances = New Dictionary(Of String, DataSettings)()
                dataSettingsInstances.Add(_Path.ToLower(), _DataSettings)
            End If
            Return _DataSettings
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Looks up the instance both by a text key such as "2022_Prod" or "2022_Prod_previous" and by
    ''' the resolved file path. It then registers whichever of the two is missing, so both lead to
    ''' the same instance. Empty arguments fall back to fixed default version and product strings.
    ''' </summary>
    Friend Shared Function LoadDataSettings(_Version As String, _ProductName As String, Optional _PreviousVersion As Boolean = False, Optional _MyProductType As MyProductType = MyProductType.MYCADTOOLS) As IDataSettings
        Try
            If String.IsNullOrEmpty(_Version) Then _Version = "2021"
            If String.IsNullOrEmpty(_ProductName) Then _ProductName = "RdStandard"
            Dim _DataSettings As DataSettings = Nothing

            Dim lKey As String = _Version & "_" & _ProductName & If(_PreviousVersion, "_previous", "")
            Dim lKeyPath = DataSettings.GetDataSettingsPath(_Version, _ProductName, _PreviousVersion, _MyProductType)
            Dim _DSByKey As DataSettings = SearchByKey(lKey)
            If _DSByKey IsNot Nothing Then _DataSettings = _DSByKey

            Dim _DSByPath = SearchByKey(lKeyPath)
            ' When both lookups hit different instances, the path match wins. The key entry keeps
            ' pointing at the other one.
            If _DSByPath IsNot Nothing Then _DataSettings = _DSByPath

            If dataSettingsInstances Is Nothing Then dataSettingsInstances = New Dictionary(Of String, DataSettings)()
            If _DataSettings Is Nothing Then
                _DataSettings = New DataSettings(_Version, _ProductName)
                dataSettingsInstances.Add(lKey.ToLower(), _DataSettings)
                dataSettingsInstances.Add(lKeyPath.ToLower(), _DataSettings)
            Else
                If _DSByKey Is Nothing Then dataSettingsInstances.Add(lKey.ToLower(), _DataSettings)
                If _DSByPath Is Nothing Then dataSettingsInstances.Add(lKeyPath.ToLower(), _DataSettings)
            End If
            ' The path is reassigned even on a cached instance, so pPath always reflects the
            ' latest resolution, including the older-year file when _PreviousVersion is True.
            _DataSettings._pPath = lKeyPath
            Return _DataSettings
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same folder-or-file rule as the path overload of LoadDataSettings relies on: "C:\Cfg"
    ''' missing with no extension becomes "C:\Cfg\DataSettings.xml", while a path with an extension
    ''' is kept and only its folder is created.
    ''' </summary>
    Private Shared Function GetDataSettingsPath(_Path As String, Optional _CreateFolderIfNotExists As Boolean = True) As String
        Try
            If String.IsNullOrEmpty(_Path) Then Return Nothing
            If Not IoCServiceLocator.GetRdRegEx.IsCorrectPathName(_Path) Then Return Nothing

            ' On vérifie si le chemin donné l'est d'un dossier ?
            Dim blExist As Boolean
            Dim blFolderExist As Boolean = IO.Directory.Exists(_Path)
            If Not blFolderExist Then
                blExist = IO.File.Exists(_Path)
                If Not blExist Then
                    Dim _extension As String = IO.Path.GetExtension(_Path)
                    blFolderExist = "".Equals(_extension)
                End If
            End If
            If blFolderExist Then
                If _CreateFolderIfNotExists Then
                    blExist = IO.Directory.Exists(_Path)
                    If Not blExist Then IO.Directory.CreateDirectory(_Path)
                End If
                _Path = IO.Path.Combine(_Path, "DataSettings.xml")
            Else
                If _CreateFolderIfNotExists Then
                    Dim _FolderPath As String = IO.Path.GetDirectoryName(_Path)
                    blExist = IO.Directory.Exists(_FolderPath)
                    If _CreateFolderIfNotExists AndAlso Not blExist Then IO.Directory.CreateDirectory(_FolderPath)
                End If
            End If
            Return _Path
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Builds the DataSettings.xml path in the per-user data folder. For the previous version it
    ''' walks the years downwards from _Version-1. For _Version "2022" it tries 2021, 2020 and so
    ''' on, stopping at the first folder holding the file. If none matches, it ends on 2015, which
    ''' uses a different folder-owner string. CInt throws for a non-numeric version.
    ''' </summary>
    Private Shared Function GetDataSettingsPath(_Version As String, _ProductName As String, Optional _PreviousVersion As Boolean = False, Optional _MyProductType As MyProductType = MyProductType.MYCADTOOLS) As String
        Try
            If String.IsNullOrEmpty(_Version) OrElse String.IsNullOrEmpty(_ProductName) Then Return String.Empty

            Dim _Path As String = IoCServiceLocator.GetRdIO.GetUserDataFolderPath(_Version, _ProductName, "Sysaza", _MyProductType)
            If _PreviousVersion Then
                ' When _Version is 2015 or lower the loop does not run, and the current version's
                ' path is kept.
                For i As Integer = CInt(_Version) - 1 To 2015 Step -1
                    _Version = i.ToString()
                    If i = 2015 Then ' On reste coller avec la première version de myCADtools
                        _Path = IoCServiceLocator.GetRdIO.GetUserDataFolderPath(_Version, _ProductName, "Talsaro", _MyProductType)
                    Else
                        _Path = IoCServiceLocator.GetRdIO.GetUserDataFolderPath(_Version, _ProductName, "Sysaza", _MyProductType)
                        If File.Exists(Path.Combine(_Path, "DataSettings.xml")) Then Exit For
                    End If
                Next
            End If
            ' Folders are created only for the current version, so searching for an older file
            ' never leaves empty folders behind.
            If Not _PreviousVersion Then
                Dim blFolderExist As Boolean = System.IO.Directory.Exists(_Path)
                If Not blFolderExist Then System.IO.Directory.CreateDirectory(_Path)
            End If
            Dim _strFileName As String = System.IO.Path.Combine(_Path, "DataSettings.xml")
            Return _strFileName
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns "" when the all-users folder is missing, so callers can pass the result straight to
    ''' File.Exists.
    ''' </summary>
    Private Shared Function GetAllUserDataSettingsPath(_Version As String, _ProductName As String, Optional _MyProductType As MyProductType = MyProductType.MYCADTOOLS) As String
        Try
            Dim _Result As String = ""
            If String.IsNullOrEmpty(_Version) OrElse String.IsNullOrEmpty(_ProductName) Then Return String.Empty
            Dim _Path As String = IoCServiceLocator.GetRdIO.GetAllUserDataFolderPath(_MyProductType, _Version, _ProductName, "Sysaza")
            If System.IO.Directory.Exists(_Path) Then
                _Result = System.IO.Path.Combine(_Path, "DataSettings.xml")
            End If
            Return _Result
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Loads the first existing file among current, previous-version and all-users. If none exists,
    ''' it builds an empty document whose root is XML with a Type attribute. A parse error shows the
    ''' warning once per instance and is then rethrown.
    ''' </summary>
    Private Function GetDataSettingsAsXmlDocument() As XmlDocument
        Dim blFileExist As Boolean
        Try
            Dim _DataSettingsAsXmlDocument = New XmlDocument()
            Dim _XmlElement As XmlNode = Nothing
            Dim _XmlAttrb As XmlAttribute = Nothing
            Dim _Filename As String = String.Empty

            If File.Exists(_pPath) Then
                _Filename = _pPath
                blFileExist = True
            ElseIf File.Exists(pPathOfPreviousVersion) Then
                _Filename = pPathOfPreviousVersion
                blFileExist = True
            ElseIf File.Exists(pPathOfAllUserVersion) Then
                _Filename = pPathOfAllUserVersion
                blFileExist = True
            End If

            If blFileExist Then
                Try
                    _DataSettingsAsXmlDocument.Load(_Filename)
                    ' Set after Load, so whitespace in the file was already dropped. It only
                    ' changes how later Save calls write the document.
                    _DataSettingsAsXmlDocument.PreserveWhitespace = True

                Catch
                    If Not blShowWarn Then
                        blShowWarn = True
                        Shell("explorer """ & Path.GetDirectoryName(_Filename) & """", AppWinStyle.NormalNoFocus, False, -1)
                        MessageBox.Show(String.Format(IoCServiceLocator.pStandardTranslator.Traduction("msg011"), _Filename, Environment.NewLine), "RdStandard",
                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    Throw
                End Try

                Return _DataSettingsAsXmlDocument
            End If

            ' This new document is not written to disk here; the file is created by the first
            ' SaveXMLSetting or SuppressXMLKey on an instance with a path.
            _XmlElement = _DataSettingsAsXmlDocument.CreateNode(XmlNodeType.Element, "XML", "")
            _DataSettingsAsXmlDocument.AppendChild(_XmlElement)
            _DataSettingsAsXmlDocument.PreserveWhitespace = True
            _XmlAttrb = _DataSettingsAsXmlDocument.CreateAttribute("Type")
            _XmlAttrb.Value = "Settings RdStandard"
            _XmlElement.Attributes.Append(_XmlAttrb)

            Return _DataSettingsAsXmlDocument
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Opens the current file when it exists, plus the previous-version file as fallback. Otherwise
    ''' it opens the previous-version file, and failing that the all-users file. Each chosen file
    ''' passes CheckSettings first. Returns Nothing when no file exists or the oversized file was
    ''' deleted.
    ''' </summary>
    Private Function GetDataSettingsAsXmlReader() As XmlReader
        Try
            Dim _XmlReader As XmlReader = Nothing
            Dim blFileExist = File.Exists(_pPath)
            If blFileExist Then
                If Not CheckSettings(_pPath) Then Return _XmlReader
                _XmlReader = XmlReader.Create(_pPath)
                blFileExist = File.Exists(pPathOfPreviousVersion)
                If blFileExist Then
                    _DataSettingsAsXmlReaderPreviousVersion = XmlReader.Create(pPathOfPreviousVersion)
                End If
            Else
                blFileExist = File.Exists(pPathOfPreviousVersion)
                If blFileExist Then
                    If Not CheckSettings(pPathOfPreviousVersion) Then Return _XmlReader
                    _XmlReader = XmlReader.Create(pPathOfPreviousVersion)
                Else
                    blFileExist = File.Exists(pPathOfAllUserVersion)
                    If blFileExist Then
                        If Not CheckSettings(pPathOfAllUserVersion) Then Return _XmlReader
                        _XmlReader = XmlReader.Create(pPathOfAllUserVersion)
                    End If
                End If
                ' With no current file the fallback field holds the main reader itself, so
                ' GetXMLSetting's second lookup and its final Close act on that same already-used
                ' reader.
                _DataSettingsAsXmlReaderPreviousVersion = _XmlReader
            End If
            Return _XmlReader
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Moves forward only: the first element named _Key anywhere after the reader's position, then
    ''' the first _Name inside it, then the next node, whose Value is taken as the setting text. The
    ''' reader is closed on every path out, so each reader serves exactly one lookup. A Nothing
    ''' reader returns "" with _KeyExist False.
    ''' </summary>
    Private Function GetXmlValue(_XmlReader As XmlReader, _Key As String, _Name As String, Optional ByRef _KeyExist As Boolean = False) As String
        Dim _SettingValue As String
        Try
            _KeyExist = Not _XmlReader Is Nothing
            If Not _KeyExist Then Return ""

            _KeyExist = _XmlReader.ReadToFollowing(_Key)
            If _KeyExist Then
                '' advance to the content of the key node
                _XmlReader.MoveToContent()
                '' look for the Name first element with that name, inside the key
                _KeyExist = _XmlReader.ReadToDescendant(_Name)
            Else
                _XmlReader.Close()
                Return String.Empty
            End If

            '' advanced to the value node
            '' get the first text node
            _KeyExist = _KeyExist AndAlso _XmlReader.Read()
            _SettingValue = _XmlReader.Value
            If Not String.IsNullOrEmpty(_SettingValue) Then _SettingValue = IoCServiceLocator.GetRdIO.ReplaceSpecialFolderToPath(_SettingValue)
            _XmlReader.Close()
            Return _SettingValue
        Catch ex As System.Xml.XmlException
            _XmlReader.Close()
            _KeyExist = False
            Return String.Empty
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Size guard: above 10 MB (10 × 1,048,576 = 10,485,760 bytes) the user is asked once whether
    ''' to delete the file. Yes deletes it and returns False, so no reader is opened. No, a failed
    ''' delete or an earlier answer keeps the file. A missing file returns True.
    ''' </summary>
    Private Function CheckSettings(_pPath As String) As Boolean
        If Not System.IO.File.Exists(_pPath) Then Return True

        Dim _FI As FileInfo = New FileInfo(_pPath)

        Dim _1KB As Integer = 1024
        ' 1024 squared gives 1,048,576 bytes per megabyte.
        Dim _1MB As Integer = CInt(Math.Pow(_1KB, 2))
        If _FI.Length > 10 * _1MB Then
            If Not blAlreadyAsked AndAlso System.Windows.Forms.MessageBox.Show(Nothing, String.Format(IoCServiceLocator.pStandardTranslator.Traduction("msg015"), _pPath), System.Windows.Forms.Application.ProductName, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation) = System.Windows.Forms.DialogResult.Yes Then
                Try
                    My.Computer.FileSystem.DeleteFile(_pPath)
                    Return False
                Catch ex As Exception
                    System.Windows.Forms.MessageBox.Show(Nothing, ex.Message, System.Windows.Forms.Application.ProductName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                    blAlreadyAsked = True
                    Return True
                End Try
            Else
                blAlreadyAsked = True
            End If
        Else
            ' A file under the limit resets the flag, so a file that grows past 10 MB later is
            ' asked about again.
            blAlreadyAsked = False
        End If
        Return True

    End Function
End Class
