' Contract for an input control: its Value, Type and DefaultValue, the DbFieldName it maps to with
' a DbStringValue text form, edit and required flags, and Validate alongside IsValid and
' ErrorMessage.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Resources


Namespace Controls

Public Interface idsControl

    Property EditMode() As Boolean
    Property Required() As Boolean
    ReadOnly Property IsValid() As Boolean
    Sub Validate()
    Property ErrorMessage() As String
    Property Value() As Object
    Property Type() As System.Type
    Property DefaultValue() As String
    Property DbFieldName() As String
    ReadOnly Property DbStringValue() As String


End Interface
End Namespace
