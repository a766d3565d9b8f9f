Imports Microsoft.Win32

Public Class clRegister
    Implements IRegister

    Private Shared instance As clRegister
    Private Sub New()
    End Sub
    Friend Shared Function GetInstance() As clRegister
        If instance Is Nothing Then instance = New clRegister()
        Return instance
    End Function

    ''' <summary>
    ''' Reads a value as text; Nothing where the key or the value is missing. An empty name reads
    ''' the key's default value.
    ''' </summary>
    Public Function GetValue(_Hive As RegistryHive, _Key As String, _Name As String) As String Implements IRegister.GetValue
        Using _BaseKey = RegistryKey.OpenBaseKey(_Hive, RegistryView.Default), _SubKey = _BaseKey.OpenSubKey(_Key)
            If _SubKey Is Nothing Then Return Nothing
            Return CStr(_SubKey.GetValue(_Name))
        End Using
    End Function
End Class
