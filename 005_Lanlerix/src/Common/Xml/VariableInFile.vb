' Reads and writes string settings, grouped by category, through an IniFileReader bound to one
' file in the application's current directory. Every change is written back to that file straight
' away.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32.Registry

Namespace Common.Xml
Public Class VariableInFile
    Dim _xml As IniFileReader

    Public Sub New(ByVal XMLFileName As String)
        ' The file name is appended directly to the current directory, and the same path is used
        ' for output, so saves overwrite the file that was read.
        _xml = New IniFileReader(My.MyApplication.CurrentDirectory() & XMLFileName)
        _xml.OutputFilename = My.MyApplication.CurrentDirectory() & XMLFileName
    End Sub

    Public Sub Close()
        _xml = Nothing
    End Sub

    Public Function GetVariable(ByVal Category As String, ByVal Name As String, Optional ByVal DefaultValue As String = "") As String
        GetVariable = _xml.GetIniValue(Category, Name)
        ' A stored empty value is treated the same as a missing one and gives the default.
        If GetVariable = "" Then GetVariable = DefaultValue
    End Function

    Public Sub SetVariable(ByVal Category As String, ByVal Name As String, ByVal Value As String)
        _xml.SetIniValue(Category, Name, Value)
        ' Saving after every single set means a batch of changes rewrites the file once per value.
        _xml.Save()
    End Sub
End Class
End Namespace
