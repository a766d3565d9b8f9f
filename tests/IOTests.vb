Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' clIO, with the registry that it reads through clRegister, the path check and the web links.
''' </summary>
Public Class IOTests
    Implements IDisposable

    ''' <summary>
    ''' Both keys live under HKEY_LOCAL_MACHINE and are deleted in Dispose, so writing them needs
    ''' rights on that hive.
    ''' </summary>
    Private Const AppPathsKey As String = "SOFTWARE\Sysaza\myCADtools\App Paths"
    Private Const ToolKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\rdtool.exe"
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "RdIO" & Guid.NewGuid().ToString("N"))
    Private ReadOnly rdIO As clIO = IoCServiceLocator.GetRdIO()

    Public Sub New()
        Directory.CreateDirectory(folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Passing False makes a missing key no error, because only some tests create these keys.
        Registry.LocalMachine.DeleteSubKeyTree(AppPathsKey, False)
        Registry.LocalMachine.DeleteSubKeyTree(ToolKey, False)
        For Each file In Directory.GetFiles(folder, "*", SearchOption.AllDirectories)
            ' The read-only attribute set in FilesFoldersAndAttributes would make Directory.Delete
            ' fail, so every file is reset to Normal first.
            System.IO.File.SetAttributes(file, FileAttributes.Normal)
        Next
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub SpecialFoldersBecomePlaceholdersAndBack()
        Dim install As String = Directory.CreateDirectory(Path.Combine(folder, "install")).FullName
        Using key = Registry.LocalMachine.CreateSubKey(AppPathsKey)
            ' The key's default value is the install folder that the "%myCADtools%" placeholder
            ' stands for.
            key.SetValue("", install)
            key.SetValue("myCADServices", "http://localhost/services;http://localhost/other")
        End Using
        Dim inAppData As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "a.xml")
        Assert.Equal(Path.Combine("%ApplicationData%", "a.xml"), rdIO.ReplacePathToSpecialFolder(inAppData))
        Assert.Equal(inAppData, rdIO.ReplaceSpecialFolderToPath(rdIO.ReplacePathToSpecialFolder(inAppData)))
        Assert.Equal(Path.Combine("%myCADtools%", "b.xml"), rdIO.ReplacePathToSpecialFolder(Path.Combine(install, "b.xml")))
        Assert.Equal(Path.Combine(install, "b.xml"), rdIO.ReplaceSpecialFolderToPath(Path.Combine("%myCADtools%", "b.xml")))
        ' The services placeholder takes the first of the semicolon-separated URLs.
        Assert.Equal("http://localhost/services/help", rdIO.ReplaceSpecialFolderToPath("%myCADservices%/help"))
        Assert.Equal(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "c"), rdIO.ReplaceSpecialFolderToPath(Path.Combine("%CurrentUserApplicationData%", "c")))
        ' A path with no placeholder is returned unchanged, and an empty path stays empty.
        Assert.Equal("plain/path", rdIO.ReplaceSpecialFolderToPath("plain/path"))
        Assert.Equal("", rdIO.ReplacePathToSpecialFolder(""))
    End Sub

    <Fact>
    Public Sub RegistryValuesAndWebLinks()
        Dim register As IRegister = IoCServiceLocator.GetRdRegister()
        Dim myCAD As IMyCAD = IoCServiceLocator.GetRdMyCAD()
        Assert.Null(register.GetValue(RegistryHive.LocalMachine, AppPathsKey, "myCADServices"))
        ' With no registry value, GetWebSiteLink returns one empty string rather than an empty
        ' array.
        Assert.Equal({""}, myCAD.GetWebSiteLink(e_SiteWebLink.myCADServices))
        Using key = Registry.LocalMachine.CreateSubKey(AppPathsKey)
            key.SetValue("myCADServices", "http://localhost/services;http://localhost/other")
        End Using
        Assert.Equal("http://localhost/services;http://localhost/other", register.GetValue(RegistryHive.LocalMachine, AppPathsKey, "myCADServices"))
        Assert.Null(register.GetValue(RegistryHive.LocalMachine, AppPathsKey, "Missing"))
        ' The stored value is split on ";" into one link per URL.
        Assert.Equal({"http://localhost/services", "http://localhost/other"}, myCAD.GetWebSiteLink(e_SiteWebLink.myCADServices))
    End Sub

    <Fact>
    Public Sub PathNamesAreChecked()
        Dim regEx As IRegEx = IoCServiceLocator.GetRdRegEx()
        ' Both / and \ separators and a drive-letter colon are accepted.
        Assert.True(regEx.IsCorrectPathName("/tmp/folder/file.xml"))
        Assert.True(regEx.IsCorrectPathName("C:\Program Files\file.xml"))
        Assert.True(regEx.IsCorrectPathName("relative\file"))
        Assert.False(regEx.IsCorrectPathName(""))
        Assert.False(regEx.IsCorrectPathName(Nothing))
        Assert.False(regEx.IsCorrectPathName("/tmp/a|b"))
        Assert.False(regEx.IsCorrectPathName("/tmp/a?b"))
        ' A colon anywhere other than after the drive letter is rejected, as are |, ? and a tab.
        Assert.False(regEx.IsCorrectPathName("C:\a:b"))
        Assert.False(regEx.IsCorrectPathName("/tmp/a" & vbTab & "b"))
    End Sub

    <Fact>
    Public Sub ExePathIsReadFromAppPaths()
        Dim exe As String = "rdtool.exe"
        ' exe is passed by reference. On failure GetExePath returns False and clears it to "".
        Assert.False(rdIO.GetExePath(exe))
        Assert.Equal("", exe)
        System.IO.File.WriteAllText(Path.Combine(folder, "rdtool.exe"), "")
        Using key = Registry.LocalMachine.CreateSubKey(ToolKey)
            key.SetValue("Path", folder)
        End Using
        ' Only the file name of the argument is looked up under the App Paths key; its "any/" part
        ' is dropped. The result joins the key's "Path" value with "rdtool.exe".
        exe = "any/rdtool.exe"
        Assert.True(rdIO.GetExePath(exe))
        Assert.Equal(Path.Combine(folder, "rdtool.exe"), exe)
    End Sub

    <Fact>
    Public Sub DataAndDocumentFolders()
        Dim localData As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        ' With no arguments, the year is "2021" and the application name is "RdStandard".
        Assert.Equal(Path.Combine(localData, "Sysaza\myCADtools 2021", "RdStandard"), rdIO.GetUserDataFolderPath())
        ' Passing an editor name and a product type changes the parent folder name as well as the
        ' year.
        Assert.Equal(Path.Combine(localData, "Editor\SolidWatch 2030", "Tool"), rdIO.GetUserDataFolderPath("2030", "Tool", "Editor", MyProductType.SOLIDWATCH))
        Dim commonData As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        Assert.Equal(Path.Combine(commonData, "Sysaza\myCADtools 2030", "RdStandard"), rdIO.GetAllUserDataFolderPath("2030"))
        Assert.Equal(Path.Combine(commonData, "Sysaza\myPDMtools 2030", "Tool"), rdIO.GetAllUserDataFolderPath(MyProductType.MYPDMTOOLS, "2030", "Tool"))
        Dim documents As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Assert.Equal(Path.Combine(documents, "myPDMtools", "Tool"), rdIO.GetUserDocumentFolderPath("Tool", MyProductType.MYPDMTOOLS))
        ' An empty tool name gives the product folder alone.
        Assert.Equal(Path.Combine(documents, "myCADtools"), rdIO.GetUserDocumentFolderPath(""))
    End Sub

    <Fact>
    Public Sub FilesFoldersAndAttributes()
        Dim subFolder As String = Directory.CreateDirectory(Path.Combine(folder, "a", "b")).FullName
        Dim file As String = Path.Combine(folder, "one.txt")
        System.IO.File.WriteAllText(file, "1")
        System.IO.File.WriteAllText(Path.Combine(subFolder, "two.txt"), "2")

        ' True limits the listing to the top level. The default descends and lists the parent
        ' before its child.
        Assert.Equal({Path.Combine(folder, "a")}, rdIO.GetDirectories(folder, True))
        Assert.Equal({Path.Combine(folder, "a"), subFolder}, rdIO.GetDirectories(folder))
        Dim files As FileInfo() = Nothing
        ' By default GetAllFiles reads only the top level, so files is {"one.txt"}.
        rdIO.GetAllFiles(folder, files)
        Assert.Equal({"one.txt"}, files.Select(Function(f) f.Name))
        ' With False it recurses, and the results are appended to the array already in files
        ' rather than replacing it, giving {"one.txt", "one.txt", "two.txt"}.
        rdIO.GetAllFiles(folder, files, False)
        Assert.Equal({"one.txt", "one.txt", "two.txt"}, files.Select(Function(f) f.Name))

        Assert.True(rdIO.IsDirectory(folder))
        Assert.False(rdIO.IsDirectory(file))
        Assert.False(rdIO.IsDirectory(Path.Combine(folder, "missing")))
        Assert.True(rdIO.IsFile(file))
        Assert.False(rdIO.IsFile(folder))
        Assert.False(rdIO.IsFile(Path.Combine(folder, "missing")))
        Assert.False(rdIO.IsFile(Path.Combine(folder, "missing", "file.txt")))
        Assert.False(rdIO.IsReadOnlyFile(Path.Combine(folder, "missing", "file.txt")))
        Assert.False(rdIO.IsReadOnlyFile(file))
        Assert.False(rdIO.GetFileAttributes(file, FileAttributes.ReadOnly))
        Assert.False(rdIO.GetFileAttributes("", FileAttributes.ReadOnly))
        System.IO.File.SetAttributes(file, FileAttributes.ReadOnly)
        Assert.True(rdIO.IsReadOnlyFile(file))
        Assert.True(rdIO.GetFileAttributes(file, FileAttributes.ReadOnly))

        ' Each of < > : | ? is removed.
        Assert.Equal("abc.txt", rdIO.RemoveProhibitedCharacters("a<b>:c|?.txt"))
        ' A second argument lists the characters to remove: only "b" goes and the dashes stay.
        Assert.Equal("a--c", rdIO.RemoveProhibitedCharacters("a-b-c", "b"))
        ' GetSignature is reached through the IIO interface; an unsigned text file gives Nothing.
        Assert.Null(CType(rdIO, IIO).GetSignature(file))
    End Sub

    <Fact>
    Public Sub SaveFileHeader()
        Dim header As Xml.XmlDocument = rdIO.CreateSaveFile("tool", "1.2")
        Assert.Equal("XML", header.DocumentElement.Name)
        ' The type is upper-cased in the header, and Date is today's short date.
        Assert.Equal("TOOL", header.DocumentElement.GetAttribute("Type"))
        Assert.Equal("1.2", header.DocumentElement.GetAttribute("Version"))
        Assert.Equal(Date.Now.ToShortDateString(), header.DocumentElement.GetAttribute("Date"))
    End Sub

End Class
