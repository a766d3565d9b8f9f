''' <summary>
''' Provides string and list helpers: splitting text into lists, formatting the current time,
''' growing an array, merging two Collections and replacing accented Latin letters. None of the
''' methods keep state, so the single instance from GetInstance serves only as the IStrings
''' implementation.
''' </summary>
Public Class clStrings
    Implements IStrings
    Private Sub New()
    End Sub
    Private Shared instance As clStrings = Nothing
    Friend Shared Function GetInstance() As clStrings
        If instance Is Nothing Then instance = New clStrings()
        Return instance
    End Function

    ''' <summary>
    ''' Any separator in _Split cuts the text. With the default True, "a;;b" split on ";" gives a
    ''' and b; with False it gives a, an empty string and b.
    ''' </summary>
    Public Function SplitString(_Value As String, _Split As String(), Optional _RemoveEmptyEntries As Boolean = True) As List(Of String) Implements IStrings.SplitString
        Try
            If _RemoveEmptyEntries Then
                Return _Value.Split(_Split, StringSplitOptions.RemoveEmptyEntries).ToList()
            Else
                Return _Value.Split(_Split, StringSplitOptions.None).ToList()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Unlike SplitString, returns Nothing rather than an empty list when no pieces remain, for
    ''' example for an empty or separator-only field when _bRemoveEmptyEntries is True.
    ''' </summary>
    Public Function Split(_Field As String, _Separator As String, _bRemoveEmptyEntries As Boolean) As List(Of String) Implements IStrings.Split
        Try
            Dim _Items As String()
            Dim _list As List(Of String)
            Dim _Option As StringSplitOptions

            _Option = If(_bRemoveEmptyEntries = True, StringSplitOptions.RemoveEmptyEntries, StringSplitOptions.None)
            _Items = _Field.Split(New String() {_Separator}, _Option)

            If _Items Is Nothing Then Return Nothing
            If _Items.Length <= 0 Then Return Nothing

            _list = New List(Of String)
            For Each item In _Items
                _list.Add(item)
            Next
            Return _list

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The pattern is placed inside a composite format string, so the default gives an eight-digit
    ''' date, an underscore and a six-digit time, while a pattern containing braces changes the
    ''' format and can throw.
    ''' </summary>
    Public Function GetTimeStamp(Optional _Pattern As String = "yyyyMMdd_HHmmss") As String Implements IStrings.GetTimeStamp
        Try
            Return String.Format("{0:" & _Pattern & "}", Now)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' A Nothing list becomes a one-element array. Otherwise ReDim Preserve copies the array into a
    ''' new one with one more slot, which is returned through ByRef _List: {1, 2} plus 3 gives upper
    ''' bound 2 and {1, 2, 3}. With _NoDuplicate, a value equal to an existing element leaves the
    ''' list unchanged and sets _Existe to True, and otherwise _Existe becomes False.
    ''' </summary>
    Public Sub AddArrayList(ByRef _List As Array, _Value As Object, Optional _NoDuplicate As Boolean = False, Optional ByRef _Existe As Boolean = False) Implements IStrings.AddArrayList
        If _List Is Nothing Then
            Dim _nlist As Object() = New Object(0) {}
            _nlist(0) = _Value
            _List = _nlist
            Exit Sub
        End If

        ' The array must convert to Object(); an array of a value type such as Integer() makes
        ' this cast throw.
        Dim _listObj As Object() = CType(_List, Object())
        If _NoDuplicate Then
            For Each _obj As Object In _listObj
                If _obj.Equals(_Value) Then
                    _Existe = True
                    Exit Sub
                End If
            Next : _Existe = False
            ReDim Preserve _listObj(_List.Length)
            _listObj(_List.Length) = _Value
            _List = _listObj
            Exit Sub
        End If
        ReDim Preserve _listObj(_List.Length)
        _listObj(_List.Length) = _Value
        _List = _listObj
    End Sub

    ''' <summary>
    ''' Adds the items without keys, so any keys in the inputs are lost. Duplicates are kept, the
    ''' first collection's items come before the second's, and a Nothing argument counts as empty.
    ''' </summary>
    Public Function AddCollection(_Collection1 As Collection, _Collection2 As Collection) As Collection Implements IStrings.AddCollection
        Dim _OutCollection As New Collection
        If _Collection1 IsNot Nothing Then
            For Each _Object In _Collection1
                _OutCollection.Add(_Object)
            Next
        End If
        If _Collection2 IsNot Nothing Then
            For Each _Object In _Collection2
                _OutCollection.Add(_Object)
            Next
        End If
        Return _OutCollection
    End Function

    ''' <summary>
    ''' Maps only the listed vowels with acute, grave, circumflex or diaeresis marks, plus the
    ''' cedilla, to plain letters; other marks, such as a tilde, are left as they are.
    ''' </summary>
    Public Function SuppressAccents(_Text As String) As String Implements IStrings.SuppressAccents
        _Text = _Text.Replace("á", "a").Replace("à", "a").Replace("â", "a").Replace("ä", "a")
        _Text = _Text.Replace("é", "e").Replace("è", "e").Replace("ê", "e").Replace("ë", "e")
        _Text = _Text.Replace("í", "i").Replace("ì", "i").Replace("î", "i").Replace("ï", "i")
        _Text = _Text.Replace("ó", "o").Replace("ò", "o").Replace("ô", "o").Replace("ö", "o")
        _Text = _Text.Replace("ú", "u").Replace("ù", "u").Replace("û", "u").Replace("ü", "u")
        _Text = _Text.Replace("Á", "A").Replace("À", "A").Replace("Â", "A").Replace("Ä", "A")
        _Text = _Text.Replace("É", "E").Replace("È", "E").Replace("Ê", "E").Replace("Ë", "E")
        _Text = _Text.Replace("Í", "I").Replace("Ì", "I").Replace("Î", "I").Replace("Ï", "I")
        _Text = _Text.Replace("Ó", "O").Replace("Ò", "O").Replace("Ô", "O").Replace("Ö", "O")
        _Text = _Text.Replace("Ú", "U").Replace("Ù", "U").Replace("Û", "U").Replace("Ü", "U")
        _Text = _Text.Replace("ç", "c").Replace("Ç", "C")
        Return _Text
    End Function

End Class
