Imports NCalc

''' <summary>
''' Wraps an NCalc Expression. Setting Formula rebuilds it with the current options and reapplies
''' stored parameters, so Options, Parameters and Formula can be set in any order before Evaluate.
''' </summary>
Public Class clEquation
    Implements IEquation

    Private Shared instance As clEquation
    Friend Shared Function GetInstance() As clEquation
        If instance Is Nothing Then instance = New clEquation()
        Return instance
    End Function

    Public Property Options As IEquation.OptionEquation Implements IEquation.Options
        Get
            Return _options
        End Get
        Set(ByVal value As IEquation.OptionEquation)
            ' Values below IgnoreCase are ignored entirely. Values above IterateParameters leave
            ' the stored options unchanged but still push them to the current expression.
            If value >= IEquation.OptionEquation.IgnoreCase Then
                If value <= IEquation.OptionEquation.IterateParameters Then _options = value
                If exp IsNot Nothing Then exp.Options = _options
            End If
        End Set
    End Property

    Public Property Parameters As List(Of Tuple(Of String, Double)) Implements IEquation.Parameters
        Get
            Return _parameters
        End Get
        Set(value As List(Of Tuple(Of String, Double)))
            Me._parameters = value
            If Me.exp Is Nothing Then Return
            ' All parameters are cleared, then each name is set in turn, so a duplicate name keeps
            ' its last value. A Nothing list throws here once an expression exists.
            Me.exp.Parameters.Clear()
            For Each par In value
                Me.exp.Parameters(par.Item1) = par.Item2
            Next
        End Set
    End Property

    Public Property Formula As String Implements IEquation.Formula
        Get
            Return _formula
        End Get
        Set(value As String)
            _formula = value
            exp = New Expression(value, _options)
            If _parameters IsNot Nothing Then Parameters = _parameters
        End Set
    End Property

    Private exp As Expression = Nothing
    Private _options As EvaluateOptions = EvaluateOptions.None
    Private _parameters As List(Of Tuple(Of String, Double))
    Private _formula As String

    Private Sub New()
    End Sub
    Public Sub New(myFormula As String)
        Me.Formula = myFormula
    End Sub

    ''' <summary>
    ''' The result is returned as text. Any failure, including an expression never built because no
    ''' formula was set, is logged and then rethrown.
    ''' </summary>
    Public Function Evaluate() As String Implements IEquation.Evaluate
        Try
            Return exp.Evaluate().ToString()
        Catch ex As Exception
            pRdStandardFileLogger.Err(ex)
            Throw ex
        End Try
    End Function
End Class
