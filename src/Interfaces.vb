Imports System.IO
Imports System.Xml

''' <summary>
''' Declares the contracts of the library's helpers. IStandard is the entry point a calling program
''' gets, and each of its GetRd methods returns one helper interface declared below.
''' IoCServiceLocator hands out the classes behind those helpers, one shared instance per class, so
''' any state a helper keeps is seen by every caller. IStandard also carries the loaders of
''' translators, settings and loggers, the text encoding and the licence check, with the same
''' defaults as RdStandardShared's functions of those names. IDataSettings is the store that
''' MessageBoxShow writes and DontShowMessages reads, and ITextFileLogger exposes the StreamWriter
''' its log goes to.
''' </summary>
Public Interface IStandard
    Function GetRdControl() As IControl
    Function GetRdMath() As IMath
    Function GetRdEquation() As IEquation
    Function GetRdStrings() As IStrings
    Function GetRdRegister() As IRegister
    Function GetRdMyCAD() As IMyCAD
    Function GetRdIO() As IIO
    Function GetRdRegEx() As IRegEx
    Function GetRdProcess() As IProcess
    ''' <summary>
    ''' Generic, so each type argument has its own clSerialization(Of T) class and therefore its own
    ''' shared instance from IoCServiceLocator.
    ''' </summary>
    Function GetRdSerialization(Of T)() As ISerialization(Of T)
    Function GetRdDrawing() As IDrawing
    Function GetRdCollection() As ICollection
    Function LoadTranslator(toolSuite As String, toolName As String) As ITranslator
    Function LoadTranslator(_NLSRessourceOrNLSPath As String, _Assembly As Reflection.Assembly) As ITranslator
    ''' <summary>
    ''' There are three ways to reach a settings store: by file path, by version and product, or the
    ''' default one. MessageBoxShow and DontShowMessages both open a store by application version
    ''' and name, so a message hidden under one version is listed and released only under that same
    ''' pair.
    ''' </summary>
    Function LoadDataSettings(_Path As String, Optional _CreateFolderIfNotExists As Boolean = True) As IDataSettings
    Function LoadDataSettings(_Version As String, _ProductName As String, Optional _PreviousVersion As Boolean = False, Optional _MyProductType As MyProductType = MyProductType.MYCADTOOLS) As IDataSettings
    Function LoadDataSettings(Optional _PreviousVersion As Boolean = False) As IDataSettings
    ''' <summary>
    ''' A logger writes only the calls at or above its LoggerLevel. A file logger created at ERROR,
    ''' as RdStandardShared and the example program create one, records Err calls and drops Info,
    ''' Warn and Debug.
    ''' </summary>
    Function GetConsoleLogger(_LoggerLevel As LoggerLevel) As IConsoleLogger
    Function GetTextFileLogger(_LoggerLevel As LoggerLevel, Optional _FileLogName As String = "", Optional _ProductVersion As String = "", Optional _MyProductType As MyProductType = MyProductType.MYCADTOOLS) As ITextFileLogger
    ''' <summary>
    ''' Decoding needs the key used for encoding. Each UTF-8 byte is XORed with (key code +
    ''' position) And 255, a step that undoes itself, and base 64 carries the bytes. For example,
    ''' with a two-byte key the byte at position 3 is mixed with the second key code plus 3.
    ''' </summary>
    Function DecodingText(_Text As String, Optional _Key As String = "OL") As String
    Function EncodingText(_Text As String, Optional _Key As String = "OL") As String
    ''' <summary>
    ''' In RdStandardShared the decision is handed unchanged to LicenceService.IsValid.
    ''' </summary>
    Function CheckLicence(_Licence As String) As Boolean
    ''' <summary>
    ''' Widens each byte to an Integer in the same order. MixWithKey adds the position to these
    ''' codes and masks with And 255 to bring the sum back to a byte, so 250 + 10 = 260 becomes 4.
    ''' </summary>
    Function ConvertBytesToInt(_Bytes As Byte()) As Integer()
    Function LoadCreatePatternSerialization() As ICreatePatternSerialization
End Interface

Public Interface IControl
    ''' <summary>
    ''' Looks only among the direct children of _Control. In the tests a panel placed on the form is
    ''' found, but the SplitContainer inside that panel is not, and the result is Nothing.
    ''' </summary>
    Function GetControlByName(ByVal _Name As String, ByVal _Control As Control) As Control
    ''' <summary>
    ''' The overloads pick where the state lives. With a version and product it goes to that
    ''' product's settings, which the tests remove with its user data folder. With only an indice it
    ''' goes to the default settings under the key FormState, and with an XML path it goes to that
    ''' file. _InternalControls adds inner controls' state such as a SplitterDistance, and _Indice
    ''' keeps several states of one form apart.
    ''' </summary>
    Sub GetFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Indice As String, ByVal _Version As String, ByVal _ProductName As String, ByVal _XmlPath As String, Optional ByVal _MyProductType As MyProductType = MyProductType.MYCADTOOLS)
    ''' <summary>
    ''' On restore, a position off every screen is pulled back, so a form saved at Left -500 returns
    ''' at 0. A form saved maximized is maximized again with its earlier bounds. A form with nothing
    ''' saved for its indice is centred on the primary screen.
    ''' </summary>
    Sub GetFormState(ByVal _thisForm As Form)
    Sub GetFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean)
    Sub GetFormState(ByVal _thisForm As Form, ByVal _Indice As String)
    Sub GetFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Indice As String)
    Sub GetFormState(ByVal _thisForm As Form, ByVal _Version As String, ByVal _ProductName As String)
    Sub GetFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Version As String, ByVal _ProductName As String)
    Sub GetFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Indice As String, ByVal _Version As String, ByVal _ProductName As String)
    Sub GetFormState(ByVal _thisForm As Form, ByVal _Indice As String, ByVal _Version As String, ByVal _ProductName As String, Optional ByVal _MyProductType As MyProductType = MyProductType.MYCADTOOLS)
    Sub GetFormState(ByVal _XmlPath As String, ByVal _thisForm As Form)
    Sub GetFormState(ByVal _thisForm As Form, ByVal _XmlPath As String, ByVal _InternalControls As Boolean)
    Sub GetFormState(ByVal _XmlPath As String, ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Indice As String)
    Sub GetFormState(ByVal _XmlPath As String, ByVal _thisForm As Form, ByVal _Indice As String)
    ''' <summary>
    ''' These overloads mirror GetFormState's, so a state is found only through the same destination
    ''' and indice. In an XML file an inner control's value is an element named
    ''' form.control.property, such as frmState.scMain.SplitterDistance.
    ''' </summary>
    Sub SaveFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Indice As String, ByVal _Version As String, ByVal _ProductName As String, ByVal _XmlPath As String)
    Sub SaveFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean)
    Sub SaveFormState(ByVal _thisForm As Form, ByVal _Indice As String)
    Sub SaveFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Indice As String)
    Sub SaveFormState(ByVal _thisForm As Form, ByVal _Version As String, ByVal _ProductName As String)
    Sub SaveFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Version As String, ByVal _ProductName As String)
    Sub SaveFormState(ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Indice As String, ByVal _Version As String, ByVal _ProductName As String)
    Sub SaveFormState(ByVal _thisForm As Form, ByVal _Indice As String, ByVal _Version As String, ByVal _ProductName As String)
    Sub SaveFormState(ByVal _XmlPath As String, ByVal _thisForm As Form)
    Sub SaveFormState(ByVal _thisForm As Form, ByVal _XmlPath As String, ByVal _InternalControls As Boolean)
    Sub SaveFormState(ByVal _XmlPath As String, ByVal _thisForm As Form, ByVal _InternalControls As Boolean, ByVal _Indice As String)
    Sub SaveFormState(ByVal _XmlPath As String, ByVal _thisForm As Form, ByVal _Indice As String)
    ''' <summary>
    ''' Fills _AllControls depth first, each control before its children. A form holding a panel
    ''' that holds a SplitContainer gives the panel, the SplitContainer and then its two unnamed
    ''' panels.
    ''' </summary>
    Sub GetAllControls(ByRef _ParentControl As Control, ByRef _AllControls As List(Of Control))
    Function ShowMessage(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon, ByVal _Form As Form, ByVal _Application As String) As DialogResult
    Function ShowMessage(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon) As DialogResult
    Function ShowMessage(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon, ByVal _Form As Form) As DialogResult
    Function ShowMessage(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon, ByVal _Application As String) As DialogResult
    ''' <summary>
    ''' The typed text comes back through the ByRef _Reply, and the button pressed comes back as the
    ''' result.
    ''' </summary>
    Function InputBoxMessage(ByVal _FormParent As Form, ByVal _Message As String, ByRef _Reply As String, Optional ByVal _Title As String = "myCADtools") As DialogResult
    ''' <summary>
    ''' The fullest overload has the parameters of MessageBoxShow's constructor. That form keys a
    ''' hidden message by the MD5 of its text, so a change of even one character in the text makes
    ''' the message show again.
    ''' </summary>
    Function ShowMessageDontShowAgain(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon) As DialogResult
    Function ShowMessageDontShowAgain(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon, ByVal _Form As Form) As DialogResult
    Function ShowMessageDontShowAgain(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon, ByVal _Title As String) As DialogResult
    Function ShowMessageDontShowAgain(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon, ByVal _Form As Form, ByVal _Title As String) As DialogResult
    Function ShowMessageDontShowAgain(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon, ByVal _Form As Form, ByVal _Application As String, ByVal _Hyperlink As String) As DialogResult
    ''' <summary>
    ''' DontShowMessages, given an application name and version, lists the messages hidden under
    ''' that pair. It releases the ticked ones by suppressing their keys.
    ''' </summary>
    Sub ShowHiddenMessage(ByVal _ApplicationName As String, ByVal _ApplicationVersion As String, ByVal _Form As Form)
    Sub ShowHiddenMessage()
    Sub ShowHiddenMessage(ByVal _ApplicationName As String, Optional ByVal _ApplicationVersion As String = "")
    Sub ShowHiddenMessage(ByVal _Form As Form)
    Sub ShowHiddenMessage(ByVal _ApplicationName As String, ByVal _Form As Form)
    Sub ShowHiddenMessage(ByVal _Form As Form, ByVal _ApplicationVersion As String)
    ''' <summary>
    ''' Strips from a text box what isn't part of a number. In the tests "12a" and "a1b2c" become
    ''' "12", "1,5" becomes 1 and 5 around the currency decimal separator, and "7-" becomes "76".
    ''' With WithOperator True, "7-" stays as it is.
    ''' </summary>
    Sub SuppressAlphaChars(ByVal obTextBox As Control, Optional ByVal WithOperator As Boolean = False)
    ''' <summary>
    ''' The FolderSelectDialog wraps WinForms' FolderBrowserDialog, and its FileName holds the
    ''' folder only after ShowDialog has returned True.
    ''' </summary>
    Function OpenFolderDialog() As FolderSelect.FolderSelectDialog
End Interface

Public Interface IMath
    Function ConvertSecondsToTime(_lgSeconds As Long, Optional _Format As String = "") As String
    Function ConvertStrToDbl(_stValue As String) As Double
    Function ConvertFractionToDbl(ByVal stValue As String) As Double
    Function GetRadToDegValue(ByVal _dbValue As Double) As Double
    Function GetDegToRadValue(ByVal _dbValue As Double) As Double
    Function GetCurrencyDecimalSeparator() As String
    Function GetAlphaFromInteger(inValue As Integer) As String
    Function GetIntegerFromAlpha(stValue As String) As Integer
    Function GetAngleBetweenToVectors(_Vector1() As Double, _Vector2() As Double) As Double
    Function GetTangentePointsByExtPoint(_PointCenter As PointF, _Radius As Single, _PointExt As PointF) As PointF()
    Function IntersectionOfTwoCircles(_Center0 As PointF, _R0 As Single, _Center1 As PointF, _R1 As Single) As PointF()
End Interface

Public Interface IEquation
    ''' <summary>
    ''' Same values as NCalc's EvaluateOptions, which clEquation hands them on as.
    ''' </summary>
    Enum OptionEquation
        ''' <summary>
        ''' Powers of two so options combine with Or, for example IgnoreCase Or NoCache is 6.
        ''' </summary>
        None = 1
        IgnoreCase = 2
        NoCache = 4
        IterateParameters = 8
    End Enum
    Property Options As OptionEquation
    Property Parameters As List(Of Tuple(Of String, Double))
    Property Formula As String
    Function Evaluate() As String
End Interface

Public Interface IStrings
    Function SplitString(_Value As String, _Split As String(), Optional _RemoveEmptyEntries As Boolean = True) As List(Of String)
    Function Split(_Field As String, _Separator As String, _bRemoveEmptyEntries As Boolean) As List(Of String)
    Function GetTimeStamp(Optional _Pattern As String = "yyyyMMdd_HHmmss") As String
    Sub AddArrayList(ByRef _List As Array, _Value As Object, Optional _NoDuplicate As Boolean = False, Optional ByRef _Existe As Boolean = False)
    Function AddCollection(_Collection1 As Collection, _Collection2 As Collection) As Collection
    Function SuppressAccents(_Text As String) As String
End Interface

Public Interface IDrawing
    Function ConvertGraphicsUnit(_Value As Double, _FromUnit As GraphicsUnit, _ToUnit As GraphicsUnit, Optional _Digit As Integer = -1) As Double
End Interface

Public Interface ISerialization(Of T)
    Function Serialize(_Instance As T) As String
    Function Deserialize(_Instance As String) As T
    Function SerializeData(_Instance As T) As String
    Function DeserializeData(_Instance As String) As T
End Interface

Public Interface ICreatePatternSerialization
    Function Serialize(Of T)(_Instance As T) As String
    Function Deserialize(Of T)(_Instance As String) As T
End Interface

Public Interface IDataSettings
    Sub ClearInstance()
    ReadOnly Property pPath As String
    ReadOnly Property pVersion As String
    ReadOnly Property pProductName As String
    Sub SaveXMLSetting(_Key As String, _Name As String, _Value As String)
    ''' <summary>
    ''' _Value is the default returned when _Key has no _Name entry. Entry names are the key plus a
    ''' suffix such as ".Text" or ".Result", and MessageBoxShow treats the empty default as no
    ''' remembered answer.
    ''' </summary>
    Function GetXMLSetting(_Key As String, _Name As String, _Value As String) As String
    ''' <summary>
    ''' Each hidden message is one key starting with MessageBoxShow.KeyPrefix, holding a .Text and a
    ''' .Result entry. DontShowMessages filters these keys on that prefix.
    ''' </summary>
    Function GetXMLKeys() As List(Of String)
    ''' <summary>
    ''' Removes a whole key with its entries. This is how a hidden message is released and how the
    ''' form state tests clear the FormState key.
    ''' </summary>
    Sub SuppressXMLKey(_Key As String)
End Interface

Public Interface IIO
    Sub DisplayFileProperties(_FileName As String, _Parent As Form)
    Function ReplacePathToSpecialFolder(_Path As String) As String
    Function ReplaceSpecialFolderToPath(_Path As String) As String
    Function GetExePath(ByRef _PathName As String) As Boolean
    ''' <summary>
    ''' The tests delete GetUserDataFolderPath(version, product) to remove what SaveFormState stored
    ''' for that product.
    ''' </summary>
    Function GetUserDataFolderPath(Optional _Version As String = "", Optional _ProductName As String = "", Optional _Editor As String = "Sysaza", Optional _MyProductType As MyProductType = MyProductType.MYCADTOOLS) As String
    Function GetUserDocumentFolderPath(_ProductName As String, Optional _myProductType As MyProductType = MyProductType.MYCADTOOLS) As String
    Function GetAllUserDataFolderPath(Optional _Version As String = "", Optional _ProductName As String = "", Optional Editor As String = "Sysaza") As String
    Function GetFileAttributes(_PathName As String, _Attribut As FileAttributes) As Boolean
    Function CreateSaveFile(_ToolName As String, _Version As String) As XmlDocument
    Function GetDirectories(_Path As String, Optional _OnlyFirstLevel As Boolean = False) As IList(Of String)
    Function RemoveProhibitedCharacters(_PathName As String, Optional _ProhibitedCharacters As String = "\/:*?""""<>|") As String
    Function IsDirectory(path As String) As Boolean
    Function IsFile(_Path As String) As Boolean
    Function IsReadOnlyFile(_Path As String) As Boolean
    Sub GetAllFiles(_DirectoryPath As String, ByRef _FilesInfo() As System.IO.FileInfo, Optional _OnlyFirstLevel As Boolean = True)
    Function GetSignature(_PathName As String) As String()
End Interface

Public Interface ITranslator
    ReadOnly Property ToolSuite As String
    ReadOnly Property ToolName As String
    Sub SetLanguage(ByVal _Language As e_Language)
    Function GetManagedLanguages() As String()
    Function GetLangage() As String
    Function GetLangageType() As e_Language
    ''' <summary>
    ''' Labels name what they translate, such as DontShowMessages.swfbShow.Text for that form's
    ''' button, and the forms translate their texts through this on Load.
    ''' </summary>
    Function Traduction(ByVal label As String, Optional values() As String = Nothing) As String
    Function Traduction(ByVal label As String, ByVal stLangue As String, Optional values() As String = Nothing) As String
    Sub TraductionsForm(ByVal oControlParent As System.Windows.Forms.Control, ByVal oForm As System.Windows.Forms.Control, ByVal oToolTip As ToolTip)
    Sub CreateXmlTraduction(ByVal _Form As System.Windows.Forms.Form, ByVal _PathXML As String, Optional ByVal _ToolTip As System.Windows.Forms.ToolTip = Nothing)
    Sub CreateXmlTraduction(ByVal _Form As System.Windows.Forms.Control, ByVal _PathXML As String, Optional ByVal _ToolTip As System.Windows.Forms.ToolTip = Nothing)
    Sub TraductionsWindow(ByRef _Control As System.Windows.DependencyObject)
    Function CreateXmlFromForm(ByVal oControlParent As System.Windows.Forms.Control, ByVal oForm As Form, ByVal stPathXML As String, Optional ByVal oToolTip As System.Windows.Forms.ToolTip = Nothing) As Boolean
End Interface

Public Interface ILogger
    Property pLoggerLevel As LoggerLevel
    Sub Info(_Message As String)
    Sub Warn(_Message As String)
    Sub Debug(_Message As String)
    Sub Err(_Message As String)
    ''' <summary>
    ''' The Exception overload lets a caught exception be logged whole, as the example program does
    ''' with a refused licence.
    ''' </summary>
    Sub Err(_Exception As Exception)
End Interface

Public Interface IConsoleLogger
    Inherits ILogger
End Interface

Public Interface ITextFileLogger
    Inherits ILogger
    ''' <summary>
    ''' The example program casts this writer's BaseStream to a FileStream to tell the user the log
    ''' file's name.
    ''' </summary>
    Property pLogFile As StreamWriter
End Interface

Public Interface IRegister
    ''' <summary>
    ''' clRegister reads from the default registry view and returns Nothing when the key or value is
    ''' missing. clmyCAD turns that into a single empty link.
    ''' </summary>
    Function GetValue(_Hive As Microsoft.Win32.RegistryHive, _Key As String, _Name As String) As String
End Interface

Public Interface IRegEx
    ''' <summary>
    ''' clRegEx accepts an optional drive letter and colon, then only characters other than &lt;
    ''' &gt; : " | ? * and control characters. So C:\a\b passes and C:\a:b fails.
    ''' </summary>
    Function IsCorrectPathName(_Path As String) As Boolean
End Interface

Public Interface IMyCAD
    ''' <summary>
    ''' The registry value is split on ";", so "a;b" gives two links.
    ''' </summary>
    Function GetWebSiteLink(_SiteWebLink As e_SiteWebLink) As String()
End Interface

''' <summary>
''' Declares no members; clProcess implements it so that IStandard can hand it out.
''' </summary>
Public Interface IProcess
End Interface

Public Interface ICollection
End Interface
