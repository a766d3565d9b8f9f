Public Enum MyProductType
    MYCADTOOLS
    MYPDMTOOLS
    SOLIDWATCH
End Enum

''' <summary>
''' In rising order: a logger writes the calls at or above its own level.
''' </summary>
Public Enum LoggerLevel
    DEBUG
    INFO
    WARN
    [ERROR]
End Enum

''' <summary>
''' The values are the indexes of clTranslator.GetLangage's table.
''' </summary>
Public Enum e_Language
    FR
    EN
    DE
    KO
    Zh
    PL
    ES
    IT
End Enum

Public Enum e_SiteWebLink
    myCADServices
End Enum

Public Enum enmDevelopper
    BELTAFEN
End Enum

Public Structure s_SpecialFolder
    Public Emun As Environment.SpecialFolder
    Public stName As String
End Structure

''' <summary>
''' Marks a member that is not to be modified, with its developer and the reason.
''' </summary>
Public Class NoModifyAttribute
    Inherits Attribute
    Public Sub New(_Developper As enmDevelopper, _Reason As String)
    End Sub
End Class

''' <summary>
''' A WPF element to translate, with its translation keys and its current text.
''' </summary>
Public Class TranslateObject
    Public FullName As String
    Public FullNameTooltip As String
    Public Text As String
    Public Control As System.Windows.DependencyObject
End Class
