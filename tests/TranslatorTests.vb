Imports System.IO
Imports System.Xml

Public Class TranslatorTests
    Implements IDisposable

    ''' <summary>
    ''' Loaded with this test assembly from Test.NLS.xml, whose managed languages are French and
    ''' English.
    ''' </summary>
    Private ReadOnly translator As ITranslator = clTranslator.LoadTranslator("Test.NLS.xml", GetType(TranslatorTests).Assembly)
    Private ReadOnly xmlPath As String = Path.Combine(Path.GetTempPath(), "RdNls" & Guid.NewGuid().ToString("N") & ".xml")
    Private ReadOnly form As New Form With {.Name = "frmTest", .Text = "Designer title"}
    Private ReadOnly toolTip As New ToolTip()

    ''' <summary>
    ''' The form holds one control for each handled case: a button with a tooltip, a text box, and a
    ''' label tagged "No translation".
    ''' </summary>
    Public Sub New()
        Dim button As New Button With {.Name = "btnOk", .Text = "OK"}
        form.Controls.Add(button)
        form.Controls.Add(New TextBox With {.Name = "txtName", .Text = "typed"})
        form.Controls.Add(New Label With {.Name = "lblKeep", .Text = "kept", .Tag = "No translation"})
        toolTip.SetToolTip(button, "Designer tip")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        File.Delete(xmlPath)
    End Sub

    <Fact>
    Public Sub TranslatesInTheChosenLanguage()
        ' With FR set, labels resolve to French; arguments fill the message's placeholder, a
        ' language code can be passed per call, and an unknown label gives an empty string.
        translator.SetLanguage(e_Language.FR)
        Assert.Equal("fr", translator.GetLangage())
        Assert.Equal(e_Language.FR, translator.GetLangageType())
        Assert.Equal({"fr", "en"}, translator.GetManagedLanguages())
        Assert.Equal("Valider", translator.Traduction("frmTest.btnOk.Text"))
        Assert.Equal("3 fichiers", translator.Traduction("msgCount", {"3"}))
        Assert.Equal("3 files", translator.Traduction("msgCount", "en", {"3"}))
        Assert.Equal("", translator.Traduction("unknown"))

        ' A language the file doesn't hold falls back to English.
        translator.SetLanguage(e_Language.DE)
        ' The chosen language is still reported as DE even though the texts come from English.
        Assert.Equal(e_Language.DE, translator.GetLangageType())
        Assert.Equal("Confirm", translator.Traduction("frmTest.btnOk.Text"))

        ' The standard translator holds shared messages such as msg014 in both English and French.
        IoCServiceLocator.pStandardTranslator.SetLanguage(e_Language.EN)
        Assert.Equal("Select a folder", IoCServiceLocator.pStandardTranslator.Traduction("msg014"))
        Assert.Equal("Sélectionnez un dossier", IoCServiceLocator.pStandardTranslator.Traduction("msg014", "fr"))
    End Sub

    <Fact>
    Public Sub ValuesHoldingBracesComeBackAsTheyAre()
        translator.SetLanguage(e_Language.EN)
        ' An argument containing braces is inserted as it stands rather than being read as another
        ' placeholder.
        Assert.Equal("{x} files", translator.Traduction("msgCount", {"{x}"}))
        Assert.Equal("{x} fichiers", translator.Traduction("msgCount", "fr", {"{x}"}))
    End Sub

    <Fact>
    Public Sub ToolTranslatorNeedsSuiteAndName()
        ' A tool translator keeps its suite and tool names, and an empty suite or a Nothing tool
        ' name throws ArgumentNullException.
        Dim tool As ITranslator = clTranslator.LoadTranslator("Suite", "Tool")
        Assert.Equal("Suite", tool.ToolSuite)
        Assert.Equal("Tool", tool.ToolName)
        Assert.Throws(Of ArgumentNullException)(Function() clTranslator.LoadTranslator("", "Tool"))
        Assert.Throws(Of ArgumentNullException)(Function() clTranslator.LoadTranslator("Suite", CStr(Nothing)))
    End Sub

    <Fact>
    Public Sub TranslatesAFormAndItsToolTips()
        translator.SetLanguage(e_Language.FR)
        ' Title, button text and tooltip are translated, while text box contents and controls
        ' tagged "No translation" keep their text; each control's AccessibleName is set to its
        ' name.
        translator.TraductionsForm(form, form, toolTip)
        Assert.Equal("Essai", form.Text)
        Assert.Equal("Valider", form.Controls("btnOk").Text)
        Assert.Equal("Valide la saisie", toolTip.GetToolTip(form.Controls("btnOk")))
        Assert.Equal("typed", form.Controls("txtName").Text)
        Assert.Equal("kept", form.Controls("lblKeep").Text)
        Assert.Equal("btnOk", form.Controls("btnOk").AccessibleName)
    End Sub

    <Fact>
    Public Sub WritesTheTranslationFileOfAFormAndCompletesIt()
        ' Writing the file stores the current designer texts under fr, tooltips under ".ToolTip"
        ' labels and the form title under "frmTest.frmTest.Text", and also adds message entries
        ' such as msg050.
        translator.CreateXmlTraduction(form, xmlPath, toolTip)
        Dim nls As New XmlDocument()
        nls.Load(xmlPath)
        Assert.Equal("OK", nls.SelectSingleNode("/NLS/Translations/Translation[@Label='frmTest.btnOk.Text']/fr").InnerText)
        Assert.Equal("Designer tip", nls.SelectSingleNode("/NLS/Translations/Translation[@Label='frmTest.btnOk.ToolTip']/fr").InnerText)
        Assert.Equal("Designer title", nls.SelectSingleNode("/NLS/Translations/Translation[@Label='frmTest.frmTest.Text']/fr").InnerText)
        Assert.NotNull(nls.SelectSingleNode("/NLS/Translations/Translation[@Label='msg050']"))

        ' An existing file is completed only when the user agrees, asked in the translator's own texts.
        form.Controls.Add(New Button With {.Name = "btnNew", .Text = "New"})
        ' English is set so the question can be compared; answering "No" leaves the file without
        ' the new button.
        translator.SetLanguage(e_Language.EN)
        Dim question As String = ""
        AnswerDialog(Sub(dialog)
                         question = DialogTexts(dialog)
                         ClickButton(dialog, "No")
                     End Sub, Sub() translator.CreateXmlTraduction(form, xmlPath, toolTip))
        Assert.Equal("RdStandard|Yes|No|Complete the file?", question)
        Assert.DoesNotContain("btnNew", File.ReadAllText(xmlPath))

        ' Answering "Yes" through CreateXmlFromForm adds only the missing control, so btnOk stays
        ' a single entry.
        AnswerDialog(Sub(dialog) ClickButton(dialog, "Yes"), Function() translator.CreateXmlFromForm(form, form, xmlPath, toolTip))
        nls.Load(xmlPath)
        Assert.Equal("New", nls.SelectSingleNode("/NLS/Translations/Translation[@Label='frmTest.btnNew.Text']/fr").InnerText)
        Assert.Single(nls.SelectNodes("/NLS/Translations/Translation[@Label='frmTest.btnOk.Text']").Cast(Of XmlNode)())
    End Sub

End Class
