Imports System.Drawing.Drawing2D

Namespace Controls
Partial Public Class XPanelList
    Inherits System.Windows.Forms.UserControl

#Region "Class level declarations"
    Private Shared ReadOnly c_LightBackColor As Color = Color.FromArgb(123, 162, 239)
    Private Shared ReadOnly c_DarkBackColor As Color = Color.FromArgb(99, 117, 222)
    Private Const c_InitialVerticalSpacing As Integer = 8
    Private Const c_HorizontalSpacing As Integer = 6
    Private Const c_VerticalSpacing As Integer = 8

    '--- kolory
    Private m_BgColorLight As Color = c_LightBackColor
    Private m_BgColorDark As Color = c_DarkBackColor

    Private m_xpanelComparer As xpanelComparer
    ''' <summary>
    ''' Keys are the Integer Tag values, so enumeration follows the order in which panels were
    ''' added.
    ''' </summary>
    Private m_ControlList As New SortedList(m_xpanelComparer)
    Private m_NextControlKey As Integer = 0
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'init drawing
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        ' Resizes still repaint, because the SizeChanged handler calls Invalidate.
        Me.SetStyle(ControlStyles.ResizeRedraw, False)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
    End Sub

#Region "Właściwości"
    <System.ComponentModel.Description("Jasny kolor tła."), _
     System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.DefaultValue(GetType(Color), "123,162,239")> _
    Public Property BackColorLight() As Color
        Get
            Return m_BgColorLight
        End Get
        Set(ByVal Value As Color)
            m_BgColorLight = Value
            Me.Invalidate()
        End Set
    End Property
    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.DefaultValue(GetType(Color), "99,117,222"), _
     System.ComponentModel.Description("Ciemny kolor tła.")> _
    Public Property BackColorDark() As Color
        Get
            Return m_BgColorDark
        End Get
        Set(ByVal Value As Color)
            m_BgColorDark = Value
            Me.Invalidate()
        End Set
    End Property
#End Region

    Private Sub xpanelList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Key numbering resumes after panels added before Load, removed ones included, so Tags
        ' stay unique.
        Me.BackColor = m_BgColorDark
        'aktualnie zajmowane miejsce
        m_NextControlKey = Math.Max(m_NextControlKey, m_ControlList.Count)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim ctl As Control, cd As IDictionaryEnumerator = m_ControlList.GetEnumerator(), CurrentTopLocation As Integer = c_InitialVerticalSpacing
        MyBase.OnPaint(e)
        ' AutoScrollPosition.Y is zero or negative, so panels move up as the content scrolls.
        If Me.VScroll Then CurrentTopLocation += Me.AutoScrollPosition.Y
        Do While cd.MoveNext
            ctl = CType(cd.Value, Control)
            ' Leaves 12 px, twice c_HorizontalSpacing, plus 18 px for a vertical scrollbar.
            ' Example: Width 200 gives 188, or 170 with the scrollbar.
            ctl.Width = Me.Width - 12 - CType(IIf(Me.VScroll, 15 + 3, 0), Integer)
            ' Each paint restacks every panel in key order with c_VerticalSpacing between them,
            ' overriding Tops set elsewhere.
            ctl.Top = CurrentTopLocation
            CurrentTopLocation += (ctl.Height + c_VerticalSpacing)
        Loop
    End Sub
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        Dim R As Rectangle, g As System.Drawing.Drawing2D.LinearGradientBrush
        R = New Rectangle(0, Me.AutoScrollPosition.Y, Me.Width, Me.Height)
        g = New System.Drawing.Drawing2D.LinearGradientBrush(Me.DisplayRectangle, m_BgColorLight, m_BgColorDark, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)

        pevent.Graphics.FillRectangle(g, Me.DisplayRectangle)
        g.Dispose()

        Dim ImgFx As ImageUtility, po As Point
        If Not Me.BackgroundImage Is Nothing Then
            ' The background image is placed 2 px in from the bottom-right corner.
            po = New Point(Me.Width - Me.BackgroundImage.Width - 2, Me.Height - Me.BackgroundImage.Height - 2)
            ImgFx = New ImageUtility(System.Reflection.Assembly.GetExecutingAssembly())
            pevent.Graphics.DrawImage(ImgFx.MakeTransparent(Me.BackgroundImage), po)
        End If
    End Sub
    Private Sub xpanelList_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        Invalidate()
    End Sub
    ''' <summary>
    ''' Matches the type itself or up to three base levels. A shorter base chain ends in Nothing,
    ''' and the exception goes to the Catch, which gives False.
    ''' </summary>
    Private Function TestType(ByVal CtlType As System.Type, ByVal CtlType1 As System.Type) As Boolean
        Try
            If CtlType Is CtlType1 Then Return True
            If CtlType.BaseType Is CtlType1 Then Return True
            If CtlType.BaseType.BaseType Is CtlType1 Then Return True
            If CtlType.BaseType.BaseType.BaseType Is CtlType1 Then Return True
        Catch
        End Try
        Return False
    End Function
    ' The control has just been added to the form's Controls 
    ' collection, so set the control's location, set the Anchor 
    ' property, and add the control to the local collection. 
    ' The event handlers are for adjusting the positions of the 
    ' other controls when a control is expanded or collapsed.
    Protected Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)
        ' Only XPanel-derived controls are positioned, hooked and tracked. Other controls stay
        ' where they were placed.
        Dim X As XPanel
        MyBase.OnControlAdded(e)

        If TestType(e.Control.GetType, GetType(XPanel)) Then
            e.Control.Left = c_HorizontalSpacing
            e.Control.Width = Me.Width - c_HorizontalSpacing * 2
            ' Computed before the list entry is added, so the new panel is not counted against
            ' itself.
            e.Control.Top = GetNextTopPosition()
            e.Control.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
            X = CType(e.Control, XPanel)
            AddHandler X.XpanelCollapsed, AddressOf ControlCollapsed
            AddHandler X.XpanelExpanded, AddressOf ControlExpanded
            AddHandler X.XpanelCollapsing, AddressOf ControlCollapsing
            AddHandler X.XpanelExpanding, AddressOf ControlExpanding
            e.Control.Tag = m_NextControlKey
            ' Tag is the list key and must not change while the panel is listed, because removal
            ' looks it up by Tag.
            m_NextControlKey += 1
            'add control to sorted list
            m_ControlList.Add(e.Control.Tag, e.Control)
        End If
    End Sub

    ' A control has been removed. Move the controls that lie 
    ' below it up, and remove the control from the local collection.
    Protected Overrides Sub OnControlRemoved(ByVal e As System.Windows.Forms.ControlEventArgs)
        Dim c As Control, i As Integer, i1 As Integer
        Dim de As IDictionaryEnumerator
        Dim xp As XPanel
        ' Each panel below moves to the old Top of the one above it, walking in key order.
        ' Example: Tops 8, 40, 90 with the first removed give 8 and 40.
        i1 = e.Control.Top : i = 0
        If TestType(e.Control.GetType, GetType(XPanel)) Then
            'Now, for all the other controls below e.Control
            de = m_ControlList.GetEnumerator()
            Do While de.MoveNext
                c = CType(de.Value, Control)
                If c.Top > i1 Then
                    i = i1 : i1 = c.Top
                    c.Top = i
                End If
            Loop
            xp = CType(e.Control, XPanel)
            RemoveHandler xp.XpanelCollapsed, AddressOf ControlCollapsed
            RemoveHandler xp.XpanelExpanded, AddressOf ControlExpanded
            RemoveHandler xp.XpanelCollapsing, AddressOf ControlCollapsing
            RemoveHandler xp.XpanelExpanding, AddressOf ControlExpanding

            m_ControlList.Remove(e.Control.Tag)
        End If
    End Sub

    Private Function GetNextTopPosition() As Integer
        Dim ctl As Control
        Dim cd As IDictionaryEnumerator
        Dim mx As Integer = c_InitialVerticalSpacing, a As Integer = 0

        cd = m_ControlList.GetEnumerator()

        ' get the lowest bottom edge of the controls in 
        ' sorted list.
        Do While cd.MoveNext
            ctl = CType(cd.Value, Control)
            a = ctl.Top + ctl.Height
            If a > mx Then
                mx = a
            End If
        Loop
        ' if the new control is not the only one
        If mx <> c_InitialVerticalSpacing Then
            ' A result still at 8 means no listed panel ends below it, so the first panel goes at
            ' 8 and later ones 8 px under the lowest bottom edge.
            mx = mx + c_InitialVerticalSpacing
        End If
        Return mx
    End Function
    ' Fixes the RGB value to be within 0-255 for an individual value.
    Private Function FixRGB(ByVal RGBValue As Integer) As Integer
        ' Example: 300 gives 255 and -5 gives 0.
        If (RGBValue >= 0 And RGBValue <= 255) Then
            Return RGBValue
        ElseIf (RGBValue < 0) Then
            Return 0
        Else
            Return 255
        End If
    End Function

    
#Region " XPanel handlers"
    ' Handles the event when a XPanel is about to expand. 
    ' It has to shift every control one location down 
    ' after the XPanel's Top position. 
    Public Sub ControlExpanding(ByVal x As XPanel, ByVal delta As Integer)
        Dim ctl As Control
        Dim cd As IDictionaryEnumerator = m_ControlList.GetEnumerator()

        Do While cd.MoveNext
            ctl = CType(cd.Value, Control)
            ' Only panels strictly below x move. x and the panels above it keep their place.
            If ctl.Top > x.Top Then ctl.Top += delta
        Loop
    End Sub

    ' Handles the event when a XPanel is about to collapse. It has 
    ' to shift every control one location up after the 
    ' XPanel's Top position.
    Public Sub ControlCollapsing(ByVal x As XPanel, ByVal delta As Integer)
        Dim ctl As Control
        Dim cd As IDictionaryEnumerator = m_ControlList.GetEnumerator()

        Do While cd.MoveNext
            ctl = CType(cd.Value, Control)
            If ctl.Top > x.Top Then ctl.Top -= delta
        Loop
    End Sub

    ' Handles the event when a xpanel has been expanded.
    Public Sub ControlExpanded(ByVal x As XPanel)
        ' The shift is the body height, ExpandedHeight minus CaptionHeight.
        ControlExpanding(x, x.ExpandedHeight - x.CaptionHeight)
    End Sub

    ' Handles the event when a xpanel has been Collapsed.
    Public Sub ControlCollapsed(ByVal x As XPanel)
        ControlCollapsing(x, x.ExpandedHeight - x.CaptionHeight)
    End Sub
#End Region

    Public Sub ExpandAll()
        ' Panels are visited in key order.
        Dim x As XPanel, e As IDictionaryEnumerator = m_ControlList.GetEnumerator()
        While e.MoveNext()
            x = CType(e.Value, XPanel)
            x.Expand()
        End While
    End Sub
    Public Sub CollapseAll()
        Dim x As XPanel, e As IDictionaryEnumerator = m_ControlList.GetEnumerator()
        While e.MoveNext()
            x = CType(e.Value, XPanel)
            x.Collapse()
        End While
    End Sub

    Private Class xpanelComparer
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
           Implements IComparer.Compare

            Dim xx As XPanel = CType(x, XPanel)
            Dim yy As XPanel = CType(y, XPanel)

            Compare = 0
            ' Orders by Top, and equal Tops compare as 0.
            If xx.Top < yy.Top Then
                Compare = -1
            End If
            If xx.Top > yy.Top Then
                Compare = 1
            End If
        End Function
    End Class
End Class
End Namespace
