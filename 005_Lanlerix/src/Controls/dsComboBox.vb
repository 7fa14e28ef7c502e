' A ComboBox for the idsControl data forms that draws its own flat look, validates its text
' against a configured Type and maps list items to stored values. WndProc takes over WM_NC_PAINT
' on Windows and adds extra drawing after WM_PAINT: an underline-only view mode, a red/blue edit
' border, and a slot showing a required star or an error mark. Validity lives in _IsValidated,
' prot_IsValid and ErrorMessage. A text change resets them, losing focus runs Validate, and
' OnMouseMove explains the mark with a tooltip over the rectangle that PaintOther stores. EditMode
' swaps the style to Simple, while Value keeps reading the remembered style.
Namespace Controls
    Public Class dsComboBox : Inherits ComboBox : Implements idsControl


#Region " Konstruktor "
        Public Sub New()
            MyBase.New()
        End Sub
#End Region

#Region " Api "
        ''' <summary>
        ''' Win32 calls and message numbers that WndProc uses to draw the non-client area itself.
        ''' </summary>
        Public Class LibWrapper
            Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As Integer) As Integer
            Public Declare Function GetWindowDC Lib "user32" (ByVal hwnd As IntPtr) As IntPtr
            Public Declare Function ReleaseDC Lib "user32" (ByVal hwnd As IntPtr, ByVal hDC As IntPtr) As Integer

            Public Const WM_ERASEBKGND As Integer = &H14
            Public Const WM_PAINT As Integer = &HF
            Public Const WM_NC_PAINT As Integer = &H85
            Public Const WM_PRINTCLIENT As Integer = &H318

        End Class

        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            Select Case m.Msg
                ' On Windows the frame is drawn here instead of by the base: the window DC is
                ' erased, the client area is repainted through WM_PRINTCLIENT, and the flat border
                ' is drawn over it.
                Case LibWrapper.WM_NC_PAINT
                    ' user32 exists on Windows only; elsewhere (Mono) the base paints the frame and
                    ' WM_PAINT below draws the flat border.
                    If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
                        MyBase.WndProc(m)
                        Return
                    End If
                    Dim IhDC As IntPtr
                    Dim LGraphics As Graphics

                    IhDC = LibWrapper.GetWindowDC(Me.Handle)
                    LGraphics = Me.CreateGraphics

                    LibWrapper.SendMessage(Me.Handle, LibWrapper.WM_ERASEBKGND, IhDC, 0)

                    SendPrintClientMsg()
                    PaintFlatControlBorder(LGraphics)

                    ' Setting a result of 1 without calling the base marks the message handled, so
                    ' the system frame is never drawn over the flat border.
                    m.Result = New IntPtr(1)

                    ' The DC from GetWindowDC needs ReleaseDC, while the Graphics from
                    ' CreateGraphics is disposed separately.
                    LibWrapper.ReleaseDC(m.HWnd, IhDC)
                    LGraphics.Dispose()

                ' The base paints first so the cover, border and marks land on top. Outside edit
                ' mode the border step fills the whole control white, so the marks must come after
                ' it.
                Case LibWrapper.WM_PAINT
                    MyBase.WndProc(m)
                    Dim G As Graphics
                    G = Me.CreateGraphics
                    PaintFlatDropDown(G)
                    PaintFlatControlBorder(G)
                    PaintOther(G)
                    G.Dispose()
                Case Else
                    MyBase.WndProc(m)
            End Select
        End Sub

        ''' <summary>
        ''' Outside edit mode the 18-pixel strip holding the drop-down button is painted white, so
        ''' no button shows. In edit mode nothing is drawn.
        ''' </summary>
        Public Sub PaintFlatDropDown(ByVal g As Graphics)
            Dim ButtonRect As Rectangle
            ButtonRect = New Rectangle(Me.Width - MyDROPDOWNWIDTH, 0, MyDROPDOWNWIDTH, Me.Height)
            If Not Me.EditMode Then g.FillRectangle(Brushes.White, ButtonRect)
        End Sub

        ''' <summary>
        ''' The colour is chosen in this order: gray when disabled, red when invalid in edit mode,
        ''' blue when focused, otherwise cornflower blue. Edit mode draws a full one-pixel frame.
        ''' View mode clears the control to white and draws only a bottom line.
        ''' </summary>
        Public Sub PaintFlatControlBorder(ByVal g As Graphics)
            Dim BorderRect As Rectangle
            Dim BorderColor As Color

            BorderRect = New Rectangle(0, 0, Me.Width, Me.Height)

            If Not Me.Enabled Then
                BorderColor = System.Drawing.Color.Gray
            ElseIf Not Me.IsValid And EditMode Then
                BorderColor = System.Drawing.Color.Red
            ElseIf Me.Focused Then
                BorderColor = System.Drawing.Color.Blue
            Else
                BorderColor = System.Drawing.Color.CornflowerBlue
            End If
            If EditMode Then
                ControlPaint.DrawBorder(g, BorderRect, BorderColor, ButtonBorderStyle.Solid)
            Else
                g.FillRectangle(Brushes.White, BorderRect)
                Using line As New Pen(BorderColor)
                    g.DrawLine(line, BorderRect.Left, BorderRect.Bottom - 1, BorderRect.Right, BorderRect.Bottom - 1)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Asks the control to render its client area into the DC of a fresh Graphics. ReleaseHdc
        ''' must come before Dispose.
        ''' </summary>
        Public Sub SendPrintClientMsg()
            Dim G As Graphics
            Dim hDC As IntPtr

            G = Me.CreateGraphics
            hDC = G.GetHdc

            LibWrapper.SendMessage(Me.Handle, LibWrapper.WM_PRINTCLIENT, hDC, 0)
            G.ReleaseHdc(hDC)

            G.Dispose()
        End Sub

#End Region

        ''' <summary>
        ''' Pixel width of the drop-down button area. It is used both to blank that area and to
        ''' place the marker slot to its left.
        ''' </summary>
        Private Const MyDROPDOWNWIDTH = 18
        ''' <summary>
        ''' Width of the slot for the required star or the error mark.
        ''' </summary>
        Dim _CmdWidth As Integer = 16
        Private Sub PaintOther(ByVal G As Graphics)
            Dim ErrRect As Rectangle
            'Here we will do our painting to draw the error and required signatures.
            ErrRect = New Rectangle(Me.Width - 1 - MyDROPDOWNWIDTH - _CmdWidth, 2, _CmdWidth - 1, Me.Height - 4)
            ' Stored so that OnMouseMove can hit-test the same slot.
            _ErrorRect = ErrRect
            If Required And Me.Text = "" Then DrawRequired(G, ErrRect)
            ' The error is drawn after the star, so when both apply it covers it.
            If ErrorMessage <> "" Then DrawError(G, ErrRect)
        End Sub

        Private Sub DrawRequired(ByVal G As Graphics, ByVal r As Rectangle)
            G.DrawString("*", Font, Brushes.Red, r.Left + 5, r.Top)
        End Sub

        Private Sub DrawError(ByVal G As Graphics, ByVal r As Rectangle)
            Dim BrushEnc, BrushLit As SolidBrush
            ' _Warning comes from ErrorMessage. A message not ending in "!" draws gold with a
            ' white mark; an error draws red with black.
            If _Warning Then
                BrushEnc = New SolidBrush(Color.Gold)
                BrushLit = New SolidBrush(Color.White)
            Else
                BrushEnc = New SolidBrush(Color.Red)
                BrushLit = New SolidBrush(Color.Black)
            End If


            G.FillEllipse(BrushEnc, r)
            Using bold As New Font(Me.Font, FontStyle.Bold)
                G.DrawString("!", bold, BrushLit, r.Left + 4, 4)
            End Using
            BrushEnc.Dispose()
            BrushLit.Dispose()
        End Sub

#Region " Zarzadzanie gotfocus, lostfocus "


        Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
            MyBase.OnLostFocus(e)
            ' Validate runs only if the text changed since the last Validate or committed list
            ' pick. Invalidate then repaints the border for the new focus and validity.
            If Not _IsValidated Then Validate()
            Invalidate()
        End Sub

        Public Event OnProcessCmdKeyMy(ByVal Sender As Object, ByVal keyData As System.Windows.Forms.Keys)
        ''' <summary>
        ''' Return and Tab raise OnProcessCmdKeyMy unless Shift is held. Other keys without Ctrl or
        ''' Shift return Not EditMode: True in view mode marks the key handled and swallows it,
        ''' while False in edit mode lets normal key handling continue.
        ''' </summary>
        Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
            Select Case keyData
                Case Keys.Return, Keys.Tab

                    If (ModifierKeys And Keys.Shift) <> Keys.Shift Then RaiseEvent OnProcessCmdKeyMy(Me, keyData)

                    Return MyBase.ProcessCmdKey(msg, keyData)
                Case Keys.Left, Keys.Right
                    Return MyBase.ProcessCmdKey(msg, keyData)
                Case Else
                    If (ModifierKeys And Keys.Control) = Keys.Control Then Return MyBase.ProcessCmdKey(msg, keyData)
                    If (ModifierKeys And Keys.Shift) = Keys.Shift Then Return MyBase.ProcessCmdKey(msg, keyData)
                    Return Not EditMode
            End Select
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            MyBase.OnKeyDown(e)
            ' Enter moves focus forward in the form's tab order, wrapping at the end, and marks
            ' the key handled.
            If e.KeyCode = Keys.Enter Then
                Me.FindForm().SelectNextControl(Me, True, True, True, True)
                e.Handled = True
            End If
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
            ' Any edit clears the message and marks the text as needing Validate when focus is
            ' lost. The message is cleared before prot_IsValid is set, because setting
            ' ErrorMessage can make the box invalid but never valid again.
            _IsValidated = False
            ErrorMessage = ""
            prot_IsValid = True
            MyBase.OnTextChanged(e)
        End Sub

        Protected Overrides Sub OnSelectionChangeCommitted(ByVal e As System.EventArgs)
            MyBase.OnSelectionChangeCommitted(e)
            ' A value chosen from the list counts as already validated, so losing focus afterwards
            ' skips Validate.
            _IsValidated = True
            ErrorMessage = ""
            prot_IsValid = True
        End Sub

#End Region

        'Przydatna metoda gdy trzeba pobrac sformatowana (jak nie ma apostorafow to daj)
        <ComponentModel.DefaultValue("")> _
        <ComponentModel.Browsable(False)> _
        Public ReadOnly Property DbStringValue() As String Implements idsControl.DbStringValue
            Get
                ' The type's short name, for example "Int32", picks the SQL formatting in
                ' ControlHelp.GetFormatToDB.
                Return ControlHelp.GetFormatToDB(Me.Type.Name, Me.Value)
            End Get
        End Property

        Private _DefaultValue As String = ""
        <ComponentModel.Description("Wartość domyślna.")> _
        <ComponentModel.Category("DataManager")> _
        <ComponentModel.DefaultValue("")> _
        Public Overridable Property DefaultValue() As String Implements idsControl.DefaultValue
            Get
                Return _DefaultValue
            End Get
            Set(ByVal Value As String)
                _DefaultValue = Value
            End Set
        End Property

        Private _DbFieldName As String = ""
        <ComponentModel.Category("DataManager")> _
        <ComponentModel.Description("Nazwa pola tabeli.")> _
        <ComponentModel.DefaultValue("")> _
        Public Property DbFieldName() As String Implements idsControl.DbFieldName
            Get
                Return _DbFieldName
            End Get
            Set(ByVal Value As String)
                _DbFieldName = Value
            End Set
        End Property

        Private _EditMode As Boolean = True   'Może wprowadzać dane do formularza
        <ComponentModel.Category("Extended")> _
        <ComponentModel.DefaultValue(True)> _
        Public Property EditMode() As Boolean Implements idsControl.EditMode
            Get
                Return _EditMode
            End Get
            Set(ByVal Value As Boolean)
                Dim Zmiana As Boolean = Value <> _EditMode
                _EditMode = Value
                ' Outside the designer, leaving edit mode remembers the current style and switches
                ' to Simple; returning to edit mode restores it. Setting the mode the box is
                ' already in leaves the style alone.
                If Not MyBase.DesignMode AndAlso Zmiana Then
                    If Value Then
                        DropDownStyle = InternalDropDownStyle
                    Else
                        InternalDropDownStyle = DropDownStyle
                        DropDownStyle = ComboBoxStyle.Simple
                    End If
                End If
                ' Repaints because the border and the drop-down strip are drawn differently in
                ' each mode.
                Invalidate()
            End Set
        End Property
        ''' <summary>
        ''' Both Value accessors branch on this field rather than on DropDownStyle, so Value keeps
        ''' reading items while view mode shows the box as Simple.
        ''' </summary>
        Private InternalDropDownStyle As ComboBoxStyle  'Zapamietany styl

#Region "Validing"
        ''' <summary>
        ''' _IsValidated is True after Validate or a committed list pick and False after any text
        ''' change. prot_IsValid is what IsValid and the red border report.
        ''' </summary>
        Private _IsValidated As Boolean = False
        Protected prot_IsValid As Boolean = True
        <ComponentModel.Browsable(False)> _
        Public Overridable ReadOnly Property IsValid() As Boolean Implements idsControl.IsValid
            Get
                Return prot_IsValid
            End Get
        End Property

        Private _Required As Boolean = False
        <ComponentModel.DefaultValue(False)> _
        <ComponentModel.Category("Validating")> _
        Public Property Required() As Boolean Implements idsControl.Required
            Get
                Return _Required
            End Get
            Set(ByVal Value As Boolean)
                _Required = Value
            End Set
        End Property

        Dim __ErrorMessage As String = ""
        Public Property ErrorMessage() As String Implements idsControl.ErrorMessage
            Get
                Return __ErrorMessage
            End Get
            Set(ByVal Value As String)
                ' A message ending in "!" is an error and any other non-empty message is a
                ' warning; either makes the box invalid. An empty message leaves prot_IsValid as
                ' it is, so callers reset it themselves.
                __ErrorMessage = Value
                If (Not Value Is Nothing) AndAlso Value.Length > 0 Then
                    If Value.Substring(Value.Length - 1, 1) = "!" Then
                        _Warning = False
                    Else
                        _Warning = True
                    End If
                    prot_IsValid = False
                End If
                Invalidate()
            End Set
        End Property
        Private _Warning As Boolean = False

        ''' <summary>Wartosc tekstowa do wysletsia do obiektu w zapytaniu sql</summary>
        <ComponentModel.DefaultValue("")> _
        <ComponentModel.Browsable(False)> _
        Public Overridable Property Value() As Object Implements idsControl.Value
            Get
                Select Case InternalDropDownStyle
                    Case ComboBoxStyle.Simple, ComboBoxStyle.DropDownList
                        Try
                            ' Plain string items, such as the Boolean Tak and Nie, make this
                            ' conversion throw, so the displayed Text is returned instead.
                            Dim o As WindowListBoxItem = Me.SelectedItem
                            Return o.value
                        Catch
                            Return Me.Text
                        End Try
                    Case ComboBoxStyle.DropDown
                        Return Me.Text
                    Case Else
                        Return ""
                End Select
            End Get
            Set(ByVal Value As Object)
                If Value Is Nothing Then Value = ""
                Select Case InternalDropDownStyle
                    Case ComboBoxStyle.DropDown
                        Me.Text = Value
                    Case ComboBoxStyle.Simple, ComboBoxStyle.DropDownList
                        ' Simple, the style until edit mode is first turned off, is set like
                        ' DropDownList, as the getter reads it.
                        If Value.ToString = "" Then
                            Me.SelectedIndex = -1
                            Me.Text = ""
                        Else
                            Dim obj As Object
                            obj = GetItemForValue(Value.ToString)
                            ' GetItemForValue returns Nothing on a miss.
                            If obj IsNot Nothing Then
                                Me.SelectedItem = obj
                            Else
                                Me.SelectedIndex = -1
                                Me.Text = ""
                            End If
                        End If
                End Select
                ' Setting Value from code always clears the Modified flag.
                Me.Modified = False
            End Set
        End Property
        Private Function GetItemForValue(ByVal Value As String) As Object
            Dim obj As Object
            ' Both the given text and a dot-to-comma copy are compared, so "1.5" finds an item
            ' whose value is "1,5". The first match wins.
            Dim s As String = Value.Replace(".", ",")
            For Each obj In Me.Items
                ' A plain string item, such as "Tak" or "Nie" for Boolean, is its own value.
                Dim v As String = If(TypeOf obj Is WindowListBoxItem, CType(obj, WindowListBoxItem).value, obj.ToString)
                If v = Value Or v = s Then Return obj
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' State is reset first; then an empty required field, or a Value that Convert.ChangeType
        ''' rejects, sets the message. With Type Int32 and text "abc" the message is "To nie jest
        ''' liczba całkowita!", which ends in "!" and so draws as an error. Blank text in a field
        ''' that is not required stays valid.
        ''' </summary>
        Public Overridable Sub Validate() Implements idsControl.Validate
            _IsValidated = True
            prot_IsValid = True
            ErrorMessage = ""
            If _Required AndAlso Text.Trim.Length = 0 Then
                ErrorMessage = "To pole jest wymagane!"
                prot_IsValid = False
            ElseIf Text.Trim.Length > 0 Then
                Dim o As Object
                ' Value is read unconverted, so it is converted to Type here; any exception becomes
                ' the message for the configured type.
                Try
                    o = Convert.ChangeType(Value, Me.Type)
                Catch
                    ErrorMessage = ControlHelp.GetErrorMessageForType(Me.Type.Name)
                    prot_IsValid = False
                End Try
            End If
        End Sub

        <ComponentModel.Category("Validating")> _
        <ComponentModel.DefaultValue("System.String")> _
        Public Property Type() As System.Type Implements idsControl.Type
            Get
                Return _Type
            End Get
            Set(ByVal Value As System.Type)
                _Type = Value
                ' Choosing Boolean replaces all items with the plain strings Tak and Nie. Other
                ' types leave the items untouched.
                If Me.Type Is GetType(Boolean) Then
                    Me.Items.Clear()
                    Me.Items.Add("Tak")
                    Me.Items.Add("Nie")
                End If
            End Set
        End Property
        Dim _Type As System.Type = GetType(String)

        Public Property Modified() As Boolean
            Get
                Return Me._Modified
            End Get
            Set(ByVal Value As Boolean)
                Me._Modified = Value
            End Set
        End Property
        Private _Modified As Boolean

#End Region

        ''' <summary>
        ''' ToString returns text, so the list shows text while Value reads value.
        ''' </summary>
        Public Structure WindowListBoxItem
            Public value As String
            Public text As String
            Public Sub New(ByVal newValue As String, ByVal newText As String)
                value = newValue
                text = newText
            End Sub
            Public Sub New(ByVal newText As String)
                value = newText
                text = newText
            End Sub
            Public Overrides Function ToString() As String
                Return text
            End Function
        End Structure

#Region "Wypełnianie combo"

        ''' <summary>
        ''' Each label is also used as its own value.
        ''' </summary>
        Public Sub SetData(ByVal NewItems() As String)
            SetData(NewItems, NewItems)
        End Sub
        ''' <summary>
        ''' Items are appended without clearing. NewValues needs at least as many entries as
        ''' NewItems, or the indexer throws.
        ''' </summary>
        Public Sub SetData(ByVal NewItems() As String, ByVal NewValues() As String)
            Dim i As Integer
            For i = 0 To NewItems.Length - 1
                Me.Items.Add(New WindowListBoxItem(NewValues(i), NewItems(i)))
            Next i
        End Sub

        ''' <summary>
        ''' Column 0 becomes the value and column 1 the shown text, passed with "Brak nazwy" to
        ''' CorrectNull. A Nothing table leaves the items unchanged.
        ''' </summary>
        Public Sub SetData(ByVal dt As System.Data.DataTable, Optional ByVal Clear As Boolean = False)
            If dt Is Nothing Then Exit Sub
            If Clear Then Me.Items.Clear()
            Dim i As Integer
            For i = 0 To dt.Rows.Count - 1
                Me.Items.Add(New WindowListBoxItem(dt.Rows(i)(0), Lanlerix.Common.ADONET.CorrectNull(dt.Rows(i)(1), "Brak nazwy")))
            Next
        End Sub

#End Region

        Private _ErrorRect As Rectangle
        Private _Tooltip As ToolTip
        ''' <summary>
        ''' Only the X coordinate is tested against the slot stored by PaintOther, and the error
        ''' message takes precedence over the required hint. A single ToolTip is created on first
        ''' need and reused; when the pointer leaves, its text is blanked rather than the tooltip
        ''' being removed.
        ''' </summary>
        Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseMove(e)
            If (Me.ErrorMessage <> "" And e.X > _ErrorRect.Left And e.X < _ErrorRect.Right) Then
                If _Tooltip Is Nothing Then
                    _Tooltip = New ToolTip()
                End If
                _Tooltip.SetToolTip(Me, Me.ErrorMessage)
                Me.Cursor = Cursors.Help
            ElseIf Me.Text = "" And Me.Required And (e.X > _ErrorRect.Left) And (e.X < _ErrorRect.Right) Then
                If _Tooltip Is Nothing Then
                    _Tooltip = New ToolTip()
                End If
                _Tooltip.SetToolTip(Me, "Wymagane jest wypełnienie tego pola")
                Me.Cursor = Cursors.Help
            Else
                If Not (_Tooltip Is Nothing) Then
                    _Tooltip.SetToolTip(Me, "")
                End If
                Me.Cursor = Cursors.Default
            End If
        End Sub


    End Class
End Namespace
