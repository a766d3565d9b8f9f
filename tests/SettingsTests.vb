Imports System.IO

''' <summary>
''' DataSettings: by path, by version and product, defaults, and the warnings about the file.
''' </summary>
Public Class SettingsTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh folder and product name for each test instance keep the tests' files and cached
    ''' settings apart.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "RdSettings" & Guid.NewGuid().ToString("N"))
    Private ReadOnly product As String = "RdTest" & Guid.NewGuid().ToString("N")

    ''' <summary>
    ''' Removes every folder the tests can write, including the per-version user folders of the
    ''' random product, and empties the shared instance cache so the next test loads from scratch.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        For Each version In {"2029", "2030"}
            Dim productFolder As String = IoCServiceLocator.GetRdIO().GetUserDataFolderPath(version, product)
            If Directory.Exists(productFolder) Then Directory.Delete(productFolder, True)
        Next
        DataSettings.dataSettingsInstances = Nothing
    End Sub

    <Fact>
    Public Sub SettingsAreSavedReadListedAndSuppressed()
        ' A folder path is completed with DataSettings.xml, and loading the same path again
        ' returns the cached instance rather than a new one.
        Dim settings As IDataSettings = DataSettings.LoadDataSettings(folder)
        Assert.Equal(Path.Combine(folder, "DataSettings.xml"), settings.pPath)
        Assert.Same(settings, DataSettings.LoadDataSettings(folder))

        ' Names are grouped under keys: "Name" exists under both Settings and Other with separate
        ' values, and a name saved only under Other is not found under Settings, where the default
        ' is returned.
        settings.SaveXMLSetting("Settings", "Name", "Value")
        settings.SaveXMLSetting("Other", "Name", "Second")
        Assert.Equal("Value", settings.GetXMLSetting("Settings", "Name", "default"))
        Assert.Equal("default", settings.GetXMLSetting("Settings", "Missing", "default"))
        settings.SaveXMLSetting("Other", "Extra", "Third")
        Assert.Equal("default", settings.GetXMLSetting("Settings", "Extra", "default"))
        ' Keys are listed in the order they were first saved.
        Assert.Equal({"Settings", "Other"}, settings.GetXMLKeys())
        ' Each setting is stored as an element named after it, inside its key's element.
        Assert.Contains("<Name>Second</Name>", File.ReadAllText(settings.pPath))

        ' Suppressing a key drops it and all its settings from the file.
        settings.SuppressXMLKey("Settings")
        Assert.Equal({"Other"}, settings.GetXMLKeys())

        ' ClearInstance removes the cached object, so the next load reads the file again; a full
        ' file path works as well as a folder.
        settings.ClearInstance()
        Dim reloaded As IDataSettings = DataSettings.LoadDataSettings(Path.Combine(folder, "DataSettings.xml"))
        Assert.NotSame(settings, reloaded)
        Assert.Equal("Second", reloaded.GetXMLSetting("Other", "Name", "default"))
        Assert.Equal({"Other"}, reloaded.GetXMLKeys())
    End Sub

    <Fact>
    Public Sub PathsThatNoFileCanHaveGiveNoSettings()
        ' An empty path, or one holding a character no file name may contain such as "|", yields
        ' Nothing instead of an exception.
        Assert.Null(DataSettings.LoadDataSettings(""))
        Assert.Null(DataSettings.LoadDataSettings(Path.Combine(folder, "a|b")))
    End Sub

    <Fact>
    Public Sub PathsToSpecialFoldersAreKeptAsPlaceholders()
        Dim settings As IDataSettings = DataSettings.LoadDataSettings(folder)
        Dim inLocalData As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "x.xml")
        settings.SaveXMLSetting("Settings", "File", inLocalData)
        ' A path under the local application data folder is saved with the %LocalApplicationData%
        ' placeholder and expanded again when read.
        Assert.Contains("%LocalApplicationData%", File.ReadAllText(settings.pPath))
        Assert.Equal(inLocalData, settings.GetXMLSetting("Settings", "File", ""))
    End Sub

    <Fact>
    Public Sub PreviousVersionSettingsAreReadUntilTheCurrentOnesExist()
        ' The 2029 file is written first; clearing the cache makes the 2030 load see it as the
        ' previous version's settings.
        DataSettings.LoadDataSettings("2029", product).SaveXMLSetting("Settings", "Name", "from 2029")
        DataSettings.dataSettingsInstances = Nothing

        ' While no 2030 file exists, reads fall back to the 2029 values, and the first 2030 save
        ' writes a file that carries them over along with the new key.
        Dim current As IDataSettings = DataSettings.LoadDataSettings("2030", product)
        Assert.Equal("2030", current.pVersion)
        Assert.Equal(product, current.pProductName)
        current.SaveXMLSetting("Other", "Name", "from 2030")
        Assert.Equal({"Settings", "Other"}, current.GetXMLKeys())
        Assert.Equal("from 2029", current.GetXMLSetting("Settings", "Name", "default"))
        Assert.Equal("default", current.GetXMLSetting("Settings", "Missing", "default"))
        Assert.Contains("from 2029", File.ReadAllText(current.pPath))

        Dim currentPath As String = current.pPath
        ' Passing True loads the previous version's file as a separate object; the current
        ' instance, its path and the cached entry for 2030 are left as they were.
        Dim previous As IDataSettings = DataSettings.LoadDataSettings("2030", product, True)
        Assert.Equal(Path.Combine(IoCServiceLocator.GetRdIO().GetUserDataFolderPath("2029", product), "DataSettings.xml"), previous.pPath)
        Assert.Equal(currentPath, current.pPath)
        Assert.Same(current, DataSettings.LoadDataSettings("2030", product))
    End Sub

    <Fact>
    Public Sub EmptyVersionAndProductTakeTheDefaults()
        ' Empty version and product fall back to 2021 and RdStandard, whose file lies in the
        ' folder GetUserDataFolderPath gives with no arguments.
        Dim settings As IDataSettings = DataSettings.LoadDataSettings("", "")
        Assert.Equal("2021", settings.pVersion)
        Assert.Equal("RdStandard", settings.pProductName)
        Assert.Equal(Path.Combine(IoCServiceLocator.GetRdIO().GetUserDataFolderPath(), "DataSettings.xml"), settings.pPath)
    End Sub

    <Fact>
    Public Sub UnreadableFileShowsItsFolderAndWarns()
        Directory.CreateDirectory(folder)
        Dim file As String = Path.Combine(folder, "DataSettings.xml")
        IO.File.WriteAllText(file, "<XML><Settings>")
        ' Loading a malformed file does not fail; the first save shows a warning, in English as
        ' set just before, and then throws the XmlException.
        Dim settings As IDataSettings = DataSettings.LoadDataSettings(file)
        IoCServiceLocator.pStandardTranslator.SetLanguage(e_Language.EN)
        Dim warning As String = ""
        AnswerDialog(Sub(dialog)
                         warning = DialogTexts(dialog)
                         ClickButton(dialog, "OK")
                     End Sub, Sub() Assert.Throws(Of Xml.XmlException)(Sub() settings.SaveXMLSetting("Settings", "Name", "Value")))
        ' The dialog texts come back joined by "|", with the RdStandard caption first.
        Assert.StartsWith("RdStandard|", warning)
        Assert.Contains("The settings file " & file & " can't be read.", warning)
        ' Later reads throw as well, and the broken file is left untouched.
        Assert.Throws(Of Xml.XmlException)(Function() settings.GetXMLKeys())
        Assert.Equal("<XML><Settings>", IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub FileOverTenMegabytesIsDeletedWhenTheUserAgrees()
        Directory.CreateDirectory(folder)
        Dim file As String = Path.Combine(folder, "DataSettings.xml")
        ' Eleven megabytes of spaces keep the XML well formed while passing the 10 MB limit.
        IO.File.WriteAllText(file, "<XML><Settings><Name>Value</Name></Settings>" & New String(" "c, 11 * 1024 * 1024) & "</XML>")
        ' Loading Kept.xml before it exists is allowed; the large file is copied there afterwards.
        Dim kept As IDataSettings = DataSettings.LoadDataSettings(Path.Combine(folder, "Kept.xml"))
        IO.File.Copy(file, kept.pPath)
        Dim questions As Integer = 0
        ' Two reads answered "No" ask only once and still return the stored value.
        For read As Integer = 1 To 2
            Assert.Equal("Value", AnswerDialog(Sub(dialog)
                                                   questions += 1
                                                   ClickButton(dialog, "No")
                                               End Sub, Function() kept.GetXMLSetting("Settings", "Name", "default")))
        Next
        Assert.Equal(1, questions)
        Dim settings As IDataSettings = DataSettings.LoadDataSettings(file)
        IoCServiceLocator.pStandardTranslator.SetLanguage(e_Language.EN)
        Dim question As String = ""
        ' Answering "Yes" deletes the file, so the read returns the default.
        Dim value As String = AnswerDialog(Sub(dialog)
                                               question = DialogTexts(dialog)
                                               ClickButton(dialog, "Yes")
                                           End Sub, Function() settings.GetXMLSetting("Settings", "Name", "default"))
        Assert.Contains("The settings file " & file & " is over 10 MB. Do you want to delete it?", question)
        Assert.Equal("default", value)
        Assert.False(IO.File.Exists(file))
    End Sub

End Class
