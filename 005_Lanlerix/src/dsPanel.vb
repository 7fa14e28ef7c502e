' A WinForms panel that paints its own look: an optional rounded background fill, an optional
' rounded border, a bold caption near the top-left, and a short line under the caption that fades
' from the border colour into the back colour. Each extended property setter stores its value and
' calls Invalidate, and OnResize does the same, so OnPaint draws from the current field values.
' OnPaint gets its rounded outline as a GraphicsPath built by GetPathRoundedRectangle, which
' DrawRoundedRectangle and FillRoundedRectangle dispose after use.
Option Strict On
Option Explicit On

Imports System.ComponentModel

#Region " Panel Design Namespace. "

Public Class dsPanel
    Inherits System.Windows.Forms.Panel

#Region " Enumeration and Variables Declaration. "

    Public Enum enStyle
        FirstStyle
    End Enum

    ''' <summary>
    ''' OnPaint never reads the style, so setting it only triggers a repaint.
    ''' </summary>
    Private _Style As enStyle = Lanlerix.dsPanel.enStyle.FirstStyle
    Private _Image As Image
    Private _Caption As String
    Private _FillBackground As Boolean = False
    Private _DrawBorder As Boolean = False
    Private _BorderColor As Color = Color.White

    ''' <summary>
    ''' Used twice in OnPaint: as the y position of the line under the caption, and as the right
    ''' margin that caps that line's length.
    ''' </summary>
    Private Const CaptionHeight As Integer = 20

#End Region

#Region " Constructor and Destructor"

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Set or get the style of panel.
    ''' </summary>
    <Category("Extended")> _
    Public Property Style() As enStyle
        Get
            Return _Style
        End Get
        Set(ByVal value As enStyle)
            _Style = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Set or Get the caption for tis Panel.
    ''' </summary>
    <Category("Extended")> _
    Public Property Caption() As String
        Get
            Return _Caption
        End Get
        Set(ByVal value As String)
            _Caption = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Set or Get if this panel have to be filled.
    ''' </summary>
    <Category("Extended")> _
    Public Property FillBackground() As Boolean
        Get
            Return _FillBackground
        End Get
        Set(ByVal value As Boolean)
            _FillBackground = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Set or Get if this panel have to be drawn with the border.
    ''' </summary>
    <Category("Extended")> _
    Public Property DrawBorder() As Boolean
        Get
            Return _DrawBorder
        End Get
        Set(ByVal value As Boolean)
            _DrawBorder = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Set or Get the BorderColor.
    ''' </summary>
    <Category("Appearance")> _
    Public Property BorderColor() As Color
        Get
            Return _BorderColor
        End Get
        Set(ByVal value As Color)
            _BorderColor = value
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region " Public Methods "

#End Region

#Region " Drawing the Panel "

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim b As Pen
        Dim recBorder As Rectangle
        Dim LineWidth As Integer
        Dim x1 As Integer = 10
        Dim clr As Color = Me.ForeColor
        ' The rectangle is one pixel smaller than the control, so a pen drawn along its Right and
        ' Bottom still lands on visible pixels at Width-1 and Height-1.
        Dim rTmp As Rectangle = New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)

        If Me.FillBackground Then
            ' Clearing to white first means the corners outside the rounded path show white, not
            ' stale pixels.
            e.Graphics.Clear(Color.White)
            Using fill As New SolidBrush(Me.BackColor)
                FillRoundedRectangle(e.Graphics, fill, rTmp, 8)
            End Using
        End If

        If Me.DrawBorder Then
            Using border As New Pen(Me.BorderColor)
                DrawRoundedRectangle(e.Graphics, border, rTmp, 8)
            End Using
        End If

        Using bold As New Font(Me.Font, FontStyle.Bold), text As New SolidBrush(clr)
            e.Graphics.DrawString(Me.Caption, bold, text, x1, 4)
        End Using
        ' The length is measured in the regular font even though the caption is drawn bold, then
        ' stretched by half. For example, a caption 80 px wide gives 120.
        LineWidth = CInt(e.Graphics.MeasureString(Me.Caption, Me.Font).Width * 1.5)

        ' The panel-width cap runs before the 100 px minimum, so the minimum wins. On a 101 px
        ' panel, rTmp.Width is 100 and the cap is 80, but LineWidth still ends at 100.
        If LineWidth > rTmp.Width - CaptionHeight Then LineWidth = rTmp.Width - CaptionHeight
        If LineWidth < 100 Then LineWidth = 100

        recBorder = New Rectangle(10, CaptionHeight, LineWidth, 1)
        ' The gradient runs horizontally across the one-pixel-high rectangle, so the line fades
        ' from BorderColor at x=10 to BackColor at its right end.
        Using gradient As New System.Drawing.Drawing2D.LinearGradientBrush(recBorder, Me.BorderColor, Me.BackColor, System.Drawing.Drawing2D.LinearGradientMode.Horizontal)
            b = New Pen(gradient)
            e.Graphics.DrawLine(b, recBorder.X, recBorder.Y, recBorder.Right, recBorder.Top)
            b.Dispose()
        End Using
        ' Paint handlers draw over the panel.
        MyBase.OnPaint(e)
    End Sub

#End Region

#Region " Private Methods "

    Private Sub DrawRoundedRectangle(ByVal G As Graphics, ByVal P As Pen, ByVal R As Rectangle, ByVal RoundWidth As Integer)
        Using PathBorder As System.Drawing.Drawing2D.GraphicsPath = GetPathRoundedRectangle(R, RoundWidth)
            G.DrawPath(P, PathBorder)
        End Using
    End Sub

    Private Sub FillRoundedRectangle(ByVal G As Graphics, ByVal B As Brush, ByVal R As Rectangle, ByVal RoundWidth As Integer)
        Using PathBorder As System.Drawing.Drawing2D.GraphicsPath = GetPathRoundedRectangle(R, RoundWidth)
            G.FillPath(B, PathBorder)
        End Using
    End Sub

    Private Sub DrawZakladka(ByVal G As Graphics, ByVal P As Pen, ByVal R As Rectangle, ByVal R1 As Rectangle, ByVal RoundWidth As Integer)
        Dim PathBorder As System.Drawing.Drawing2D.GraphicsPath = GetPathZakladka(R, R1, RoundWidth)
        G.DrawPath(P, PathBorder)
    End Sub

    Private Sub FillZakladka(ByVal G As Graphics, ByVal B As Brush, ByVal R As Rectangle, ByVal R1 As Rectangle, ByVal RoundWidth As Integer)
        Dim PathBorder As System.Drawing.Drawing2D.GraphicsPath = GetPathZakladka(R, R1, RoundWidth)
        G.FillPath(B, PathBorder)
    End Sub

    ''' <summary>
    ''' Builds a clockwise outline with corner radius RoundWidth. Each corner is a quarter arc
    ''' inside a 2*RoundWidth square: top-left 180 to 270 degrees, top-right from 270, bottom-right
    ''' from 0 and bottom-left from 90. Straight lines join the arcs' tangent points.
    ''' </summary>
    Private Function GetPathRoundedRectangle(ByVal R As Rectangle, ByVal RoundWidth As Integer) As System.Drawing.Drawing2D.GraphicsPath
        Dim TmpPath As New System.Drawing.Drawing2D.GraphicsPath()
        Dim DoubleRoundWidth As Integer = RoundWidth * 2

        TmpPath.AddArc(R.Left, R.Top, DoubleRoundWidth, DoubleRoundWidth, 180, 90)
        TmpPath.AddLine(R.Left + RoundWidth, R.Top, R.Right - RoundWidth, R.Top)

        TmpPath.AddArc(R.Right - DoubleRoundWidth, R.Top, DoubleRoundWidth, DoubleRoundWidth, 270, 90)
        TmpPath.AddLine(R.Right, R.Top + RoundWidth, R.Right, R.Bottom - RoundWidth)

        TmpPath.AddArc(R.Right - DoubleRoundWidth, R.Bottom - DoubleRoundWidth, DoubleRoundWidth, DoubleRoundWidth, 0, 90)
        TmpPath.AddLine(R.Right - RoundWidth, R.Bottom, R.Left + RoundWidth, R.Bottom)

        TmpPath.AddArc(R.Left, R.Bottom - DoubleRoundWidth, DoubleRoundWidth, DoubleRoundWidth, 90, 90)
        ' The last line ends at the top-left arc's start point, so the outline comes back to where
        ' it began without an explicit CloseFigure.
        TmpPath.AddLine(R.Left, R.Bottom - RoundWidth, R.Left, R.Top + RoundWidth)

        Return TmpPath
    End Function

    ''' <summary>
    ''' Traces a tab on the top-left of the shape. Only the tab's Width and Height are used; its
    ''' location is ignored. With R at (0,0,200,100), a 60×20 tab and radius 8, the tab's right edge
    ''' sits at x=60, a ledge runs along y=20 toward x=200, and the body continues down to the
    ''' rounded bottom corners.
    ''' </summary>
    Private Function GetPathZakladka(ByVal R As Rectangle, ByVal Zakladka As Rectangle, ByVal RoundWidth As Integer) As System.Drawing.Drawing2D.GraphicsPath
        Dim TmpPath As New System.Drawing.Drawing2D.GraphicsPath()
        Dim DoubleRoundWidth As Integer = RoundWidth * 2

        TmpPath.AddArc(R.Left, R.Top, DoubleRoundWidth, DoubleRoundWidth, 180, 90)
        TmpPath.AddLine(R.Left + RoundWidth, R.Top, R.Left + Zakladka.Width - DoubleRoundWidth, R.Top)

        TmpPath.AddArc(R.Left + Zakladka.Width - DoubleRoundWidth, R.Top, DoubleRoundWidth, DoubleRoundWidth, 270, 90)
        TmpPath.AddLine(R.Left + Zakladka.Width, R.Top + RoundWidth, R.Left + Zakladka.Width, R.Top + Zakladka.Height)

        ' This ledge links the foot of the tab's right side to the arc that rounds the body's
        ' top-right corner, which starts Zakladka.Height below R.Top.
        TmpPath.AddLine(R.Left + Zakladka.Width, R.Top + Zakladka.Height, R.Right - DoubleRoundWidth, R.Top + Zakladka.Height)

        TmpPath.AddArc(R.Right - DoubleRoundWidth, R.Top + Zakladka.Height, DoubleRoundWidth, DoubleRoundWidth, 270, 90)
        TmpPath.AddLine(R.Right, R.Top + Zakladka.Height + DoubleRoundWidth, R.Right, R.Bottom - RoundWidth)

        TmpPath.AddArc(R.Right - DoubleRoundWidth, R.Bottom - DoubleRoundWidth, DoubleRoundWidth, DoubleRoundWidth, 0, 90)
        TmpPath.AddLine(R.Right - RoundWidth, R.Bottom, R.Left + RoundWidth, R.Bottom)

        TmpPath.AddArc(R.Left, R.Bottom - DoubleRoundWidth, DoubleRoundWidth, DoubleRoundWidth, 90, 90)
        TmpPath.AddLine(R.Left, R.Bottom - RoundWidth, R.Left, R.Top + RoundWidth)

        Return TmpPath
    End Function

#End Region

#Region " Events "

    ''' <summary>
    ''' The rounded border and the capped caption line both depend on Width and Height, so a resize
    ''' forces a full repaint.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal eventargs As System.EventArgs)
        MyBase.OnResize(eventargs)
        Me.Invalidate()
    End Sub

#End Region

End Class

#End Region
