' Wraps a control that must be a TextBox and removes its border. Setting Value writes the text to
' the control and draws a one-pixel line, dark blue fading to white, along its bottom edge in
' place of the border. DbFieldName reads the column name from the control's Tag, and
' ExtendedFields uses that name to pick the value from a row.
Imports System.Drawing.Drawing2D

Namespace Controls.Managers
Public Class ExtendedFieldBase

    Private WithEvents _control As Control
    Private _Text As String

#Region "Konstruktor"
    Public Sub New(ByVal ConnectedControl As Control)
        _control = ConnectedControl
        Init()
    End Sub

    Private Sub Init()
        ' DirectCast throws InvalidCastException if the wrapped control is not a TextBox.
        DirectCast(_control, TextBox).BorderStyle = BorderStyle.None
    End Sub
#End Region

#Region "Wlasciwosci"
    Public Property Value() As String
        Get
            Return _Text
        End Get

        Set(ByVal value As String)
            _control.Text = value
            _Text = value
            ' The underline is drawn once, each time Value is set, through a Graphics taken from
            ' the control rather than from a paint handler.
            Using g As Graphics = _control.CreateGraphics
                Me.Paint(g)
            End Using
        End Set
    End Property

    Public ReadOnly Property DbFieldName() As String
        Get
            Return CStr(_control.Tag)
        End Get
    End Property
#End Region

    Private Sub Paint(ByVal G As Graphics)
        Dim h, w As Integer
        w = _control.Width
        h = _control.Height
        Using b As New LinearGradientBrush(New PointF(0, 0), New PointF(w, 0), Color.DarkBlue, Color.White), p As New Pen(b)
            G.DrawLine(p, 0, h - 1, w, h - 1)
        End Using
    End Sub


End Class
End Namespace
