' Draws a clickable list of commands and separators in the expanded body of an XPanel, and raises
' CommandClick when an enabled command is clicked. CommandCollection keeps the commands in a
' 1-based Collection behind a 0-based indexer. It also supplies the height totals and the hit test
' used by OnPaint and OnMouseMove. Reading SeparatorsHeight also rewrites which separators are
' visible. Mouse movement sets SelectedIndex, which OnPaint uses for highlighting and OnMouseUp
' hands to ProcessClick, where the current command is recorded and the event raised. MyNew must
' run before any painting because it creates the collection and the fonts.
Option Strict Off
Option Explicit On
Imports System.drawing.Drawing2D
Imports VB = Microsoft.VisualBasic

Namespace Controls
Partial Public Class XPanelCommand
    Inherits XPanel

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        MyNew()
    End Sub

    '--- komendy
    Public Commands As CommandCollection

    '--- zdarzenia
    Public Event CommandClick(ByVal ExecuteName As String, ByRef Cancel As Boolean)

    ''' <summary>
    ''' Creates a new collection, so calling it again discards every command added before.
    ''' </summary>
    Public Sub MyNew()
        Commands = New CommandCollection()
        cmdFont = New Font("Verdana", 7, FontStyle.Regular)
        CmdFontH = New Font(cmdFont, FontStyle.Underline)
    End Sub

    ''' <summary>
    ''' These change only inside ProcessClick, after an enabled command with non-empty ExecuteText
    ''' is clicked.
    ''' </summary>
    Private _CurrentExecuteName As String, _CurrentName As String, _CurrentIndex As Integer
    Public ReadOnly Property CurrentExecuteName() As String
        Get
            ' Before any click the field is Nothing, which VB compares equal to "", so the first
            ' command's ExecuteText is reported instead.
            If _CurrentExecuteName = "" And Commands.Count > 0 Then
                Return Commands.Item(0).ExecuteText
            Else
                Return _CurrentExecuteName
            End If
        End Get
    End Property
    Public ReadOnly Property CurrentName() As String
        Get
            Return _CurrentName
        End Get
    End Property
    Public Property CurrentIndex() As Integer
        Get
            Return _CurrentIndex
        End Get
        Set(ByVal Value As Integer)
            ' The value is clamped to 0..Count-1 and then clicked. With five commands, setting 9
            ' clicks index 4 and raises CommandClick. With no commands it becomes -1 and nothing
            ' happens. The getter changes only if that click succeeds.
            If Value < 0 Then Value = 0
            If Value > Commands.Count - 1 Then Value = Commands.Count - 1
            ProcessClick(Value)
        End Set
    End Property

    '--- czcionki
    ' Zmienne dla font'ów 
    Dim cmdFont As Font
    Dim CmdFontH As Font

#Region "Właściwości"
    <System.ComponentModel.Category("Appearance"), System.ComponentModel.Description("Określa czcionkę dla komend."), System.ComponentModel.DefaultValue(GetType(String), "Verdana; 7pt; style=Regular")> Public Property CommandFont() As System.Drawing.Font
        Get
            Return cmdFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            cmdFont = Value
            ' The hover font is derived from the command font, so both are replaced together.
            CmdFontH = New Font(cmdFont, FontStyle.Underline)
        End Set
    End Property
#End Region

   
#Region "TypedCollection"
     Public Class CommandCollection
        Private Const c As String = "Command collection"

        '---------------
        Private _commands As New Collection
        ''' <summary>
        ''' Added without a key, so Item(Key) cannot find this command.
        ''' </summary>
        Public Sub Add(ByVal Cmd As Command)
            _commands.Add(Cmd)
        End Sub
        Public Sub Add(ByVal Text As String, ByVal ExecuteText As String, Optional ByVal ImageIndex As Integer = 0, Optional ByVal Visible As Boolean = True, Optional ByVal Enabled As Boolean = True)
            ' ExecuteText becomes the Collection key, so a second command with the same
            ' ExecuteText makes Collection.Add throw. The row height is fixed at 22.
            _commands.Add(New Command(Text, ExecuteText, ImageIndex, Visible, 22, Enabled), ExecuteText)
        End Sub
        Public Sub Add(ByVal SeparatorText As String, Optional ByVal SeparatorHeight As Integer = 8)
            _commands.Add(New Command(SeparatorText, SeparatorHeight))
        End Sub
        Public Sub Add()
            _commands.Add(New Command("", 8))
        End Sub
        Public Sub Clear()
            Me._commands = Nothing
            ' Replacing the Collection drops all commands and their keys at once.
            Me._commands = New Collection
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As Command
            Get
                Try
                    ' Converts the caller's 0-based index to the Collection's 1-based one.
                    index = index + 1
                    Return _commands.Item(index)
                Catch
                    ' Out of range gives the first command, item 1 of the collection.
                    Return _commands.Item(1)
                End Try
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Key As String) As Command
            Get
                Try
                    Return _commands.Item(Key)
                Catch
                    ' A missing key shows a message box, and the property then returns Nothing, so
                    ' callers get no exception.
                    MsgBox("Brak klucza: " & Key & " w kolekcji.", MsgBoxStyle.Critical, c)
                End Try
                Return Nothing
            End Get
        End Property

        '------------------
        Friend Function GetHitIndex(ByVal Y As Integer) As Integer
            ' Returns the 0-based index of the row whose running total of visible heights first
            ' exceeds Y. Separators count, so a separator can be hit. Example: heights 22, 8, 22
            ' and Y=25 give totals 22 then 30, so the result is 1. Below the last row it is -1.
            Dim i As Integer, ch As Command, Counter As Integer

            Counter = 0
            For i = 1 To _commands.Count
                ch = CType(_commands.Item(i), Command)
                ' Invisible commands add no height but still advance i, so the result is a
                ' collection index that matches Item in OnPaint and ProcessClick.
                If ch.Visible Then
                    Counter = Counter + ch.Height
                End If
                If Counter > Y Then
                    Return i - 1
                End If
            Next
            Return -1
        End Function
        Public ReadOnly Property Count() As Integer
            Get
                Return _commands.Count
            End Get
        End Property
        ''' <summary>
        ''' Separators are left out here and summed by SeparatorsHeight instead; OnPaint adds both.
        ''' </summary>
        Public ReadOnly Property VisibleHeight() As Integer
            Get
                Dim i As Integer, ch As Command, Counter As Integer

                Counter = 0
                For i = 1 To _commands.Count
                    ch = CType(_commands.Item(i), Command)
                    If ch.Visible And Not ch.IsSeparator Then
                        Counter = Counter + ch.Height
                    End If
                Next
                Return Counter
            End Get
        End Property
        Friend ReadOnly Property SeparatorsHeight() As Integer
            Get
                ' Separator visibility is recomputed before summing, so merely reading this
                ' property changes Visible on separators.
                Me.SeparatorsVisibleSet()
                Dim i As Integer, ch As Command, Counter As Integer

                Counter = 0
                For i = 1 To _commands.Count
                    ch = CType(_commands.Item(i), Command)
                    If ch.IsSeparator And ch.Visible Then
                        Counter = Counter + ch.Height
                    End If
                Next
                Return Counter
            End Get
        End Property
        ''' <summary>
        ''' Hides a separator with no visible command before it, and hides the final shown separator
        ''' when no visible command follows it. Example: sep, cmd, sep, sep, cmd, sep gives hidden,
        ''' shown, shown, hidden, shown, hidden. The last one is shown in the loop, then hidden
        ''' after it because IndexLastSep still points to it.
        ''' </summary>
        Private Sub SeparatorsVisibleSet()
            Dim i As Integer, ch As Command, Last As Boolean = True, IndexLastSep As Integer = -1

            For i = 1 To _commands.Count
                ch = CType(_commands.Item(i), Command)
                If ch.IsSeparator Then
                    If Not Last Then
                        ch.Visible = True
                        IndexLastSep = i
                    Else
                        ch.Visible = False
                    End If
                    Last = True
                Else
                    If ch.Visible Then
                        Last = False
                        IndexLastSep = -1
                    End If
                End If
            Next
            If IndexLastSep <> -1 Then
                CType(_commands.Item(IndexLastSep), Command).Visible = False
            End If
        End Sub
    End Class
    Public Class Command
        Public Sub New(ByVal cmd As Command)
            Enabled = cmd.Enabled
            ExecuteText = cmd.ExecuteText
            Height = cmd.Height
            ImageIndex = cmd.ImageIndex
            IsSeparator = cmd.IsSeparator
            Text = cmd.Text
            Visible = cmd.Visible
        End Sub
        Public Sub New(ByVal Text As String, ByVal ExecuteText As String, Optional ByVal ImageIndex As Integer = 0, Optional ByVal Visible As Boolean = True, Optional ByVal Height As Integer = 22, Optional ByVal Enabled As Boolean = True)
            Me.Text = Text
            Me.ExecuteText = ExecuteText
            Me.ImageIndex = ImageIndex
            Me.Visible = Visible
            Me.Height = Height
            Me.Enabled = Enabled
        End Sub
        ''' <summary>
        ''' Enabled keeps its initializer False, so ProcessClick ignores a separator even when the
        ''' hit test lands on it. ImageIndex -1 keeps OnPaint from drawing an image for it.
        ''' </summary>
        Public Sub New(ByVal SeparatorText As String, ByVal SeparatorHeight As Integer)
            IsSeparator = True
            Text = SeparatorText
            ExecuteText = ""
            ImageIndex = -1
            Visible = True
            Height = SeparatorHeight
        End Sub
        Public Text As String = "Command text"
        Public ExecuteText As String = "Command"
        Public ImageIndex As Integer = 0
        Public Visible As Boolean = True
        Public IsSeparator As Boolean = False
        Public Height As Integer
        Public Enabled As Boolean = False
    End Class

#End Region
#Region "XPanel paint"
    Private Const ImageLeft As Integer = 4
    Private Const ImageSize As Integer = 16
    ''' <summary>
    ''' OnMouseMove subtracts the same 4 from the mouse Y, so hit testing lines up with the painted
    ''' rows.
    ''' </summary>
    Private Const CommandTop As Integer = 4

    ''' <summary>
    ''' Text starts at 4 + 16 + 6 = 26 pixels, just right of the icon column.
    ''' </summary>
    Private Const TextLeft As Integer = ImageLeft + ImageSize + 6
    ''' <summary>
    ''' -1 means no row is hovered; only the mouse handlers change it.
    ''' </summary>
    Private SelectedIndex As Integer = -1
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim LastIndex, g, TopCmd, IsSelected, SepLeft As Integer, Img As Image
        MyBase.OnPaint(e)
        If Not IsExpanded Then Return

        'height dla czcionki
        LastIndex = 8 + Commands.VisibleHeight + Commands.SeparatorsHeight
        ' LastIndex is the body height: 8 plus the visible command and separator heights. For
        ' example, three 22-pixel commands and one 8-pixel separator give 8 + 66 + 8 = 82, so the
        ' panel becomes CaptionHeight + 82. The SeparatorsHeight call also refreshes separator
        ' visibility before the loop below.
        g = CaptionHeight + LastIndex
        ' The height is adjusted to fit only in the Standby group state.
        If m_GroupState = GroupState.Standby And Me.Height <> g Then Me.Height = g

        Using strip As New SolidBrush(Color.FromArgb(20, 0, 0, 255))
            ' A 22-pixel translucent blue strip runs behind the icon column for the full body
            ' height.
            e.Graphics.FillRectangle(strip, 1, CaptionHeight, 22, LastIndex)
        End Using
        TopCmd = CaptionHeight + CommandTop
        ' IIf returns Object, and Option Strict Off converts it to Brush. A disabled control draws
        ' enabled commands in gray.
        Dim bg As Brush = IIf(Me.Enabled, Brushes.Black, Brushes.Gray)
        For g = 0 To Commands.Count - 1
            If Commands.Item(g).Visible Then
                If Not Commands.Item(g).IsSeparator Then
                    ' Images are drawn only when ImageIndex lies inside the ImageList, so an
                    ' out-of-range index just leaves the text.
                    If Commands.Item(g).ImageIndex >= 0 And Commands.Item(g).ImageIndex < ImageList.Images.Count Then
                        Img = ImageList.Images.Item(Commands.Item(g).ImageIndex)
                        ' The icon is grayed if either the whole control or this command is
                        ' disabled.
                        If Not Me.Enabled Or Not Commands.Item(g).Enabled Then
                            ControlPaint.DrawImageDisabled(e.Graphics, Img, ImageLeft, TopCmd, Color.Gray)
                        Else
                            If SelectedIndex = g Then
                                IsSelected = 1
                                ' The hovered icon gets a drop shadow and shifts one pixel up and
                                ' left.
                                e.Graphics.DrawImage(imgFX.DropShadow(Img, IsSelected, 0.15), ImageLeft - IsSelected, TopCmd - IsSelected)
                            Else
                                e.Graphics.DrawImage(imgFX.Translucent(Img, 0.7), ImageLeft, TopCmd)
                            End If
                        End If
                    End If
                    ' A disabled command stays gray even when hovered, because this test comes
                    ' before the hover test.
                    If Not Commands.Item(g).Enabled Then
                        e.Graphics.DrawString(Commands.Item(g).Text, Me.cmdFont, Brushes.Gray, TextLeft, TopCmd + 2)
                    ElseIf SelectedIndex = g Then
                        e.Graphics.DrawString(Commands.Item(g).Text, Me.CmdFontH, bg, TextLeft, TopCmd + 2)
                    Else
                        e.Graphics.DrawString(Commands.Item(g).Text, Me.cmdFont, bg, TextLeft, TopCmd + 2)
                    End If
                Else
                    ' A separator with no text takes vertical space only.
                    If Commands.Item(g).Text <> "" Then
                        SepLeft = ImageLeft + ImageSize + 3
                        ' The gradient band starts at x = 23 and ends 10 pixels before the right
                        ' edge, 20 pixels tall. The bold text itself starts further left, at
                        ' ImageLeft.
                        Dim r As New Rectangle(SepLeft, TopCmd, Me.Width - SepLeft - 10, 20)
                        Using gradient As New Drawing2D.LinearGradientBrush(r, Color.FromArgb(20, 0, 0, 255), Color.White, Drawing2D.LinearGradientMode.Horizontal), bold As New Font(Me.cmdFont, FontStyle.Bold)
                            e.Graphics.FillRectangle(gradient, r)
                            e.Graphics.DrawString(Commands.Item(g).Text, bold, bg, ImageLeft, TopCmd + 2)
                        End Using
                    End If
                End If
                ' Only visible rows advance TopCmd, which matches how GetHitIndex adds up heights.
                TopCmd = TopCmd + Commands.Item(g).Height
                ' Drawing stops once the next row would start below the control.
                If TopCmd > Me.Height Then Exit For
            End If
        Next
    End Sub
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim x As Integer
        MyBase.OnMouseMove(e)
        ' Over the caption the selection is cleared, and a repaint is requested on every such
        ' move.
        If e.Y > Me.CaptionHeight Then
            Me.Cursor = Cursors.Hand
            x = Commands.GetHitIndex(e.Y - CaptionHeight - 4)
            ' Repaints only when the hovered row changes, not on every move.
            If x <> Me.SelectedIndex Then
                Me.SelectedIndex = x
                Me.Invalidate()
            End If
        Else
            SelectedIndex = -1
            Invalidate()
        End If
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        SelectedIndex = -1
        Me.Invalidate()
    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' Only a left-button release over a hit row counts as a click.
        If e.Button = MouseButtons.Left AndAlso SelectedIndex <> -1 Then ProcessClick(SelectedIndex)
    End Sub
    Private Sub ProcessClick(ByVal Index As Integer)
        If Index = -1 Then Return
        ' Disabled commands, separators included, are ignored.
        If Not Commands.Item(Index).Enabled Then Return

        Dim ff As Boolean = False, Tekst As String = ""
        Try
            Tekst = Commands.Item(Index).ExecuteText
        Catch
        End Try
        ' Rows with empty ExecuteText do nothing.
        If Tekst <> "" Then
            ' The current fields are set before the event is raised, so a handler reads the new
            ' values, and setting Cancel does not undo them.
            _CurrentExecuteName = Tekst
            _CurrentName = Commands.Item(Index).Text
            _CurrentIndex = Index
            RaiseEvent CommandClick(Tekst, ff)
            ' A handler that sets Cancel only causes a beep.
            If ff Then Beep()
        End If
    End Sub
#End Region
End Class
End Namespace
