' Translates the texts of Windows Forms and WPF controls from an XML language table, and builds
' that table from an existing form. The table is an embedded resource, loaded once into xmlNlsDoc.
' Its first section holds Translation elements keyed by a Label attribute, with one child element
' per language code. GetLangage resolves the current code from the stored settings index or the
' culture and caches it, and both Traduction overloads look labels up with a language code,
' falling back to "en". TraductionsForm and TraductionsWindow walk control trees, build keys such
' as "Form1.btnOk.Text" and assign the results. CreateXmlTraduction walks a form the same way and
' writes matching Translation entries to a file through the shared xmlCreateFileDoc.
Imports System.Globalization
Imports System.Windows
Imports System.Xml

Public Class clTranslator
    Implements ITranslator

#Region "Private members"
    ''' <summary>
    ''' Cache of the language table, filled on the first read of xmlNlsDoc and never reset, so a
    ''' later SetNLS does not change which table is used.
    ''' </summary>
    Private _xmlNlsDoc As XmlDocument = Nothing

    ''' <summary>
    ''' Assembly contenant la ressource NLS Standard
    ''' </summary>
    Private pNLSRessourceOrNLSPath As String
    ''' <summary>
    ''' With pNLSRessourceOrNLSPath, this names the manifest resource that xmlNlsDoc reads; both are
    ''' set only by the resource overload of LoadTranslator, and xmlNlsDoc needs this assembly to be
    ''' set.
    ''' </summary>
    Private pAssembly As System.Reflection.Assembly

    Private xmlFileDoc As New XmlDocument
    ''' <summary>
    ''' Working document shared by the Create XML methods; each entry point replaces it with a new
    ''' empty document, the private CreateXmlFromForm treats an empty document as the first call of
    ''' a run, and it is set to Nothing after saving.
    ''' </summary>
    Private xmlCreateFileDoc As XmlDocument

    ''' <summary>
    ''' NLS language
    ''' </summary>
    Private pLanguage As String = ""

#End Region

    ''' <summary>
    ''' Load standard language resource
    ''' </summary>
    Public ReadOnly Property xmlNlsDoc() As XmlDocument
        Get
            ' Loaded on first access only; the assembly and the resource name must both have been
            ' set before, which the two-name constructor does not do.
            If _xmlNlsDoc Is Nothing Then
                ' The stream is disposed right after Load, because XmlDocument keeps the parsed
                ' content in memory.
                Using oStream = pAssembly.GetManifestResourceStream(pNLSRessourceOrNLSPath)
                    _xmlNlsDoc = New XmlDocument()
                    _xmlNlsDoc.Load(oStream)
                End Using
            End If
            Return _xmlNlsDoc
        End Get
    End Property

    ''' <summary>
    ''' Sets the two read-only tool properties and leaves the language table unset, so members that
    ''' read xmlNlsDoc cannot work on such an instance.
    ''' </summary>
    Public Sub New(ByVal toolSuite As String, ByVal toolName As String)
        _ToolSuite = toolSuite
        _ToolName = toolName
    End Sub

    ''' <summary>
    ''' Used by the resource overload of LoadTranslator, which fills the fields afterwards.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Set only through the two-argument constructor, Nothing otherwise; the same holds for
    ''' ToolName.
    ''' </summary>
    Public ReadOnly Property ToolSuite As String Implements ITranslator.ToolSuite

    Public ReadOnly Property ToolName As String Implements ITranslator.ToolName

    ''' <summary>
    ''' Chargement path du fichier NLS
    ''' </summary>
    ''' <param name="_NLSRessourceOrNLSPath">Chemin d'accès du fichier de langage</param>
    ''' <remarks>
    ''' Obligatoire pour activer la traduction automatique d'un form
    ''' </remarks>
    Public Sub SetNLS(ByVal _NLSRessourceOrNLSPath As String)
        Try
            ' Only stores the name; the table is read later by xmlNlsDoc, and not at all if it is
            ' already cached.
            pNLSRessourceOrNLSPath = _NLSRessourceOrNLSPath
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Chargmement par défaut dépendant de system globalization appersonnalisé
    ''' </summary>
    ''' <param name="_Assembly">Assembly contenant la ressource XML de langue</param>
    ''' <remarks></remarks>
    Friend Shared Function LoadTranslator(toolSuite As String, toolName As String) As ITranslator
        ' Empty strings are rejected like Nothing, and both are reported as ArgumentNullException
        ' naming the parameter.
        If String.IsNullOrEmpty(toolSuite) Then
            Throw New ArgumentNullException("toolSuite")
        End If
        If String.IsNullOrEmpty(toolName) Then
            Throw New ArgumentNullException("toolName")
        End If
        Return New clTranslator(toolSuite, toolName)
    End Function

    Friend Shared Function LoadTranslator(ByVal _NLSRessourceOrNLSPath As String, ByVal _Assembly As System.Reflection.Assembly) As ITranslator
        Try
            ' The object is built empty and then given the resource name and assembly, so the
            ' table loads lazily on the first lookup.
            Dim newTranslate As New clTranslator
            newTranslate.SetNLS(_NLSRessourceOrNLSPath)
            newTranslate.pAssembly = _Assembly
            Return newTranslate
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Changement de la langue
    ''' </summary>
    ''' <param name="_Language">Langue (FR, EN, ou autre)</param>
    ''' <remarks></remarks>
    Public Sub SetLanguage(ByVal _Language As e_Language) Implements ITranslator.SetLanguage
        Try
            ' Writes the enum's numeric value to the same setting that GetLangage and
            ' GetLangageType read back as an index, so enum values must line up with their tables,
            ' where 0 reads back as fr, 1 as en and so on.
            Dim ds = DataSettings.LoadDataSettings("2021", "myCADpassport", False, MyProductType.MYCADTOOLS)
            ds.SaveXMLSetting("Settings", "ComboBoxLanguage.SelectedIndex", CInt(_Language))
            ' Clearing the cache makes the next GetLangage call read the new index instead of
            ' returning the old code.
            pLanguage = ""
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The table section is the document element's first child, and its first Translation entry
    ''' serves as a sample: each child element name is returned in lower case, so
    ''' &lt;fr/&gt;&lt;en/&gt;&lt;de/&gt; gives {"fr","en","de"}.
    ''' </summary>
    Public Function GetManagedLanguages() As String() Implements ITranslator.GetManagedLanguages
        Try
            Dim root = CType(xmlNlsDoc.DocumentElement.FirstChild, XmlElement)
            Dim firstNode = CType(root.FirstChild, XmlElement)
            Dim langages As New List(Of String)

            For Each language As XmlElement In firstNode.ChildNodes
                langages.Add(language.Name.ToLower)
            Next

            Return langages.ToArray()
        Catch ex As Exception
        End Try
        ' Any failure above, such as a missing section or a non-element child node failing the
        ' cast in the loop, is swallowed, and this fixed pair is returned instead.
        Return New String() {"en", "fr"}
    End Function

    ''' <summary>
    ''' Retourne un code language [fr,en,...]
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLangage() As String Implements ITranslator.GetLangage
        Try

            ' A cached code wins; the settings store is read only while pLanguage is empty, that
            ' is, before the first call and after SetLanguage.
            If pLanguage <> "" Then Return pLanguage

            Dim stLangFromIni As String = ""
            Dim settings As IDataSettings = DataSettings.LoadDataSettings("2021", "myCADpassport", False, MyProductType.MYCADTOOLS)
            If settings IsNot Nothing Then
                ' The stored value is the selected index as text; the default passed here is
                ' empty, which the Select below sends to the culture branch.
                stLangFromIni = settings.GetXMLSetting("Settings", "ComboBoxLanguage.SelectedIndex", "")
            End If
            Dim language As String
            ' Indexes 0 to 12 map to fixed two-letter codes, so a stored "6" gives "es", while
            ' "13" or an empty value falls to the current culture.
            Select Case stLangFromIni
                Case "0"
                    language = "fr"
                Case "1"
                    language = "en"
                Case "2"
                    language = "de"
                Case "3"
                    language = "ko"
                Case "4"
                    language = "zh"
                Case "5"
                    language = "pl"
                Case "6"
                    language = "es"
                Case "7"
                    language = "it"
                Case "8"
                    language = "cs"
                Case "9"
                    language = "ja"
                Case "10"
                    language = "pt"
                Case "11"
                    language = "ru"
                Case "12"
                    language = "tr"
                Case Else
                    ' Takes the culture's two-letter code, for example "de" for de-DE; the
                    ' invariant culture gives "iv", which is kept, and Traduction then falls back
                    ' to the en element for it.
                    language = CultureInfo.CurrentCulture.TwoLetterISOLanguageName
                    language = If(Not String.IsNullOrEmpty(language), language, "en")
            End Select

            ' Cached for every later lookup on this instance until SetLanguage clears it.
            pLanguage = language

            Return language

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Resolves the language as GetLangage does and converts the code to the enum, reading the
    ''' cache when it is filled and the settings index otherwise.
    ''' </summary>
    Public Function GetLangageType() As e_Language Implements ITranslator.GetLangageType
        Try
            Dim language As String
            ' Unlike GetLangage, this branch does not store the resolved code in pLanguage, so
            ' each call made before the first GetLangage rereads the settings.
            If pLanguage = "" Then

                Dim ds = DataSettings.LoadDataSettings("2021", "myCADpassport", False, MyProductType.MYCADTOOLS)
                Dim stLangFromIni As String = ds.GetXMLSetting("Settings", "ComboBoxLanguage.SelectedIndex", "")
                ' Indexes 0 to 7 are mapped here. Indexes 8 to 12 name languages without an
                ' e_Language member, which end as EN below, as they do through GetLangage. Any
                ' other stored value takes the culture code.
                Select Case stLangFromIni
                    Case "0"
                        language = "fr"
                    Case "1"
                        language = "en"
                    Case "2"
                        language = "de"
                    Case "3"
                        language = "ko"
                    Case "4"
                        language = "zh"
                    Case "5"
                        language = "pl"
                    Case "6"
                        language = "es"
                    Case "7"
                        language = "it"
                    Case "8", "9", "10", "11", "12"
                        language = "en"
                    Case Else
                        language = CultureInfo.CurrentCulture.TwoLetterISOLanguageName
                        language = If(Not String.IsNullOrEmpty(language), language, "en")
                End Select
            Else
                language = pLanguage
            End If

            ' Codes without an enum member, including culture codes such as "ja" or "iv", end as
            ' EN.
            Select Case language
                Case "fr"
                    Return e_Language.FR
                Case "en"
                    Return e_Language.EN
                Case "de"
                    Return e_Language.DE
                Case "ko"
                    Return e_Language.KO
                Case "zh"
                    Return e_Language.Zh
                Case "pl"
                    Return e_Language.PL
                Case "es"
                    Return e_Language.ES
                Case "it"
                    Return e_Language.IT
                Case Else
                    Return e_Language.EN
            End Select

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Traduction d'un msg
    ''' </summary>
    ''' <param name="label">Libéllé du msg à traduire</param>
    ''' <param name="values">Valeurs</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Traduction(ByVal label As String,
                               Optional values() As String = Nothing) As String Implements ITranslator.Traduction

        Try

            Dim txt As String = String.Empty
            ' The language code is the element name in the lookup.
            Dim language As String = Me.GetLangage

            If String.IsNullOrEmpty(txt) Then

                ''Section Common
                Dim nodeCommon As XmlElement = CType(xmlNlsDoc.DocumentElement.FirstChild, XmlElement)
                ' méthode 2 avec XPath

                Dim xmlNodeMsg As XmlElement = CType(nodeCommon.SelectSingleNode(String.Format("Translation[@Label='{0}']", label)), XmlElement)
                Dim xmlLang As XmlElement

                ' The label is matched only against the Label attributes of Translation children
                ' of the document element's first child; an unknown label returns an empty string
                ' at once, without formatting.
                If xmlNodeMsg IsNot Nothing Then
                    ' The language code is used as a child element name, so "fr" selects <fr>. A
                    ' missing or empty element falls back to <en>, but an element holding a single
                    ' space, as CreateNLSNode writes for en and de, is returned as that space.
                    xmlLang = DirectCast(xmlNodeMsg.SelectSingleNode(language), XmlElement)
                    If xmlLang Is Nothing OrElse xmlLang.InnerText = String.Empty Then
                        xmlLang = DirectCast(xmlNodeMsg.SelectSingleNode("en"), XmlElement)
                    End If

                    ' When neither the language element nor <en> exists, txt stays empty.
                    If xmlLang IsNot Nothing Then
                        txt = xmlLang.InnerText
                    End If
                Else

                    Return String.Empty

                End If


            End If
            ' Placeholders are filled only for a non-empty values array and a non-empty text:
            ' "Saved {0} files" with {"3"} gives "Saved 3 files". A placeholder index beyond the
            ' array makes String.Format throw FormatException, which is rethrown.
            If values IsNot Nothing Then
                If values.Length > 0 Then
                    If Not String.IsNullOrEmpty(txt) Then
                        txt = String.Format(txt, values)
                    End If
                End If
            End If

            Return txt

        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function Traduction(ByVal label As String, ByVal stLangue As String,
                               Optional values() As String = Nothing) As String Implements ITranslator.Traduction

        Try

            Dim txt As String = String.Empty
            ' The result is discarded; the call only fills the pLanguage cache, while this
            ' overload looks up the language given in stLangue.
            Me.GetLangage()

            If String.IsNullOrEmpty(txt) Then

                ''Section Common
                Dim nodeCommon As XmlElement = CType(xmlNlsDoc.DocumentElement.FirstChild, XmlElement)
                ' méthode 2 avec XPath

                Dim xmlNodeMsg As XmlElement = CType(nodeCommon.SelectSingleNode(String.Format("Translation[@Label='{0}']", label)), XmlElement)
                Dim xmlLang As XmlElement

                If xmlNodeMsg IsNot Nothing Then
                    ' stLangue must be an element name such as "en"; the same fallback to <en>
                    ' applies as in the other overload.
                    xmlLang = DirectCast(xmlNodeMsg.SelectSingleNode(stLangue), XmlElement)
                    If xmlLang Is Nothing OrElse xmlLang.InnerText = String.Empty Then
                        xmlLang = DirectCast(xmlNodeMsg.SelectSingleNode("en"), XmlElement)
                    End If

                    If xmlLang IsNot Nothing Then
                        txt = xmlLang.InnerText
                    End If
                Else

                    Return String.Empty

                End If


            End If
            ' Same formatting rule as the other overload: nothing is formatted for an empty text
            ' or an empty array.
            If values IsNot Nothing Then
                If values.Length > 0 Then
                    If Not String.IsNullOrEmpty(txt) Then
                        txt = String.Format(txt, values)
                    End If
                End If
            End If

            Return txt

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Traduit automatiquement la langue des contrôles du Form spécifié
    ''' </summary>
    ''' <param name="oControlParent"></param>
    ''' <param name="oForm"></param>
    ''' <param name="oToolTip"></param>
    ''' <remarks>
    ''' Mais aussi, rend accessibles tous les contrôles aux outils d'accessibilité tels que Window Eyes
    ''' </remarks>
    Public Sub TraductionsForm(ByVal oControlParent As System.Windows.Forms.Control,
                               ByVal oForm As System.Windows.Forms.Control,
                               ByVal oToolTip As ToolTip) Implements ITranslator.TraductionsForm
        Try

            ' Keys start with the form's Name, so form "frmMain" and button "btnOk" give
            ' "frmMain.btnOk.Text"; oForm stays the same through the recursion while
            ' oControlParent moves down the tree.
            Dim stFormName As String = oForm.Name
            ' Every visited control gets its Name as accessible name, whatever its Tag.
            oControlParent.AccessibleName = oControlParent.Name

            ' Dispatch is on the exact runtime type name, so a subclass with its own name, such as
            ' a class derived from TextBox, goes to Case Else and has its Text translated.
            Select Case oControlParent.GetType.Name
                Case "UserPanel"
                    oControlParent.Text = Traduction(stFormName & "." & oControlParent.Name & ".Text")

                Case "TabControl"
                    Dim oTabControl As System.Windows.Forms.TabControl = CType(oControlParent, System.Windows.Forms.TabControl)
                    For Each oControl As System.Windows.Forms.Control In oTabControl.TabPages
                        ' Page keys include the tab control's name, for example
                        ' "frmMain.tabMain.pageGeneral.Text".
                        oControl.Text = Traduction(stFormName & "." & oTabControl.Name & "." & oControl.Name & ".Text")
                        oControl.AccessibleName = oControl.Name
                        If oToolTip IsNot Nothing Then
                            Dim stToolTip As String = Me.Traduction(stFormName & "." & oTabControl.Name & "." & oControl.Name & ".ToolTip")
                            If stToolTip <> "" Then
                                oToolTip.SetToolTip(oControl, stToolTip)
                            End If
                        End If
                    Next
                Case "ListView"
                    Dim oListView As System.Windows.Forms.ListView = CType(oControlParent, System.Windows.Forms.ListView)
                    For Each objColumn As ColumnHeader In oListView.Columns
                        ' Columns are keyed by position, not name: the first column of "lvFiles"
                        ' uses "frmMain.lvFiles.0.Text", so reordering columns changes which entry
                        ' each one gets.
                        objColumn.Text = Me.Traduction(stFormName & "." & oListView.Name & "." & objColumn.Index.ToString & ".Text")
                    Next
                    If oListView.Groups IsNot Nothing Then
                        Dim i As Integer = 0
                        For Each objGroup As ListViewGroup In oListView.Groups
                            ' Groups are also keyed by position through the counter i, so the
                            ' second group uses "frmMain.lvFiles.Groups.1.Header".
                            objGroup.Header = Me.Traduction(stFormName & "." & oListView.Name & ".Groups." & i & ".Header")
                            i += 1
                        Next
                    End If
                    If oListView.ContextMenuStrip IsNot Nothing Then
                        ' Jumps into the ContextMenuStrip branch with the menu as the parent; from
                        ' here on oControlParent is the menu, including for the child loop at the
                        ' end.
                        oControlParent = oListView.ContextMenuStrip
                        GoTo ContextMenuRecurcive
                    End If

                ' A control with this type name only gets its context menu translated, with the
                ' menu's own Name in the keys.
                Case "RdTreeListView"
                    If oControlParent.ContextMenuStrip IsNot Nothing Then
                        oControlParent = oControlParent.ContextMenuStrip
                        oControlParent.AccessibleName = oControlParent.Name

                        GoTo ContextMenuRecurcive
                    End If

                Case "ToolStrip"
                    Dim oToolStrip As ToolStrip = CType(oControlParent, ToolStrip)

                    '-----------------------------------------------------------------------------
                    'Traite les ToolStripSplitButton
                    '-----------------------------------------------------------------------------
                    For Each oControl As ToolStripItem In oToolStrip.Items
                        ' Top-level item keys include the strip's name, for example
                        ' "frmMain.tsMain.btnSave.ToolTipText".
                        oControl.Text = Traduction(stFormName & "." & oToolStrip.Name & "." & oControl.Name & ".Text")
                        oControl.ToolTipText = Traduction(stFormName & "." & oToolStrip.Name & "." & oControl.Name & ".ToolTipText")
                        oControl.AccessibleName = oControl.Name

                        ' Drop-down items of split and drop-down buttons are keyed by the button's
                        ' name instead of the strip's, such as "frmMain.btnExport.mnuPdf.Text",
                        ' and only one level deep.
                        If oControl.GetType.Name = "ToolStripSplitButton" Then
                            For Each itemsButtonItem As ToolStripItem In CType(oControl, ToolStripSplitButton).DropDownItems
                                itemsButtonItem.Text = Traduction(stFormName & "." & oControl.Name & "." & itemsButtonItem.Name & ".Text")
                                itemsButtonItem.ToolTipText = Traduction(stFormName & "." & oControl.Name & "." & itemsButtonItem.Name & ".ToolTipText")
                                itemsButtonItem.AccessibleName = itemsButtonItem.Name
                            Next
                        End If

                        If oControl.GetType.Name = "ToolStripDropDownButton" Then
                            For Each itemsButtonItem As ToolStripItem In CType(oControl, ToolStripDropDownButton).DropDownItems
                                itemsButtonItem.Text = Traduction(stFormName & "." & oControl.Name & "." & itemsButtonItem.Name & ".Text")
                                itemsButtonItem.ToolTipText = Traduction(stFormName & "." & oControl.Name & "." & itemsButtonItem.Name & ".ToolTipText")
                                itemsButtonItem.AccessibleName = itemsButtonItem.Name
                            Next
                        End If
                    Next


                    '-----------------------------------------------------------------------------
                    For Each oControl As ToolStripItem In oToolStrip.Items
                        oControl.Text = Traduction(stFormName & "." & oToolStrip.Name & "." & oControl.Name & ".Text")
                        oControl.ToolTipText = Traduction(stFormName & "." & oToolStrip.Name & "." & oControl.Name & ".ToolTipText")
                        oControl.AccessibleName = oControl.Name
                    Next
                Case "ContextMenuStrip"
' The ContextMenuRecurcive label lets the ListView and RdTreeListView cases reuse this branch with
' oControlParent set to their menu.
ContextMenuRecurcive:
                    Dim oContextMenuStrip As System.Windows.Forms.ContextMenuStrip = CType(oControlParent, System.Windows.Forms.ContextMenuStrip)
                    For Each obj As Object In oContextMenuStrip.Items


                        ' Only items whose type is exactly ToolStripMenuItem are translated;
                        ' separators and other item types are skipped along with anything under
                        ' them.
                        If obj.GetType.Name = "ToolStripMenuItem" Then
                            Dim oToolStripMenuItem As ToolStripMenuItem = CType(obj, ToolStripMenuItem)
                            oToolStripMenuItem.Text = Traduction(stFormName & "." & oContextMenuStrip.Name & "." & oToolStripMenuItem.Name & ".Text")
                            oToolStripMenuItem.ToolTipText = Traduction(stFormName & "." & oContextMenuStrip.Name & "." & oToolStripMenuItem.Name & ".ToolTipText")
                            oToolStripMenuItem.AccessibleName = oToolStripMenuItem.Name

                            ' The prefix passed down leaves out this item's name, so its direct
                            ' children get keys such as "frmMain.cmsList.mnuChild.Text"; see
                            ' RecurciveGetMenuStrip.
                            RecurciveGetMenuStrip(oToolStripMenuItem, stFormName & "." & oContextMenuStrip.Name)

                        End If
                    Next

                ' Same scheme as the context menu, with the menu strip's name in the keys.
                Case "MenuStrip"
                    Dim oMenuStrip As MenuStrip = CType(oControlParent, Windows.Forms.MenuStrip)
                    For Each obj As Object In oMenuStrip.Items
                        If obj.GetType.Name = "ToolStripMenuItem" Then
                            Dim oToolStripMenuItem As ToolStripMenuItem = CType(obj, ToolStripMenuItem)
                            oToolStripMenuItem.Text = Traduction(stFormName & "." & oMenuStrip.Name & "." & oToolStripMenuItem.Name & ".Text")
                            oToolStripMenuItem.ToolTipText = Traduction(stFormName & "." & oMenuStrip.Name & "." & oToolStripMenuItem.Name & ".ToolTipText")
                            oToolStripMenuItem.AccessibleName = oToolStripMenuItem.Name
                            RecurciveGetMenuStrip(oToolStripMenuItem, stFormName & "." & oMenuStrip.Name)
                        End If
                    Next

                Case "CheckBox"
                    Dim oCheckBox As System.Windows.Forms.CheckBox = CType(oControlParent, System.Windows.Forms.CheckBox)
                    ' A Tag of "No translation" leaves both text and tooltip alone; button-style
                    ' check boxes, whose Appearance is not Normal, keep their text but can still
                    ' get a tooltip.
                    If CStr(oCheckBox.Tag) <> "No translation" Then
                        If oCheckBox.Appearance = System.Windows.Forms.Appearance.Normal Then oCheckBox.Text = Me.Traduction(stFormName & "." & oCheckBox.Name & ".Text")
                        If oToolTip IsNot Nothing Then
                            Dim stToolTip As String = Me.Traduction(stFormName & "." & oCheckBox.Name & ".ToolTip")
                            ' An empty result means the entry is missing or empty, so an existing
                            ' designer tooltip is kept.
                            If stToolTip <> "" Then
                                oToolTip.SetToolTip(oCheckBox, stToolTip)
                            End If
                        End If
                    End If
                Case "TreeView"
                    Dim oTreeView As System.Windows.Forms.TreeView = CType(oControlParent, System.Windows.Forms.TreeView)
                    ' Only root nodes are translated; child nodes keep their text.
                    For Each oNode As System.Windows.Forms.TreeNode In oTreeView.Nodes
                        oNode.Text = Me.Traduction(stFormName & "." & oTreeView.Name & "." & oNode.Name & ".Text")
                    Next
                ' These types keep their text, and only a tooltip is looked up for them.
                Case "CheckedListBox", "ProgressBar", "TextBox", "Panel", "FlowLayoutPanel",
                    "SplitContainer", "TableLayoutPanel", "SplitterPanel", "ToolStripSeparator",
                    "ListBox", "PictureBox",
                    "NumericUpDown", "DateTimePicker", "WebBrowser"
                    If oToolTip IsNot Nothing Then
                        Dim stToolTip As String = Me.Traduction(stFormName & "." & oControlParent.Name & ".ToolTip")
                        If stToolTip <> "" Then
                            oToolTip.SetToolTip(oControlParent, stToolTip)
                        End If
                    End If
                Case Else

                    '----------------------------------------------------------
                    'Gestion du tag 
                    '----------------------------------------------------------
                    If Not TypeOf oControlParent.Tag Is String OrElse CStr(oControlParent.Tag) <> "No translation" Then
                        oControlParent.Text = Me.Traduction(stFormName & "." & oControlParent.Name & ".Text")
                        If oToolTip IsNot Nothing Then
                            Dim stToolTip As String = Me.Traduction(stFormName & "." & oControlParent.Name & ".ToolTip")
                            If stToolTip <> "" Then
                                oToolTip.SetToolTip(oControlParent, stToolTip)
                            End If
                        End If
                    End If
            End Select


            ' Children are visited in every case, after the parent. TryCast gives Nothing for a
            ' non-string Tag, and Nothing compares as "" here, so those children are visited; a
            ' child tagged "No translation" is skipped with all its descendants.
            For Each oControl As System.Windows.Forms.Control In oControlParent.Controls
                If TryCast(oControl.Tag, String) <> "No translation" Then
                    TraductionsForm(oControl, oForm, oToolTip)
                End If
            Next
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Public Sub CreateXmlTraduction(ByVal _Form As System.Windows.Forms.Form,
                                   ByVal _PathXML As String,
                                   Optional ByVal _ToolTip As System.Windows.Forms.ToolTip = Nothing) Implements ITranslator.CreateXmlTraduction
        Try
            ' A new empty document makes the private CreateXmlFromForm treat this call as the
            ' start of a run and choose between loading the file and creating it.
            xmlCreateFileDoc = New XmlDocument()
            ' Returns False only when the file exists and the user declines the prompt, and then
            ' nothing is written.
            If Me.CreateXmlFromForm(_Form, _Form.Name, _PathXML, _ToolTip) Then
                Dim transNode As XmlNode = xmlCreateFileDoc.DocumentElement.FirstChild
                ' Adds placeholders msg001 to msg050 with a single space as text; "00#" turns 7
                ' into "007" and 50 into "050". Labels already present are skipped by
                ' CreateNLSNode, so existing messages are kept.
                For i As Int16 = 1 To 50
                    Me.CreateNLSNode(xmlCreateFileDoc, transNode, "msg" & Format(i, "00#"), " ")
                Next

                ' The whole document is written to the path, replacing the file, and the working
                ' document is released.
                xmlCreateFileDoc.Save(_PathXML)
                xmlCreateFileDoc = Nothing
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub CreateXmlTraduction(ByVal _Form As System.Windows.Forms.Control,
                                   ByVal _PathXML As String,
                                   Optional ByVal _ToolTip As System.Windows.Forms.ToolTip = Nothing) Implements ITranslator.CreateXmlTraduction
        Try
            xmlCreateFileDoc = New XmlDocument()
            ' Same steps as the Form overload, for any control used as the root; its Name is the
            ' key prefix.
            If Me.CreateXmlFromForm(_Form, _Form.Name, _PathXML, _ToolTip) Then
                Dim transNode As XmlNode = xmlCreateFileDoc.DocumentElement.FirstChild
                For i As Int16 = 1 To 50
                    Me.CreateNLSNode(xmlCreateFileDoc, transNode, "msg" & Format(i, "00#"), " ")
                Next

                xmlCreateFileDoc.Save(_PathXML)
                xmlCreateFileDoc = Nothing
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#Region "Translations for WPF"

    Public Sub TraductionsWindow(ByRef _Control As System.Windows.DependencyObject) Implements ITranslator.TraductionsWindow
        Dim _Controls As List(Of TranslateObject) = New List(Of TranslateObject)
        ' The tree is first flattened into a list of named controls with their keys, and the
        ' values are assigned in a second pass.
        TraverseAllControls(_Control, _Controls)

        For Each translateItem As TranslateObject In _Controls

            ' The automation name is set to the key itself, such as "MainWindow.btnOk.Content",
            ' not to the translated text.
            translateItem.Control.SetValue(System.Windows.Automation.AutomationProperties.NameProperty, translateItem.FullName)

            Select Case translateItem.Control.GetType().Name
                Case "Image"
                    Dim img As Controls.Image = CType(translateItem.Control, Controls.Image)
                    img.ToolTip = Traduction(translateItem.FullName)
                Case "TextBlock"
                    Dim tb As Controls.TextBlock = CType(translateItem.Control, Controls.TextBlock)
                    tb.Text = Traduction(translateItem.FullName)
                Case "Button"
                    Dim btn As Controls.Button = CType(translateItem.Control, Controls.Button)
                    btn.Content = Traduction(translateItem.FullName)
                    ' The tooltip is set only when its entry is non-empty; FullNameTooltip is
                    ' filled for buttons only.
                    If Traduction(translateItem.FullNameTooltip) <> "" Then
                        btn.ToolTip = Traduction(translateItem.FullNameTooltip)
                    End If
                Case "Label"
                    Dim lb As Controls.Label = CType(translateItem.Control, Controls.Label)
                    lb.Content = Traduction(translateItem.FullName)
                Case "Expander"
                    Dim expander As Controls.Expander = CType(translateItem.Control, Controls.Expander)
                    expander.Header = Traduction(translateItem.FullName)
                Case "TabItem"
                    Dim tbi As Controls.TabItem = CType(translateItem.Control, Controls.TabItem)
                    tbi.Header = Traduction(translateItem.FullName)
                Case "GridViewColumn"
                    Dim gvc As Controls.GridViewColumn = CType(translateItem.Control, Controls.GridViewColumn)
                    gvc.Header = Traduction(translateItem.FullName)
            End Select

        Next
    End Sub

    Private Sub RecurciveGetMenuStrip(ByVal oToolStripMenuItem As ToolStripMenuItem, ByVal stKeyPrefix As String)
        Try
            For Each obj As Object In oToolStripMenuItem.DropDown.Items
                If obj.GetType.Name = "ToolStripMenuItem" Then
                    Dim itemToolStripMenuItem As ToolStripMenuItem = CType(obj, ToolStripMenuItem)
                    ' Keys follow the same scheme as RecurciveMenuStrip, so the entries written
                    ' there are found here; nested items do not get an accessible name.
                    itemToolStripMenuItem.Text = Traduction(stKeyPrefix & "." & itemToolStripMenuItem.Name & ".Text")
                    itemToolStripMenuItem.ToolTipText = Traduction(stKeyPrefix & "." & itemToolStripMenuItem.Name & ".ToolTipText")

                    ' The recursion ends at items whose drop-down has no menu items.
                    RecurciveGetMenuStrip(itemToolStripMenuItem, stKeyPrefix & "." & itemToolStripMenuItem.Name)
                End If
            Next

        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Create XML"

    Public Function CreateXmlFromForm(ByVal oControlParent As System.Windows.Forms.Control,
                                      ByVal oForm As Form,
                                      ByVal stPathXML As String,
                                      Optional ByVal oToolTip As System.Windows.Forms.ToolTip = Nothing) As Boolean Implements ITranslator.CreateXmlFromForm
        ' Same run as CreateXmlTraduction, but the prefix comes from oForm while the walk starts
        ' at oControlParent.
        xmlCreateFileDoc = New XmlDocument()
        If Me.CreateXmlFromForm(oControlParent, oForm.Name, stPathXML, oToolTip) Then

            Dim transNode As XmlNode = xmlCreateFileDoc.DocumentElement.FirstChild
            For i As Int16 = 1 To 50
                Me.CreateNLSNode(xmlCreateFileDoc, transNode, "msg" & Format(i, "00#"), " ")
            Next
            xmlCreateFileDoc.Save(stPathXML)
            xmlCreateFileDoc = Nothing
        End If
        ' True is returned even when the user declined and nothing was saved.
        Return True

    End Function

    Private Function CreateXmlFromForm(ByVal oControlParent As System.Windows.Forms.Control,
                                       ByVal stFormName As String,
                                       ByVal stPathXML As String,
                                       Optional ByVal oToolTip As System.Windows.Forms.ToolTip = Nothing) As Boolean
        Try

            Dim root As Xml.XmlNode

            ' An empty working document marks the first call of a run; the recursive calls for
            ' child controls find it filled and take the existing root.
            If xmlCreateFileDoc.ChildNodes.Count() = 0 Then
                If System.IO.File.Exists(stPathXML) Then
                    ' The prompt text is the "msg010" entry of the language table, so that table
                    ' must be loadable at this point.
                    If System.Windows.Forms.MessageBox.Show(Traduction("msg010"), "RdStandard", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> DialogResult.Yes Then
                        Return False
                    End If
                    xmlCreateFileDoc.Load(stPathXML)
                    ' An existing file must have NLS as its root with Translations under it;
                    ' otherwise root is Nothing and adding the first entry throws.
                    root = xmlCreateFileDoc.SelectSingleNode("/NLS/Translations") 'Select a single node about the builded xpath, in this case Translations
                Else
                    ' fichier n'est pas présent il faut le créer
                    Dim oRoot As Xml.XmlNode
                    ' A new file gets the skeleton <NLS><Translations/></NLS>, saved at once, so
                    ' the file exists on disk even if a later step throws.
                    oRoot = xmlCreateFileDoc.CreateNode(System.Xml.XmlNodeType.Element, "NLS", "")
                    root = xmlCreateFileDoc.CreateNode(System.Xml.XmlNodeType.Element, "Translations", "")
                    xmlCreateFileDoc.AppendChild(oRoot)
                    oRoot.AppendChild(root)
                    xmlCreateFileDoc.Save(stPathXML)
                End If
            Else
                ' Later calls take the document element's first child as the section, which
                ' matches the node chosen above only while Translations is the first child of NLS;
                ' the lookup in Traduction relies on the same position.
                root = xmlCreateFileDoc.DocumentElement.FirstChild
            End If

            Select Case oControlParent.GetType.Name
                Case "UserPanel"
                    ' The control's current text becomes the fr value of the new entry; see
                    ' CreateNLSNode.
                    Me.CreateNLSNode(xmlCreateFileDoc, root, stFormName & "." & oControlParent.Name & ".Text", oControlParent.Text)

                Case "TabControl"
                    Dim oTabControl As System.Windows.Forms.TabControl = CType(oControlParent, System.Windows.Forms.TabControl)
                    For Each oControl As System.Windows.Forms.Control In oTabControl.TabPages
                        Me.CreateNLSNode(xmlCreateFileDoc, root, stFormName & "." & oTabControl.Name & "." & oControl.Name & ".Text", oControl.Text)
                        ' The tooltip key uses the tab control's name and is written on the first
                        ' page, since later pages produce the same label, which CreateNLSNode
                        ' skips; a tab control with no pages gets no tooltip entry.
                        Me.CreateToolTip(xmlCreateFileDoc, root, stFormName & "." & oControlParent.Name & ".ToolTip", oControlParent, oToolTip)
                    Next

                Case "ListView"
                    Dim oListView As System.Windows.Forms.ListView = CType(oControlParent, System.Windows.Forms.ListView)
                    For Each objColumn As ColumnHeader In oListView.Columns
                        ' Column keys use the index, matching what TraductionsForm looks up.
                        Me.CreateNLSNode(xmlCreateFileDoc, root, stFormName & "." & oListView.Name & "." & objColumn.Index.ToString & ".Text", objColumn.Text)
                    Next
                    If oListView.ContextMenuStrip IsNot Nothing Then
                        ' As in TraductionsForm, oControlParent becomes the menu, so the child
                        ' loop below walks the menu's controls.
                        oControlParent = oListView.ContextMenuStrip
                        GoTo ContextMenuRecurcive
                    End If

                Case "RdTreeListView"
                    If oControlParent.ContextMenuStrip IsNot Nothing Then
                        oControlParent = oControlParent.ContextMenuStrip
                        GoTo ContextMenuRecurcive
                    End If

                Case "ToolStrip"
                    Dim oToolStrip As ToolStrip = CType(oControlParent, ToolStrip)
                    For Each oControl As ToolStripItem In oToolStrip.Items
                        ' A text entry is written for every top-level item, but a tooltip entry
                        ' only for items that have a tooltip.
                        Me.CreateNLSNode(xmlCreateFileDoc, root, stFormName & "." & oToolStrip.Name & "." & oControl.Name & ".Text", oControl.Text)
                        If oControl.ToolTipText <> "" Then
                            Me.CreateNLSNode(xmlCreateFileDoc, root, stFormName & "." & oToolStrip.Name & "." & oControl.Name & ".ToolTipText", oControl.ToolTipText)
                        End If

                    Next
                Case "ContextMenuStrip"
ContextMenuRecurcive:
                    Dim oContextMenuStrip As System.Windows.Forms.ContextMenuStrip = CType(oControlParent, System.Windows.Forms.ContextMenuStrip)
                    For Each obj As Object In oContextMenuStrip.Items
                        ' Only exact ToolStripMenuItem types are written, each followed by its
                        ' whole submenu through RecurciveMenuStrip, with the same keys that
                        ' RecurciveGetMenuStrip reads.
                        If obj.GetType.Name = "ToolStripMenuItem" Then
                            Dim oToolStripMenuItem As ToolStripMenuItem = CType(obj, ToolStripMenuItem)
                            Me.CreateNLSNode(xmlCreateFileDoc, root, stFormName & "." & oContextMenuStrip.Name & "." & oToolStripMenuItem.Name & ".Text", oToolStripMenuItem.Text)
                            If oToolStripMenuItem.ToolTipText <> "" Then
                                Me.CreateNLSNode(xmlCreateFileDoc, root, stFormName & "." & oContextMenuStrip.Name & "." & oToolStripMenuItem.Name & ".ToolTipText", oToolStripMenuItem.ToolTipText)
                            End If
                            Me.RecurciveMenuStrip(oToolStripMenuItem, root, stFormName & "." & oContextMenuStrip.Name)
                        End If
                    Next
                Case "MenuStrip"
                    Dim oMenuStrip As MenuStrip = CType(oControlParent, Windows.Forms.MenuStrip)
                    For Each obj As Object In oMenuStrip.Items
                        If obj.GetType.Name = "ToolStripMenuItem" Then
                            Dim oToolStripMenuItem As ToolStripMenuItem = CType(obj, ToolStripMenuItem)
                            Me.CreateNLSNode(xmlCreateFileDoc, root, stFormName & "." & oMenuStrip.Name & "." & oToolStripMenuItem.Name & ".Text", oToolStripMenuItem.Text)
                            If oToolStripMenuItem.ToolTipText <> "" Then
                                Me.CreateNLSNode(xmlCreateFileDoc, root, stFormName & "." & oMenuStrip.Name & "." & oToolStripMenuItem.Name & ".ToolTipText", oToolStripMenuItem.ToolTipText)
                            End If
                            Me.RecurciveMenuStrip(oToolStripMenuItem, root, stFormName & "." & oMenuStrip.Name)
                        End If
                    Next
                Case "TreeView"
                    Dim oTreeView As System.Windows.Forms.TreeView = CType(oControlParent, System.Windows.Forms.TreeView)
                    ' Root nodes only, as in TraductionsForm.
                    For Each oNode As System.Windows.Forms.TreeNode In oTreeView.Nodes
                        Me.CreateNLSNode(xmlCreateFileDoc, root, stFormName & "." & oTreeView.Name & "." & oNode.Name & ".Text", oNode.Text)
                    Next
                    Me.CreateToolTip(xmlCreateFileDoc, root, stFormName & "." & oControlParent.Name & ".ToolTip", oControlParent, oToolTip)
                ' Text is not recorded for these types, only their tooltip.
                Case "CheckedListBox", "ProgressBar", "TextBox", "Panel", "FlowLayoutPanel",
                    "SplitContainer", "TableLayoutPanel", "SplitterPanel", "ToolStripSeparator",
                    "ListBox", "PictureBox"
                    Me.CreateToolTip(xmlCreateFileDoc, root, stFormName & "." & oControlParent.Name & ".ToolTip", oControlParent, oToolTip)
                ' Unlike TraductionsForm, the Tag is not checked here, so controls tagged "No
                ' translation" still get entries.
                Case Else
                    Me.CreateNLSNode(xmlCreateFileDoc, root, stFormName & "." & oControlParent.Name & ".Text", oControlParent.Text)
                    Me.CreateToolTip(xmlCreateFileDoc, root, stFormName & "." & oControlParent.Name & ".ToolTip", oControlParent, oToolTip)
            End Select

            ' All children are walked whatever their Tag, and they share the same document and
            ' root.
            For Each oControl As System.Windows.Forms.Control In oControlParent.Controls
                Me.CreateXmlFromForm(oControl, stFormName, stPathXML, oToolTip)
            Next

            ' A declined prompt cannot occur in a recursive call, since the document is no longer
            ' empty by then.
            Return True

        Catch ex As Exception
            Throw
        End Try

    End Function

    Private Sub CreateToolTip(ByRef oXmlFile As XmlDocument, ByRef xmlRootNode As XmlNode, ByVal stPathName As String, _
                                ByVal oControl As System.Windows.Forms.Control, ByVal oToolTip As System.Windows.Forms.ToolTip)
        Try
            ' Without a ToolTip component nothing is written; with one, the entry is written even
            ' when the control has no tooltip, and then carries an empty fr value.
            If oToolTip Is Nothing Then Exit Sub
            ' Récupérer le tool tip

            Dim stToolTip As String = oToolTip.GetToolTip(oControl)

            Me.CreateNLSNode(oXmlFile, xmlRootNode, stPathName, stToolTip)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub CreateNLSNode(ByRef oXmlFile As XmlDocument, ByRef xmlRootNode As XmlNode, ByVal stName As String, ByVal stValue As String)
        Try
            ' A label already present under this root is left untouched, so running the creation
            ' again on an existing file only adds new labels and keeps the translations made
            ' since.
            If Not xmlRootNode.SelectSingleNode("Translation[@Label='" & stName & "']") Is Nothing Then Exit Sub

            Dim element As XmlElement
            Dim elementFr As XmlElement
            Dim elementEn As XmlElement
            Dim elementDe As XmlElement
            Dim attrib As XmlAttribute

            ' Builds <Translation Label="frmMain.btnOk.Text"><fr>OK</fr><en> </en><de>
            ' </de></Translation>. The captured text is always stored as fr, while en and de hold
            ' a single space, which Traduction returns as it is rather than falling back.
            element = oXmlFile.CreateElement("Translation")
            elementFr = oXmlFile.CreateElement("fr")
            elementEn = oXmlFile.CreateElement("en")
            elementDe = oXmlFile.CreateElement("de")
            attrib = oXmlFile.CreateAttribute("Label")
            attrib.Value = stName
            element.Attributes.Append(attrib)
            element.AppendChild(elementFr)
            element.AppendChild(elementEn)
            element.AppendChild(elementDe)
            elementFr.InnerText = stValue
            elementEn.InnerText = " "
            elementDe.InnerText = " "
            xmlRootNode.AppendChild(element)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub RecurciveMenuStrip(ByVal oToolStripMenuItem As ToolStripMenuItem, ByVal xmlRootNode As Xml.XmlNode, ByVal stKeyPrefix As String)
        Try
            For Each obj As Object In oToolStripMenuItem.DropDown.Items
                If obj.GetType.Name = "ToolStripMenuItem" Then
                    Dim itemToolStripMenuItem As ToolStripMenuItem = CType(obj, ToolStripMenuItem)
                    ' Entries go into the document that owns the root node, which during a run is
                    ' xmlCreateFileDoc.
                    Dim xmlHelpDoc As Xml.XmlDocument = xmlRootNode.OwnerDocument
                    Me.CreateNLSNode(xmlHelpDoc, xmlRootNode, stKeyPrefix & "." & itemToolStripMenuItem.Name & ".Text", itemToolStripMenuItem.Text)
                    If itemToolStripMenuItem.ToolTipText <> "" Then
                        Me.CreateNLSNode(xmlHelpDoc, xmlRootNode, stKeyPrefix & "." & itemToolStripMenuItem.Name & ".ToolTipText", itemToolStripMenuItem.ToolTipText)
                    End If
                    ' The prefix grows by one name per level: under menu "msMain", item mnuOpen
                    ' inside mnuFile gets "frmMain.msMain.mnuOpen.Text", and its child mnuRecent
                    ' gets "frmMain.msMain.mnuOpen.mnuRecent.Text".
                    Me.RecurciveMenuStrip(itemToolStripMenuItem, xmlRootNode, stKeyPrefix & "." & itemToolStripMenuItem.Name)
                End If
            Next

        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Create and Translations for Window, Usercontrol"


#Region "Translations for Window"
    Private Function GetOwnerWindow(ByRef _Control As System.Windows.DependencyObject) As Windows.Window
        If _Control Is Nothing Then Return Nothing
        ' The test is on the base type's name, so it matches an instance of a class deriving
        ' directly from Window, such as a MainWindow class, but not a plain Window or a deeper
        ' subclass.
        If _Control.GetType.BaseType.Name = "Window" Then Return _Control

        Dim depobj As System.Windows.DependencyObject = _Control
        Do
            ' Walks up the visual parents until a match or the root, and returns Nothing when no
            ' such window is an ancestor.
            depobj = System.Windows.Media.VisualTreeHelper.GetParent(depobj)
            If depobj IsNot Nothing AndAlso depobj.GetType.BaseType.Name = "Window" Then
                Return depobj
            End If
        Loop Until depobj Is Nothing

        Return Nothing

    End Function

    Private Sub TraverseAllControls(ByRef _Control As System.Windows.DependencyObject, ByRef _Controls As List(Of TranslateObject))

        ' The child count minus one is the last index; a leaf gives -1, the loop does not run, and
        ' the recursion ends there.
        Dim total_child As Integer = System.Windows.Media.VisualTreeHelper.GetChildrenCount(_Control) - 1
        For i As Integer = 0 To total_child

            Try
                Dim child As System.Windows.DependencyObject = System.Windows.Media.VisualTreeHelper.GetChild(_Control, i)
                ' The owner is searched from the parent for every child, and the matched cases
                ' below use its Name in each key, so a tree without a matching window throws on
                ' the first control of a matched type.
                Dim oWindow As System.Windows.Window = Me.GetOwnerWindow(_Control)

                ' Each child gets a fresh object, which is added to the list only when the
                ' conditions in its case hold.
                Dim oTranslate As TranslateObject = New TranslateObject
                Select Case child.GetType.Name

                    Case "TabItem"
                        Dim tb As Controls.TabItem = CType(child, Controls.TabItem)
                        ' A Tag of Nothing compares as an empty string here, so untagged controls
                        ' pass; only the tagged control itself is skipped, and its children are
                        ' still visited below.
                        If tb.Tag <> "No translation" Then
                            oTranslate.FullName = String.Format("{0}.{1}.Header", oWindow.Name, tb.Name)
                            oTranslate.Text = tb.Header
                            oTranslate.Control = child
                            If tb.Name <> "" Then
                                ' Tab items need both a name and a non-empty header to be
                                ' collected; images likewise need a name and a tooltip.
                                If tb.Header <> "" Then
                                    _Controls.Add(oTranslate)
                                End If
                            End If
                        End If

                    Case "Image"
                        Dim img As Controls.Image = CType(child, Controls.Image)
                        If img.Tag <> "No translation" Then
                            oTranslate.FullName = String.Format("{0}.{1}.ToolTip", oWindow.Name, img.Name)
                            oTranslate.Text = img.ToolTip
                            oTranslate.Control = child
                            If img.Name <> "" Then
                                If img.ToolTip <> "" Then
                                    _Controls.Add(oTranslate)
                                End If
                            End If
                        End If

                    Case "TextBlock"
                        Dim tb As Controls.TextBlock = CType(child, Controls.TextBlock)
                        If tb.Tag <> "No translation" Then
                            oTranslate.FullName = String.Format("{0}.{1}.Text", oWindow.Name, tb.Name)
                            oTranslate.Text = tb.Text
                            oTranslate.Control = child
                            ' Text blocks are collected with just a name, even when their text is
                            ' empty.
                            If tb.Name <> "" Then
                                _Controls.Add(oTranslate)
                            End If
                        End If

                    Case "Button"
                        Dim btn As Controls.Button = CType(child, Controls.Button)

                        If btn.Tag <> "No translation" Then
                            oTranslate.FullName = String.Format("{0}.{1}.Content", oWindow.Name, btn.Name)
                            If btn.Content IsNot Nothing Then
                                ' Only string content is collected, so buttons holding images or
                                ' panels are left alone; the tooltip key is prepared at the same
                                ' time.
                                If btn.Content.GetType.Name = "String" Then
                                    oTranslate.Text = btn.Content
                                    oTranslate.Control = child
                                    oTranslate.FullNameTooltip = String.Format("{0}.{1}.ToolTip", oWindow.Name, btn.Name)
                                    If btn.Name <> "" Then
                                        _Controls.Add(oTranslate)
                                    End If
                                End If
                            End If
                        End If

                    Case "Expander"
                        Dim expander As Controls.Expander = CType(child, Controls.Expander)
                        If expander.Tag <> "No translation" Then
                            oTranslate.FullName = String.Format("{0}.{1}.Header", oWindow.Name, expander.Name)
                            ' Expects a Header to be set, since ToString is called on it directly.
                            oTranslate.Text = expander.Header.ToString()
                            oTranslate.Control = child
                            If expander.Name <> "" Then _Controls.Add(oTranslate)
                        End If

                    Case "Label"
                        Dim lb As Controls.Label = CType(child, Controls.Label)
                        If lb.Tag <> "No translation" Then
                            oTranslate.FullName = String.Format("{0}.{1}.Content", oWindow.Name, lb.Name)
                            If lb.Content IsNot Nothing Then
                                If lb.Content.GetType.Name = "String" Then

                                    oTranslate.Text = lb.Content
                                    oTranslate.Control = child
                                    If lb.Name <> "" Then

                                        _Controls.Add(oTranslate)

                                    End If
                                End If
                            End If
                        End If

                    Case "ListView"
                        Dim lw As Controls.ListView = CType(child, Controls.ListView)
                        ' The list's View must be a GridView. Columns are keyed by position, such
                        ' as "MainWindow.lvItems.Column(0).Header", and collected only when the
                        ' list has a name.
                        Dim gv As Controls.GridView = CType(lw.View, Controls.GridView)
                        Dim icount As Integer = 0
                        For Each col As Controls.GridViewColumn In gv.Columns
                            oTranslate = New TranslateObject
                            oTranslate.FullName = String.Format("{0}.{1}.Column({2}).Header", oWindow.Name, lw.Name, icount)
                            oTranslate.Text = col.Header.ToString()
                            ' The column itself is stored as the object to update, since columns
                            ' are not reached through the visual tree.
                            oTranslate.Control = col
                            If lw.Name <> "" Then _Controls.Add(oTranslate)
                            icount += 1
                        Next

                    Case Else

                End Select

                ' Every child is descended into, whatever its type or Tag.
                TraverseAllControls(child, _Controls)

            Catch ex As Exception
                ' An error at any level propagates out and stops the whole walk.
                Throw
            End Try

        Next
    End Sub
#End Region

#End Region

End Class
