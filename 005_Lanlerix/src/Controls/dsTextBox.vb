' Implements a Windows Forms text box with two looks, picked by EditMode: a read-only display with
' only a bottom line, and an edit frame with a command button, a required star and an error badge
' drawn on its right edge. Text is tied to a System.Type: each typed character is checked against
' that type, the text is unformatted when the box gets focus, and it is validated and formatted
' again when focus leaves. Value converts the text to the type, and DbStringValue turns that value
' into a database string. The frame is painted after every WM_PAINT, and that painting records the
' rectangles the mouse handlers hit-test against, so hover, click and tooltips follow the last
' paint. When AutoComplete is on, TextChanged completes the text from AutoCompleteItems, and
' Delete or Backspace stop this while they remove the suggested tail.
Imports System.Text.RegularExpressions
Imports System.windows.Forms.Keys

#Region "Namespaces"
'===============================================================================================
' Name Spaces 
'-----------------------------------------------------------------------------------------------
'===============================================================================================
#End Region

Namespace Controls
    ''' <summary>
    ''' All members marked Implements make up the control's idsControl contract, and the rest of the
    ''' code reads and writes these same members.
    ''' </summary>
    Public Class dsTextBox
        Inherits System.Windows.Forms.TextBox
        Implements idsControl

#Region "Declarations"
        '===============================================================================================
        ' Declarations
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================

#Region "Events"
        ''' <summary>
        ''' Zdarzenia generowane po kliknięciu klawisza
        ''' </summary>
        ''' <param name="Sender"></param>
        ''' <param name="mevent"></param>
        ''' <remarks></remarks>
        Public Event CommandDown(ByVal Sender As Object, ByVal mevent As System.Windows.Forms.MouseEventArgs)
        ''' <summary>
        ''' CommandDown and CommandUp fire only while CommandMode is not None and the pointer's X
        ''' lies strictly inside the command slot from the last paint.
        ''' </summary>
        Public Event CommandUp(ByVal Sender As Object, ByVal mevent As System.Windows.Forms.MouseEventArgs)

#End Region

#Region "Overridable Control Event Delegates"

        'Event raised after key press
        Public Event OnProcessCmdKeyMy(ByVal Sender As Object, ByVal keyData As Keys)


#End Region


#End Region

#Region "Public variables"


#End Region

#Region "Private variables"
        '===============================================================================================
        ' Private variables 
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================

        Private _CmdIsLight As Boolean

        ''' <summary>
        ''' This flag is set here but nothing in this class reads it.
        ''' </summary>
        Private _CmdIsVisible As Boolean = True
        ''' <summary>
        ''' Width in pixels of each icon slot on the right edge, and also how far left the next slot
        ''' moves after the command button is drawn.
        ''' </summary>
        Private _CmdWidth As Integer = 16
        ''' <summary>
        ''' Set by the mouse handlers and read by DrawCommand to pick the darker pressed background.
        ''' </summary>
        Private _CmdIsDown As Boolean = False
        ''' <summary>
        ''' Slot where DrawCommand last drew the button. It stays an empty rectangle until the first
        ''' paint, so no X value passes the strict Left &lt; X &lt; Right tests before then.
        ''' </summary>
        Private _CmdRect As System.Drawing.Rectangle

        ''' <summary>
        ''' Slot of the required star or the error badge, whichever was drawn last; OnMouseMove uses
        ''' it to decide when to show the tooltip.
        ''' </summary>
        Private _ErrorRect As System.Drawing.Rectangle
        ''' <summary>
        ''' Created the first time the pointer is over an error or required marker, and then reused
        ''' for every later message.
        ''' </summary>
        Private _Tooltip As System.Windows.Forms.ToolTip

        ''' <summary>
        ''' Turned on when Type is set to Boolean, and turned off when AutoCompleteItems is set to
        ''' Nothing.
        ''' </summary>
        Private _AutoComplete As Boolean = False

        ''' <summary>
        ''' Also stored as the inverse of ReadOnly, so the two never differ after the setter runs.
        ''' </summary>
        Private _EditMode As Boolean = False

        ''' <summary>
        ''' While this is None, the mouse-down and mouse-up handlers return at once and no button is
        ''' painted.
        ''' </summary>
        Private _CommandMode As enCommandMode = enCommandMode.None

        ''' <summary>
        ''' A required field with empty text fails Validate and shows a red star in edit mode.
        ''' </summary>
        Private _Required As Boolean = False 'Czy wymagana
        ''' <summary>
        ''' Empty means no pattern check. Otherwise Validate builds a Regex from this text each time
        ''' it runs.
        ''' </summary>
        Private _RegularExpressions As String = ""
        ''' <summary>
        ''' Its Name is the key passed to every ControlHelp formatting and checking call, and Value
        ''' converts the text to this type.
        ''' </summary>
        Private _Type As System.Type = GetType(String)

        'Validacja
        Private _IsValidated As Boolean = False
        ''' <summary>
        ''' Protected so subclasses that override IsValid can read it. It is reset on every text
        ''' change and cleared by a non-empty ErrorMessage.
        ''' </summary>
        Protected prot_IsValid As Boolean = True
        ''' <summary>
        ''' Empty means no error. The setter also derives _Warning from the last character of the
        ''' message.
        ''' </summary>
        Private __ErrorMessage As String = "" 'Reżęp dublowania błędu
        ''' <summary>
        ''' True for messages that do not end in "!"; such messages are drawn as a gold badge with
        ''' white text instead of red with black.
        ''' </summary>
        Private _Warning As Boolean = False 'Czy to ostrzeżenie.

        ''' <summary>
        ''' When set, Validate also reads text of the form hours,minutes and rejects minute parts
        ''' that are shorter than two digits or greater than 59.
        ''' </summary>
        Public SystemGodzinowy As Boolean = False 'czy pole zawiera wartość dla system godzinowy
        ''' <summary>
        ''' KeyPress arguments carry no modifier state, so OnKeyDown saves Shift here for OnKeyPress
        ''' to read.
        ''' </summary>
        Private _ShiftIsPressed As Boolean = False

#End Region

#Region "Constants"
        '===============================================================================================
        ' Constants 
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================

        Private Const WM_PAINT As Integer = &HF
#End Region

#Region "Class Module Form Events"
        '===============================================================================================
        ' Class Module Form Events 
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================

        Public Sub New()
            ' The base TextBox is built first, so the property setters below act on a live
            ' control.
            MyBase.New()

            Me.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
            ' A new box starts in display mode, which matches the False default of _EditMode.
            Me.ReadOnly = True 'Defaukt Density
            Me.BackColor = System.Drawing.Color.White
        End Sub
#End Region

#Region "Public Properties"
        '===============================================================================================
        ' Public Properties 
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================

        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        ' Public Properties (Category: "Extended") 
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~    
        <System.ComponentModel.Category("Extended"), _
        System.ComponentModel.DefaultValue(False)> _
       Public Property AutoComplete() As Boolean
            Get
                ' Only read by OnKeyDown and OnTextChanged; setting it does not load any items.
                Return _AutoComplete
            End Get
            Set(ByVal Value As Boolean)
                _AutoComplete = Value
            End Set
        End Property

        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        ' Public Properties (Category: "Extended") 
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~    
        <System.ComponentModel.Category("Extended"), _
       System.ComponentModel.DefaultValue(False)> _
       Public Property EditMode() As Boolean Implements idsControl.EditMode
            Get
                ' The returned value and ReadOnly are kept as opposites by the setter below.
                Return _EditMode
            End Get
            Set(ByVal Value As Boolean)
                _EditMode = Value
                ' Leaving edit mode makes the box read-only again, resets the background and
                ' clears the selection so no highlight stays in display mode.
                Me.ReadOnly = Not Value
                If Not Value Then
                    Me.BackColor = System.Drawing.Color.White
                    Me.SelectionLength = 0
                End If
                ' SetAlignment forces left alignment while editing and restores the saved
                ' alignment afterwards. Invalidate then repaints the switch between the framed
                ' look and the underline look.
                SetAlignment()
                Me.Invalidate()
            End Set
        End Property

        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        ' Public Properties (Category: "Extended") 
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~    
        <System.ComponentModel.Category("Extended"), _
        System.ComponentModel.DefaultValue("0")> _
      Public Property CommandMode() As enCommandMode
            Get
                ' Only None, Down and Point exist. Anything other than None reserves the rightmost
                ' slot for a button.
                Return _CommandMode
            End Get
            Set(ByVal Value As enCommandMode)
                _CommandMode = Value
            End Set
        End Property

        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        ' Public Properties (Category: "Validating") 
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~    
        <System.ComponentModel.Category("Validating"), _
        System.ComponentModel.DefaultValue(False)> _
       Public Property Required() As Boolean Implements idsControl.Required
            Get
                ' Read by Validate, Draw and OnMouseMove. Setting it does not repaint by itself.
                Return _Required
            End Get
            Set(ByVal Value As Boolean)
                _Required = Value
            End Set
        End Property

        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        ' Public Properties (Category: "Validating") 
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~    
        <System.ComponentModel.Category("Validating"), _
        System.ComponentModel.DefaultValue("")> _
       Public Property RegularExpressions() As String
            Get
                ' No check is made here; a malformed pattern only shows up when Validate builds
                ' the Regex.
                Return _RegularExpressions
            End Get
            Set(ByVal Value As String)
                _RegularExpressions = Value
            End Set
        End Property

        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        ' Public Properties (Category: "Validating") 
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~    
        <System.ComponentModel.Category("Validating"), _
        System.ComponentModel.DefaultValue("System.String")> _
       Public Property Type() As System.Type Implements idsControl.Type
            Get
                ' The text-to-value conversion, character filtering and formatting all follow this
                ' type.
                Return _Type
            End Get
            Set(ByVal Value As System.Type)
                ' Changing the type does not reformat the text that is already shown.
                _Type = Value

                'Jesli typem jest Boolean to AutoComplete tak/nie
                If Me.Type Is GetType(Boolean) Then
                    ' For a Boolean field, typing "t" completes to "Tak" and "n" to "Nie". Any
                    ' items set earlier are replaced.
                    Dim bool As String() = {"Tak", "Nie"}
                    _AutoComplete = True
                    _AutoCompleteItems = bool
                End If
            End Set
        End Property


        ''' <summary>
        ''' Hidden from the property grid because its value only comes from runtime validation.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public Overridable ReadOnly Property IsValid() As Boolean Implements idsControl.IsValid
            Get
                ' Reflects the last Validate, the last non-empty ErrorMessage, or the reset done
                ' by the last text change, whichever came last.
                Return prot_IsValid
            End Get
        End Property

        ''' <summary>
        ''' Frame colour used in edit mode while the box has focus and is valid.
        ''' </summary>
        <System.ComponentModel.DefaultValue("Blue"), System.ComponentModel.Category("Appearance")> _
        Public Property BorderColorActive() As Color
            Get
                Return _ActiveBorderColor
            End Get
            Set(ByVal Value As Color)
                _ActiveBorderColor = Value
            End Set
        End Property

        ''' <summary>
        ''' Frame colour in edit mode without focus, and the underline colour in display mode.
        ''' </summary>
        <System.ComponentModel.DefaultValue("CornflowerBlue"), System.ComponentModel.Category("Appearance")> _
        Public Property BorderColorInactive() As Color
            Get
                Return _InactiveBorderColor
            End Get
            Set(ByVal Value As Color)
                _InactiveBorderColor = Value
            End Set
        End Property

        Public Property ErrorMessage() As String Implements idsControl.ErrorMessage
            Get
                Return __ErrorMessage
            End Get
            Set(ByVal Value As String)
                __ErrorMessage = Value
                ' An empty message changes neither _Warning nor prot_IsValid, so callers that
                ' clear the message must reset validity themselves, as OnTextChanged and Validate
                ' do.
                If Value.Length > 0 Then
                    ' A trailing "!" marks a hard error. "To pole jest wymagane!" therefore gets
                    ' the red badge, while "Ten typ pola zabrania wprowadzania tego znaku" is
                    ' shown as a gold warning.
                    If Value.Substring(Value.Length - 1, 1) = "!" Then
                        _Warning = False
                    Else
                        _Warning = True
                    End If
                    ' Every non-empty message, warning or not, makes IsValid False.
                    prot_IsValid = False
                End If
                ' Repaints so the badge and the border colour follow the message at once.
                Me.Invalidate()
            End Set
        End Property
#End Region

#Region "Public Methods"
        '===============================================================================================
        ' Public Methods 
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================

#End Region


#Region "Protected & Overridden Properties"
        '===============================================================================================
        ' Protected & Overridden Properties 
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================

#End Region

#Region "Control Event 'Overrides' - Do whatever you like with the following"
        '===============================================================================================
        ' Control Event 'Overrides' - Do whatever you like with the following
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================

#End Region

#Region "Override Mouse Events"
        '===============================================================================================
        ' Override Mouse Events  
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================

        Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
            MyBase.OnMouseLeave(e)
            ' In edit mode the hover highlight is left alone when the pointer leaves; only display
            ' mode clears it here.
            If Not EditMode Then
                _CmdIsLight = False
                Me.Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim repaint As Boolean

            ' Only X is compared, so any point in the marker's column counts as over it.
            ' _ErrorRect comes from the last DrawRequired or DrawError call.
            If ErrorMessage <> "" And e.X > _ErrorRect.Left And e.X < _ErrorRect.Right Then
                If _Tooltip Is Nothing Then _Tooltip = New System.Windows.Forms.ToolTip
                _Tooltip.SetToolTip(Me, ErrorMessage)
                Me.Cursor = System.Windows.Forms.Cursors.Help
            ElseIf Me.Text = "" And Required AndAlso e.X > _ErrorRect.Left And e.X < _ErrorRect.Right Then
                If _Tooltip Is Nothing Then _Tooltip = New System.Windows.Forms.ToolTip
                _Tooltip.SetToolTip(Me, "Wymagane jest wypełnienie tego pola")
                Me.Cursor = System.Windows.Forms.Cursors.Help
            Else
                ' Blanking the tooltip text instead of disposing the ToolTip keeps one instance
                ' for the control's whole life.
                If Not _Tooltip Is Nothing Then _Tooltip.SetToolTip(Me, "")
                Me.Cursor = System.Windows.Forms.Cursors.IBeam
            End If
            ' Button hover only applies in command mode; the arrow cursor here overrides the IBeam
            ' set just above.
            If _CommandMode <> enCommandMode.None Then
                repaint = True 'Domyślnie przy True nie Pierwsza operacja jest wykonywana
                'Lustrzane odbicie przycisku po najechaniu myszki
                If e.X > _CmdRect.Left And e.X < _CmdRect.Right Then
                    If Not _CmdIsLight Then repaint = True
                    _CmdIsLight = True
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                Else
                    If _CmdIsLight Then repaint = True
                    _CmdIsLight = False
                End If
                ' Since repaint is set to True above, the control is invalidated on every mouse
                ' move while a command mode is active.
                If repaint = True Then Me.Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal mevent As System.Windows.Forms.MouseEventArgs)
            ' MyBase.OnMouseUp is not called on any path of this override.
            If _CommandMode = enCommandMode.None Then Exit Sub

            ' A press that ends outside the slot leaves _CmdIsDown True, so the button keeps its
            ' pressed colour until a later release lands inside.
            If mevent.X > _CmdRect.Left And mevent.X < _CmdRect.Right Then
                _CmdIsDown = False
                Me.Invalidate()
                RaiseEvent CommandUp(Me, mevent)
            End If
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal mevent As System.Windows.Forms.MouseEventArgs)
            ' This override does not call MyBase.OnMouseDown either, so only presses inside the
            ' command slot raise an event.
            If _CommandMode = enCommandMode.None Then Exit Sub

            ' The flag is set before the repaint, so DrawCommand paints the pressed colour during
            ' this same click.
            If mevent.X > _CmdRect.Left And mevent.X < _CmdRect.Right Then
                _CmdIsDown = True
                Me.Invalidate()
                RaiseEvent CommandDown(Me, mevent)
            End If
        End Sub
#End Region

#Region "Override Keyboard Events"
        '===============================================================================================
        ' Override Keyboard Events  
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================

        Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            ' Handlers of the KeyDown event run first and may set Handled, which the Enter and Tab
            ' branches check.
            MyBase.OnKeyDown(e)
            ' Saved on every key so OnKeyPress can tell Shift+Enter from a plain Enter.
            _ShiftIsPressed = e.Shift

            ' A plain Enter works like Tab and moves focus forward with wrap-around. Shift+Enter
            ' falls through to the TextBox.
            If e.KeyCode = Keys.Enter And Not e.Shift And Not e.Handled Then
                Me.FindForm.SelectNextControl(Me, True, True, True, True)
                e.Handled = True
                Return
            ElseIf e.KeyCode = Keys.Tab And Not e.Handled Then
                Me.FindForm.SelectNextControl(Me, True, True, True, True)
                Return
            ElseIf e.KeyCode = Keys.Delete And _AutoComplete Then
                e.Handled = AutoCompleteProcessDelete()
                ' Modified is set even when the handler removed nothing.
                Me.Modified = True
                Return
            ElseIf e.KeyCode = Keys.Back And _AutoComplete Then
                e.Handled = AutoCompleteProcessBackspace()
                Me.Modified = True
                Return
            End If

        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
            ' Control characters go to the base class. Enter without Shift and Tab are then
            ' swallowed, because OnKeyDown has already moved focus for them.
            If Char.IsControl(e.KeyChar) Then
                MyBase.OnKeyPress(e)
                If (CStr(e.KeyChar) = vbCr And Not _ShiftIsPressed) Or CStr(e.KeyChar) = vbTab Then
                    e.Handled = True
                    Return
                End If
            Else
                ' Printable characters are checked against the field's type name. A rejected
                ' character sets a message without "!", so it is shown as a warning badge and
                ' IsValid becomes False.
                e.Handled = Not ControlHelp.KeyCharIsAllow(Type.Name, e.KeyChar)
                If e.Handled Then
                    ErrorMessage = "Ten typ pola zabrania wprowadzania tego znaku"
                    Return
                Else
                    ' Accepted characters mark the box modified before the TextBox inserts them.
                    Me.Modified = True
                End If
            End If
        End Sub

#End Region

#Region "Override Get/Lost Focus Events"
        '===============================================================================================
        ' Override Get/Lost Focus Events  
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================

        Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
            MyBase.OnLostFocus(e)
            ' Any hover highlight is dropped when focus leaves.
            _CmdIsLight = False

            ' Skipped when Validating has already checked the current text, because any text
            ' change resets _IsValidated.
            If Not _IsValidated Then Me.Validate()
            ' Writing the formatted text fires OnTextChanged, which resets _IsValidated,
            ' ErrorMessage and prot_IsValid. A field that passed stays valid, and the next loss of
            ' focus checks it again.
            If prot_IsValid Then Text = ControlHelp.TextFormat(Me.Type.Name, Me.Text)
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
            MyBase.OnGotFocus(e)
            ' Unformatting on entry gives the user raw text to edit. This assignment also goes
            ' through OnTextChanged, which clears any error shown on the field.
            Text = ControlHelp.TextUnformat(Me.Type.Name, Me.Text)
            Me.Invalidate()
        End Sub

#End Region

#Region "Other Control Event 'Overrides'"
        '===============================================================================================
        ' Other Control Event 'Overrides' 
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================
        Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
            ' Any edit throws away the previous check. prot_IsValid is set explicitly because the
            ' ErrorMessage setter leaves it alone for an empty message.
            _IsValidated = False
            ErrorMessage = ""
            prot_IsValid = True
            ' Repainting in command mode keeps the required star in step with empty or filled
            ' text.
            If _CommandMode <> enCommandMode.None Then Me.Invalidate()
            ' TextChanged subscribers run after the reset, so they see a valid, unchecked state.
            MyBase.OnTextChanged(e)

            If _AutoComplete Then
                ' Runs after the base event, and MarkMatch assigns Text again, which brings
                ' control back into this method.
                MarkMatch()
            End If

        End Sub

#End Region

#Region "Paint Control"
        '===============================================================================================
        ' Paint Control
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            ' The base window procedure paints the TextBox first, and the frame and icons are then
            ' drawn over it; drawing before it would be painted over.
            MyBase.WndProc(m)
            Select Case m.Msg
                Case WM_PAINT
                    ' A new Graphics is taken from the window for each paint message and disposed
                    ' straight after Draw.
                    Dim g As System.Drawing.Graphics = Me.CreateGraphics() ' First we get graphics
                    Draw(g)
                    g.Dispose() ' 'Don't forget to dispose graphic object
            End Select
        End Sub

        Private _ActiveBorderColor As Color = Color.Blue
        Private _InactiveBorderColor As Color = Color.CornflowerBlue
        ''' <summary>
        ''' Frame colour in edit mode while IsValid is False; warnings use it too.
        ''' </summary>
        Private _ErrorBorderColor As Color = Color.Red
        Private Sub Draw(ByVal G As System.Drawing.Graphics)

            ' The client rectangle is used whole: the frame runs along its outermost pixels, and
            ' the icon slots are measured back from its right edge.
            Dim r As Rectangle = Me.ClientRectangle

            Dim BorderColor As Color

            'select BorderColor
            If Not Me.Enabled Then
                BorderColor = Color.Gray
            ElseIf Not IsValid And EditMode Then
                BorderColor = _ErrorBorderColor
            ElseIf Me.Focused Then
                BorderColor = _ActiveBorderColor
            Else
                BorderColor = _InactiveBorderColor
            End If

            If EditMode Then
                'Rysurnek ramki
                Using frame As New System.Drawing.Pen(BorderColor)
                    G.DrawRectangle(frame, 0, 0, r.Width - 1, r.Height - 1)
                End Using

                'Ustawie poczatkoego obizsaru dla ikonki komendy:
                Dim rcmd As New Rectangle(r.Width - 1 - _CmdWidth, 2, _CmdWidth - 1, 16)

                ' When a button is drawn it takes the rightmost slot and the next slot moves 16
                ' pixels left, to X 67 in the example above.
                If Not _CommandMode = enCommandMode.None Then
                    'rysowanie ikonki
                    DrawCommand(G, rcmd)
                    'przesuniecie obszaru
                    rcmd.Offset(-_CmdWidth, 0)
                End If

                'Wymagane

                If Required AndAlso Me.Text = "" Then
                    DrawRequired(G, rcmd)
                End If

                'Blad !
                If ErrorMessage <> "" Then
                    DrawError(G, rcmd)
                End If

            Else
                ' In display mode the white rectangle paints over the FixedSingle border, and only
                ' the bottom line is drawn in the border colour, which gives an underline look.
                G.DrawRectangle(System.Drawing.Pens.White, 0, 0, r.Width - 1, r.Height - 1)
                Using line As New System.Drawing.Pen(BorderColor)
                    G.DrawLine(line, 0, (r.Height - 1), r.Right, (r.Height - 1))
                End Using
            End If
        End Sub


        Private Sub DrawCommand(ByVal G As System.Drawing.Graphics, ByVal r As System.Drawing.Rectangle)
            ' Saving the slot here is what the mouse handlers later hit-test against.
            _CmdRect = r
            'Tlo
            Dim b1 As Color = Color.FromArgb(255, 200, 196, 242)
            ' The pressed state uses solid CornflowerBlue, and the normal state a half-transparent
            ' light blue.
            Dim bg As Color
            If _CmdIsDown Then
                bg = Color.CornflowerBlue
            Else
                bg = Color.FromArgb(179, 138, 196, 242)
            End If
            Dim f1 As Color = Color.FromArgb(80, 0, 0, 80)
            Using back As New System.Drawing.SolidBrush(bg)
                Call G.FillRectangle(back, r)
            End Using

            'Obramowanie
            Dim p1 As New System.Drawing.Pen(b1)
            ' The four corner marks and the edges, each inset by one pixel, give the button
            ' softened corners.
            Call G.DrawRectangle(p1, r.Left, r.Top, 1, 1)
            Call G.DrawRectangle(p1, r.Left, r.Bottom - 2, 1, 1)
            Call G.DrawRectangle(p1, r.Right - 2, r.Top, 1, 1)
            Call G.DrawRectangle(p1, r.Right - 2, r.Bottom - 2, 1, 1)

            Dim p0 As New System.Drawing.Pen(f1)
            Call G.DrawLine(p0, r.Left, r.Top + 1, r.Left, r.Bottom - 2)
            Call G.DrawLine(p0, r.Right - 1, r.Top + 1, r.Right - 1, r.Bottom - 2)
            Call G.DrawLine(p0, r.Left + 1, r.Top, r.Right - 2, r.Top)
            Call G.DrawLine(p0, r.Left + 1, r.Bottom - 1, r.Right - 2, r.Bottom - 1)
            p1.Dispose()
            p0.Dispose()

            Select Case Me._CommandMode
                Case enCommandMode.Down
                    ' For the slot at X 83 this gives CInt(90.5), which is 90 under VB's
                    ' round-half-to-even rule, and Y = 16 / 2 + 4 = 12. Y is measured from the
                    ' slot's height, not from its Top.
                    DrawDown(G, CInt(r.Left + r.Width / 2), CInt(r.Height / 2 + 4))
                Case enCommandMode.Point
                    ' Point mode puts the dots at 80% of the slot height, so CInt(12.8) = 13 for a
                    ' 16-pixel slot.
                    Draw3POINT(G, CInt(r.Left + r.Width / 2), CInt(r.Height * 0.8))
            End Select
        End Sub

        Private Sub DrawRequired(ByVal G As System.Drawing.Graphics, ByVal r As System.Drawing.Rectangle)
            _ErrorRect = r
            ' The star is drawn 5 pixels in from the slot's left edge, in red.
            Call G.DrawString("*", Me.Font, Brushes.Red, r.Left + 5, r.Top)
        End Sub

        Private Sub DrawError(ByVal G As System.Drawing.Graphics, ByVal r As System.Drawing.Rectangle)
            ' The badge is an ellipse filling the slot. Its colours depend on _Warning, which the
            ' ErrorMessage setter derives from the trailing "!".
            _ErrorRect = r
            Dim c1, c2 As System.Drawing.SolidBrush
            If _Warning Then
                c1 = New System.Drawing.SolidBrush(Color.Gold)
                c2 = New System.Drawing.SolidBrush(Color.White)
            Else
                c1 = New System.Drawing.SolidBrush(Color.Red)
                c2 = New System.Drawing.SolidBrush(Color.Black)
            End If
            Call G.FillEllipse(c1, r)

            Using bold As New System.Drawing.Font(Me.Font, FontStyle.Bold)
                ' The "!" sits 4 pixels in from the slot's left and at a fixed Y of 4.
                Call G.DrawString("!", bold, c2, r.Left + 4, 4)
            End Using
            c1.Dispose()
            c2.Dispose()
        End Sub

#Region "Command !"
        ''' <summary>
        ''' Stored as Byte; None switches off all command drawing and the mouse handling for the
        ''' button.
        ''' </summary>
        Public Enum enCommandMode As Byte
            None = 0
            Down = 1
            Point = 2
        End Enum

        ''' <summary>
        ''' strzałka skierowana w dół
        ''' </summary>
        ''' <param name="G"></param>
        Private Sub DrawDown(ByVal G As System.Drawing.Graphics, ByVal X As Integer, ByVal Y As Integer)
            ' Draws three nested chevrons to make a thick down arrow. At X 90 and Y 12 the lines
            ' run (86,8)-(90,12)-(94,8), then (87,8)-(90,11)-(93,8), then (87,7)-(90,10)-(93,7).
            Dim size As Integer
            Dim p1 As New System.Drawing.Pen(System.Drawing.Color.DarkBlue)
            size = 4
            Call G.DrawLine(p1, X - size, Y - size, X, Y)
            Call G.DrawLine(p1, X, Y, X + size, Y - size)
            Y -= 1
            size -= 1
            Call G.DrawLine(p1, X - size, Y - size, X, Y)
            Call G.DrawLine(p1, X, Y, X + size, Y - size)
            Y -= 1
            Call G.DrawLine(p1, X - size, Y - size, X, Y)
            Call G.DrawLine(p1, X, Y, X + size, Y - size)
        End Sub

        Private Sub Draw3POINT(ByVal G As System.Drawing.Graphics, ByVal X As Integer, ByVal Y As Integer)
            ' Three 2x2 squares are drawn 3 pixels apart; at X 90 they land at X 90, 87 and 93.
            Dim b As New SolidBrush(Color.DarkBlue)
            Dim r As Rectangle
            Dim s As Integer = 2

            r = New Rectangle(X, Y, 3, 3)
            G.FillRectangle(b, X, Y, s, s)
            X -= 3
            G.FillRectangle(b, X, Y, s, s)
            X += 6
            G.FillRectangle(b, X, Y, s, s)

        End Sub

#End Region

#End Region

#Region "Custom Properties + Methods for generic Edit functions"
        '================================================
        ' Custom Properties + Methods 
        '================================================

        <System.ComponentModel.DefaultValue("")> _
        <System.ComponentModel.Browsable(False)> _
       Public Overridable Property Value() As Object Implements idsControl.Value
            Get
                'Zamienia na Text na String z dowolnego ciągu
                Dim ru As String = ControlHelp.TextUnformat(Me.Type.Name, Me.Text)
                ' Boolean-family types pass the unformatted text through ControlHelp.ToBoolean
                ' before conversion.
                If ControlHelp.TypeNameCollapse(Me.Type.Name) = ControlHelp.enTypeCollapse.dsBoolean Then ru = ControlHelp.ToBoolean(ru)
                ' Empty text in a numeric field reads as 0. This is the Integer literal 0, not a
                ' value of the field's own numeric type.
                If ru = "" Then
                    Select Case System.Type.GetTypeCode(Me.Type)
                        Case System.TypeCode.Byte, _
                            System.TypeCode.Decimal, _
                            System.TypeCode.Double, _
                            System.TypeCode.Int16, _
                            System.TypeCode.Int32, _
                            System.TypeCode.Int64, _
                            System.TypeCode.SByte, _
                            System.TypeCode.Single, _
                            System.TypeCode.UInt16, _
                            System.TypeCode.UInt32, _
                            System.TypeCode.UInt64
                            Return 0
                        Case Else
                    End Select
                End If
                ' Text that cannot be converted gives Nothing, and Validate treats that as a type
                ' error.
                Try
                    Return Convert.ChangeType(ru, Me.Type)
                Catch
                    Return Nothing
                End Try
            End Get
            Set(ByVal value As Object)
                ' Nothing clears the box; any other value goes through ToString and then the
                ' type's formatting.
                If value Is Nothing Then
                    Me.Text = ""
                Else
                    Me.Text = ControlHelp.TextFormat(Me.Type.Name, value.ToString)
                End If
                ' Reset after the Text assignment, so a value loaded from code is not counted as a
                ' user edit.
                Me.Modified = False
            End Set
        End Property


        Public Overridable Sub Validate() Implements idsControl.Validate
            Dim Value As Object
            Dim reg As Regex
            Dim f, f1 As Decimal
            Dim commaPosition As Integer
            Dim tmp As String

            ' Marked first so the OnLostFocus check does not repeat the work. prot_IsValid is set
            ' by hand because an empty ErrorMessage leaves it alone.
            _IsValidated = True
            prot_IsValid = True
            ErrorMessage = ""
            ' Text of only spaces counts as empty. The message ends in "!", so it is drawn as a
            ' red error.
            If Me.Required AndAlso Me.Text.Trim.Length = 0 Then
                ErrorMessage = "To pole jest wymagane!"
                prot_IsValid = False

            ElseIf Me.Text.Trim.Length > 0 Then
                Try
                    ' Value gives Nothing for text that does not convert to Type.
                    Value = Me.Value
                    If Value Is Nothing Then Throw New InvalidCastException
                Catch
                    ErrorMessage = ControlHelp.GetErrorMessageForType(Me.Type.Name)
                    prot_IsValid = False

                End Try
                If Me.RegularExpressions <> "" Then
                    ' Match looks for the pattern anywhere in the text, so a pattern like \d
                    ' accepts "a1b" unless it is anchored with ^ and $.
                    reg = New Regex(Me.RegularExpressions)
                    If Not reg.Match(Me.Text).Success Then ErrorMessage = "To nie jest prawidłowy format!"
                End If
                If SystemGodzinowy Then
                    'sprawdzenie widpowiedniego formatu dla wielkośći minut
                    tmp = Me.Text.Trim()
                    f = 0
                    f1 = 0

                    ' Only a comma is taken as the separator between hours and minutes.
                    commaPosition = tmp.IndexOf(",")
                    ' Val reads text that is no number, such as nothing after the comma, as 0; the
                    ' type check above and the length check below report it.
                    If commaPosition = -1 Then
                        f = Val(tmp)
                    Else
                        f = Val(tmp.Substring(0, commaPosition))
                        f1 = Val(tmp.Substring(commaPosition + 1))

                        ' "7,5" fails because it has one minute digit, "7,75" fails because 75 >
                        ' 59, and "7,30" passes. Only the minute part is checked.
                        If tmp.Substring(commaPosition + 1).Length < 2 Then
                            ErrorMessage = "Nieprawidłowa ilość minut!"
                        ElseIf f1 > 59 Then
                            ErrorMessage = "Nieprawidłowa ilość minut!"
                        End If
                    End If

                End If

            End If


        End Sub

        Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
            ' Validating first means Validating handlers see an up-to-date IsValid. The event is
            ' never cancelled here.
            Validate()
            MyBase.OnValidating(e)
        End Sub

#End Region

#Region "AutoComplete"

#Region "Declarations"
        '===============================================================================================
        ' Declarations 
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================

#End Region

#Region "Constants"
        '===============================================================================================
        ' Constants 
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================

#End Region

#Region "Class Module Form Events"
        '===============================================================================================
        ' Class Module Form Events 
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================

#End Region

#Region "Control Event 'Overrides'"
        '===============================================================================================
        ' Control Event 'Overrides'
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================
#End Region

#Region "New Events"
        '===============================================================================================
        ' New Events 
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================
#End Region

#Region "Functions"
        '===============================================================================================
        ' Functions 
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================
#End Region

#Region "Properties"
        '===============================================================================================
        ' Properties 
        '-----------------------------------------------------------------------------------------------
        '===============================================================================================

        <System.ComponentModel.Category("Extended")> _
        Public Property AutoCompleteItems() As String()
            Get
                Return _AutoCompleteItems
            End Get
            Set(ByVal Value As String())
                ' Setting Nothing turns completion off; setting a list does not turn it back on.
                _AutoCompleteItems = Value
                If _AutoCompleteItems Is Nothing Then _AutoComplete = False
            End Set
        End Property

#End Region

#Region "AutoComplete"

        ''' <summary>
        ''' Searched in array order, so when several items fit, the earlier one wins.
        ''' </summary>
        Private _AutoCompleteItems() As String 'Lista elementow dla 
        ''' <summary>
        ''' Set while Delete or Backspace rewrites the text, so that rewrite is not completed again.
        ''' </summary>
        Private _NoAutoComplete As Boolean = False

        Private Function MarkMatch() As Boolean
            ' This guard is what lets Delete and Backspace shorten the text without a new
            ' suggestion.
            If _NoAutoComplete Then Return False
            Dim f As String = FirstMatch(Me.Text) 'Zwaraca ciąg dopełnienia wpisywanego ciągu
            ' The Integer length is used as a condition: no match returns "" and skips completion.
            If f.Length Then 'Zaznacza pasek na znalezionym elemencie

                'Wyszukiwanie Pierwszego możliwego elementu z listy działający  na takiej zasadzie 
                'zaznaczany jest element, znaleziony element ma biex to jest pierwszy mozliwy element 
                ' jesli element juz jest wypełniony po Backspace wykasowany zostanie ostatni znak

                Dim UserStringLength As Integer = Me.Text.Length
                Dim sl As Integer = f.Length - UserStringLength

                ' Assigning Text re-enters OnTextChanged. Example: items {"Tak","Nie"} and typed
                ' "t" give f = "Tak", UserStringLength = 1 and sl = 2. The text becomes "Tak" with
                ' "ak" selected, so the next keystroke replaces the suggested tail.
                Me.Text = f

                ' The caret stays after what the user typed, and the completed tail is selected.
                Me.SelectionStart = UserStringLength
                Me.SelectionLength = sl

                Return True
            Else
                Return False
            End If
        End Function

        Private Function FirstMatch(ByVal str As String) As String
            Dim f As String = ""
            Dim i As Integer = 0
            ' Empty text or no item list returns "" without searching.
            If str.Length = 0 OrElse _AutoCompleteItems Is Nothing Then
                Return ""
            End If
            Dim upp As Integer = _AutoCompleteItems.Length - 1
            For i = 0 To upp
                ' Lower-casing both sides makes the prefix test case-insensitive, and the item is
                ' returned in its stored case. Items {"Tak","Nie"} with "n" return "Nie".
                If _AutoCompleteItems(i).ToLower.StartsWith(str.ToLower) Then
                    f = _AutoCompleteItems(i)
                    Exit For
                End If
            Next i
            Return f
        End Function

#Region "Keys"
        Private Function AutoCompleteProcessDelete() As Boolean
            ' Removes only the selected range. For "Tak" with "ak" selected, the text becomes "T"
            ' and the caret stays at 1.
            If Me.SelectionLength > 0 Then
                Dim cp As Integer
                Dim f As String
                ' Raised before Text is assigned, so the OnTextChanged it triggers skips
                ' MarkMatch; it is lowered once the caret is placed.
                _NoAutoComplete = True
                f = Me.Text.Substring(0, Me.SelectionStart)
                If Me.Text.Length > Me.SelectionStart + Me.SelectionLength Then f = f & Me.Text.Substring(Me.SelectionStart + Me.SelectionLength)
                cp = Me.SelectionStart
                Me.Text = f
                Me.SelectionLength = 0
                ' SelectionStart is set after Text, because assigning Text moves the caret.
                Me.SelectionStart = cp
                _NoAutoComplete = False
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Works the same as the Delete handler. With nothing selected it returns False, so the
        ''' TextBox deletes one character the usual way.
        ''' </summary>
        Private Function AutoCompleteProcessBackspace() As Boolean
            Dim cp As Integer

            If Me.SelectionLength > 0 Then
                Dim f As String
                _NoAutoComplete = True
                f = ""
                ' With the selection at the very start, the kept prefix is empty and only the text
                ' after the selection remains.
                If Me.SelectionStart > 0 Then f = Me.Text.Substring(0, Me.SelectionStart)
                If Me.Text.Length > Me.SelectionStart + Me.SelectionLength Then
                    f = f & Me.Text.Substring(Me.SelectionStart + Me.SelectionLength)
                End If
                cp = Me.SelectionStart
                Me.Text = f
                Me.SelectionLength = 0
                Me.SelectionStart = cp
                _NoAutoComplete = False
                Return True
            Else
                Return False
            End If
        End Function

#End Region

#End Region

#Region "For DataManagers"

        <System.ComponentModel.DefaultValue(""), System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property DbStringValue() As String Implements idsControl.DbStringValue
            Get
                ' Converts Value, and so the unformatted text, into a database string keyed by the
                ' type's name.
                Return ControlHelp.GetFormatToDB(Me.Type.Name, Me.Value)
            End Get
        End Property

        ''' <summary>
        ''' Stored for the DefaultValue property; this control does not apply it to its own text.
        ''' </summary>
        Private _DefaultValue As String = ""
        <System.ComponentModel.Description("Wartość domyślna."), System.ComponentModel.Category("DataManager"), _
        System.ComponentModel.DefaultValue("")> _
        Public Overridable Property DefaultValue() As String Implements idsControl.DefaultValue
            Get
                Return _DefaultValue
            End Get
            Set(ByVal Value As String)
                _DefaultValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Held for whatever binds the field to a table column; the control itself never reads it.
        ''' </summary>
        Private _DbFieldName As String = ""
        <System.ComponentModel.Category("DataManager"), _
        System.ComponentModel.Description("Nazwa pola tabeli."), System.ComponentModel.DefaultValue("")> _
         Public Property DbFieldName() As String Implements idsControl.DbFieldName
            Get
                Return _DbFieldName
            End Get
            Set(ByVal Value As String)
                _DbFieldName = Value
            End Set
        End Property

#End Region

#Region "Extended method"

#Region "Allignment property"

        ' -1 while no alignment is saved, that is outside edit mode.
        Private _Align As HorizontalAlignment = CType(-1, HorizontalAlignment)
        ''' <summary>
        ''' Called from the EditMode setter. A right-aligned box becomes left-aligned while editing
        ''' and right-aligned again afterwards, because the value saved on entry is restored on
        ''' exit.
        ''' </summary>
        Private Sub SetAlignment()

            ' Entering edit mode saves the current alignment once and forces left alignment;
            ' leaving it puts the saved one back.
            If _EditMode Then 'w trybie Edycji Wyrownywanie Lewo
                If _Align = -1 Then _Align = Me.TextAlign
                Me.TextAlign = HorizontalAlignment.Left
            ElseIf _Align <> -1 Then
                Me.TextAlign = Me._Align
                _Align = CType(-1, HorizontalAlignment)
            End If


        End Sub
#End Region

#End Region

#Region "extended OnKeyPress"

        'allow redirect call if KeyPreview is true ex. for main form i lookups visiotrs
        Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
            ' keyData includes modifier bits, so only a bare Tab or Enter equals these values.
            ' Shift held alone also blocks the event.
            If (keyData = Tab OrElse keyData = Keys.Enter) AndAlso Not (System.Windows.Forms.Control.ModifierKeys = Shift) Then
                'wywolanie zdarzenia poniewaz stadrdowe zdarzenie KeyPress zamienia warrtosc  e.handle na true powora to ze przy textbox 
                RaiseEvent OnProcessCmdKeyMy(Me, keyData)
            End If

            ' The event is raised in addition to the base handling: the base result is always
            ' returned, so the key is not consumed here.
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function


#End Region

#End Region

    End Class

End Namespace
