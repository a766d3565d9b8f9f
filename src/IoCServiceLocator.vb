''' <summary>
''' Hands out the library's helpers, each as its class's single instance, and the library's own
''' translator.
''' </summary>
Friend Class IoCServiceLocator

    ''' <summary>
    ''' Filled on the first read of pStandardTranslator and reused afterwards, so the NLS resource
    ''' is loaded once.
    ''' </summary>
    Private Shared _pStandardTranslator As ITranslator

    ''' <summary>
    ''' The translator of the library's own texts, read from the NLS resource embedded in it.
    ''' </summary>
    Friend Shared ReadOnly Property pStandardTranslator As ITranslator
        Get
            ' The resource is looked up in this library's assembly, not the caller's, so the
            ' library's own texts are found whatever program uses it. Forms such as MessageBoxShow
            ' and DontShowMessages translate their labels through it on Load.
            If _pStandardTranslator Is Nothing Then _pStandardTranslator = clTranslator.LoadTranslator("RdStandard.NLS.xml", GetType(IoCServiceLocator).Assembly)
            Return _pStandardTranslator
        End Get
    End Property

    ''' <summary>
    ''' Each GetRd method returns its class's lazily created shared instance, so every caller works
    ''' on the same object. GetRdSerialization gives one instance per type argument.
    ''' </summary>
    Friend Shared Function GetRdControl() As clControl
        Return clControl.GetInstance()
    End Function

    Friend Shared Function GetRdMath() As clMath
        Return clMath.GetInstance()
    End Function

    Friend Shared Function GetRdEquation() As clEquation
        Return clEquation.GetInstance()
    End Function

    Friend Shared Function GetRdStrings() As clStrings
        Return clStrings.GetInstance()
    End Function

    Friend Shared Function GetRdRegister() As clRegister
        Return clRegister.GetInstance()
    End Function

    Friend Shared Function GetRdMyCAD() As clmyCAD
        Return clmyCAD.GetInstance()
    End Function

    Friend Shared Function GetRdIO() As clIO
        Return clIO.GetInstance()
    End Function

    Friend Shared Function GetRdRegEx() As clRegEx
        Return clRegEx.GetInstance()
    End Function

    Friend Shared Function GetRdProcess() As clProcess
        Return clProcess.GetInstance()
    End Function

    Friend Shared Function GetRdSerialization(Of T)() As clSerialization(Of T)
        Return clSerialization(Of T).GetInstance()
    End Function

    Friend Shared Function GetRdDrawing() As clDrawing
        Return clDrawing.GetInstance()
    End Function

    Friend Shared Function GetRdCollection() As clCollection
        Return clCollection.GetInstance()
    End Function

End Class
