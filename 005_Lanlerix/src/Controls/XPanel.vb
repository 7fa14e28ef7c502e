' Draws a collapsible panel: a rounded gradient caption with icon, text and a chevron circle,
' above a gradient body with an optional corner watermark. A left caption click, or pointer entry
' and exit when AutoExpand or AutoCollapse is set, reaches ChangeHeight, which records the
' direction in m_GroupState and either starts Timer1 or calls QuickToggle. Each tick moves Height
' by a widening step and fades the pane and child-control colors, then snaps to m_ControlHeight or
' CaptionHeight, returns to Standby and raises the finished event. New toggles start only in
' Standby, and m_ControlHeight carries the expanded height between the load, collapse and expand
' paths.
#Region "Using directives"
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D

#End Region

Namespace Controls
Public Class XPanel

    Public Sub New()

        ' This call is required by the Windows.Forms Form Designer.
        InitializeComponent()

        ' These flags make the control paint itself, double-buffered, redrawn on resize and able
        ' to take a transparent back color. Xpanel_Load sets the same flags again and replaces
        ' this BackColor with Color.Transparent.
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        SetStyle(ControlStyles.ContainerControl, True)
        BackColor = Color.FromArgb(214, 223, 247)
    End Sub

    ' REVERSIBLE TRANSITION PROPERTIES
    Const m_ImageOffsetY As Integer = 10
    ''' <summary>
    ''' Its Translucent and GreyScale results are what OnPaintBackground draws as the watermark and
    ''' DrawNormalStyleCaption draws as the caption icon.
    ''' </summary>
    Friend imgFX As New ImageEffect

    Private m_CaptionHeight As Integer = 25
    ''' <summary>
    ''' Height that an expansion returns to. It starts at m_ImageOffsetY (10), but Xpanel_Load
    ''' replaces it with Height when ExpandAtLoad is False, and ChangeHeight replaces it on every
    ''' collapse. An expansion therefore normally restores the height the panel had just before it
    ''' collapsed.
    ''' </summary>
    Private m_ControlHeight As Integer = m_ImageOffsetY

    ''' <summary>
    ''' Pixels added to or removed from Height on each timer tick. Zero means no transition has
    ''' begun, and the Standby branch of Timer1_Tick resets it to zero.
    ''' </summary>
    Private m_TransitionSizeDelta As Integer = 0
    ''' <summary>
    ''' Alpha used for fading during a transition. It is 0 before the first tick, then 10, 20 and so
    ''' on in steps of m_ImageOffsetY, and it stops at 250 because another step would pass 255.
    ''' </summary>
    Private m_TransitionAlphaChannel As Integer = 0
    ''' <summary>
    ''' Radius of the caption's rounded corners; DrawNormalStyleCaption skips every arc when it is
    ''' 0.
    ''' </summary>
    Private m_CaptionCurveRadius As Integer = 7
    Private m_MinCaptionHeight As Integer = 25
    ''' <summary>
    ''' True when the panel is at full height. It changes only when a transition finishes, so it
    ''' stays True throughout a collapse animation and False throughout an expansion.
    ''' </summary>
    Private m_Expanded As Boolean = True
    ''' <summary>
    ''' Set while the pointer is over the caption and toggling is allowed. It selects the highlight
    ''' text color, the plain icon and the lighter circle border.
    ''' </summary>
    Private m_IsCaptionHighlighted As Boolean = False
    ''' <summary>
    ''' Pane gradient and border colors. Besides the property setters, each transition rewrites
    ''' their alpha, leaving them opaque after expanding and fully transparent after collapsing,
    ''' with the RGB parts untouched.
    ''' </summary>
    Private m_PaneTopLeftColor As Color = Color.FromArgb(128, 200, 255)
    Private m_PaneBottomRightColor As Color = Color.FromArgb(214, 223, 247)
    Private m_PaneOutlineColor As Color = Color.White
    ''' <summary>
    ''' Starting timer interval in milliseconds. ChangeHeight animates only when this is above zero
    ''' and Animated is True.
    ''' </summary>
    Private m_AnimationTime As Integer = 30

    Private m_Tooltip As New ToolTip
    Private m_bCanToggle As Boolean = True
    Private m_bShowTooltips As Boolean = True
    Private m_bAnimated As Boolean = True
    Private m_AutoExpand As Boolean = False
    Private m_AutoCollapse As Boolean = False


    Private m_CaptionLeftColor As Color = Color.White

    Private m_CaptionRightColor As Color = Color.FromArgb(198, 210, 248)
    Private m_CaptionTextColor As Color = Color.FromArgb(33, 93, 198)
    Private m_CaptionTextHighlightColor As Color = Color.FromArgb(66, 142, 255)

    Private m_CaptionText As String = "Xpanel"
    Private m_CaptionFont As Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
    Private m_CaptionColor As Color = Color.FromArgb(198, 210, 248)
    Private m_HeaderImage As Image
    Private m_CaptionStyle As CaptionStyleEnum = CaptionStyleEnum.Normal


#Region "Layout Properties"

    Private m_TooltipText As String

    ''' <summary>
    ''' Current transition direction. Expand, Collapse and mouse clicks start a toggle only in
    ''' Standby, and Timer1_Tick and QuickToggle return it to Standby when the height reaches its
    ''' target.
    ''' </summary>
    Protected m_GroupState As GroupState = GroupState.Standby

    Public Enum CaptionStyleEnum
        Normal = 0
        Flat = 1
    End Enum

    Public Enum GroupState
        Expanding = 0
        Collapsing = 1
        Standby = 2
    End Enum

#End Region

    'EVENTS
#Region "Events"
    ''' <summary>
    ''' The delta argument is the number of pixels Height moved on that tick, including the last
    ''' partial step taken when the height snaps to its target.
    ''' </summary>
    Public Delegate Sub XpanelCollapsedHandler(ByVal x As XPanel)
    Public Delegate Sub XpanelCollapsingHandler(ByVal x As XPanel, ByVal delta As Integer)
    Public Delegate Sub XpanelExpandedHandler(ByVal x As XPanel)
    Public Delegate Sub XpanelExpandingHandler(ByVal x As XPanel, ByVal delta As Integer)

    Public Event XpanelCollapsing As XpanelCollapsingHandler
    Public Event XpanelCollapsed As XpanelCollapsedHandler
    Public Event XpanelExpanding As XpanelCollapsingHandler
    Public Event XpanelExpanded As XpanelExpandedHandler
#End Region

#Region "Background Image"
    ''' <summary>
    ''' Multiplier applied to both dimensions of the watermark image; 1 draws it at its own size.
    ''' </summary>
    Private _WaterMarkSize As Integer = 1
    Private _BackgroundImage As Image


    <Category("Appearance"), Description("Obraz w tle.")> _
    Public Property WaterMark() As Image
        Get
            Return _BackgroundImage
        End Get
        Set(ByVal Value As Image)
            _BackgroundImage = Value
            Invalidate()
        End Set
    End Property

    <Category("Appearance"), Description("Mnożnik wielkości obrazu w tle.")> _
    Public Property WaterMarkSize() As Integer
        Get
            Return _WaterMarkSize
        End Get
        Set(ByVal Value As Integer)
            _WaterMarkSize = Value
            Invalidate()
        End Set
    End Property
#End Region

#Region "Control Properties"
    <Category("Caption")> _
    <Description("Określa kolor zakończenia wypełnień gradientowych nagłówka.")> _
    <DefaultValue(GetType(Color), "198; 210; 248")> _
    Public Property CaptionRightColor() As Color
        Get
            Return m_CaptionRightColor
        End Get
        Set(ByVal value As Color)
            m_CaptionRightColor = value
            Invalidate()
        End Set
    End Property
    <Category("Caption")> _
    <Description("Określa kolor początku wypełnienia gradientowego nagłówka.")> _
    <DefaultValue(GetType(Color), "255;255;255")> _
    Public Property CaptionLeftColor() As Color
        Get
            Return m_CaptionLeftColor
        End Get
        Set(ByVal value As Color)
            m_CaptionLeftColor = value
            Invalidate()
        End Set
    End Property

    <Category("Caption")> _
    <Description("Wysokość nagłówka.")> _
    <DefaultValue(25)> _
    Public Property CaptionHeight() As Integer
        Get
            Return m_CaptionHeight
        End Get
        Set(ByVal value As Integer)
            ' The offset is computed from the old height before the field is replaced. Raising the
            ' caption from 25 to 35 moves every child control down by 10 pixels, so they stay
            ' below the caption.
            RepositionChildControls(value - m_CaptionHeight)
            m_CaptionHeight = value
            Invalidate()
        End Set
    End Property

    <Localizable(True)> _
    <Description("Tekst nagłówka.")> _
    <Category("Caption")> _
    <DefaultValue("")> _
    Public Property CaptionText() As String
        Get
            Return m_CaptionText
        End Get
        Set(ByVal value As String)
            m_CaptionText = value
            Invalidate()
        End Set
    End Property


    <Category("Appearance")> _
    <Description("Kolor ramki panelu.")> _
    <DefaultValue(GetType(Color), "255, 255, 255")> _
    Public Property PaneOutlineColor() As Color
        Get
            Return m_PaneOutlineColor
        End Get
        Set(ByVal value As Color)
            m_PaneOutlineColor = value
            Invalidate()
        End Set
    End Property
    <Category("Appearance"), _
    Description("Górny lewy kolor gradientu dla panelu."), _
     DefaultValue(GetType(Color), "128, 200, 255")> _
    Public Property PaneTopLeftColor() As Color
        Get
            Return m_PaneTopLeftColor
        End Get
        Set(ByVal value As Color)
            m_PaneTopLeftColor = value
            Invalidate()
        End Set
    End Property
    <Category("Appearance"), _
    Description("Dolny prawy kolor gradientu dla panelu."), _
     DefaultValue(GetType(Color), "214, 223, 247")> _
    Public Property PaneBottomRightColor() As Color
        Get
            Return m_PaneBottomRightColor
        End Get
        Set(ByVal value As Color)
            m_PaneBottomRightColor = value
            Invalidate()
        End Set
    End Property

    <Category("Caption")> _
    <Description("Kolor tekstu nagłówka.")> _
    <DefaultValue(GetType(Color), "33,93,198")> _
    Public Property CaptionTextColor() As Color
        Get
            Return m_CaptionTextColor
        End Get
        Set(ByVal value As Color)
            m_CaptionTextColor = value
            Invalidate()
        End Set
    End Property
    <Category("Caption")> _
    <Description("Kolor tekstu nagłówka w czasie najazdu myszką.")> _
    <DefaultValue(GetType(Color), "66, 142, 255")> _
    Public Property CaptionTextHighlightColor() As Color
        Get
            Return m_CaptionTextHighlightColor
        End Get
        Set(ByVal value As Color)
            m_CaptionTextHighlightColor = value
            Invalidate()
        End Set
    End Property

    <Category("Caption")> _
    <Description("Ikona wyświetlana w nagłówku.")> _
    <DefaultValue(GetType(Image), "Nothing")> _
    Public Property Image() As Image
        Get
            Return m_HeaderImage
        End Get
        Set(ByVal value As Image)
            ' Assigning Nothing over Nothing is the only case that skips the repaint; any other
            ' value, including the same image, invalidates.
            If m_HeaderImage Is Nothing And value Is Nothing Then
                Exit Property
            End If
            m_HeaderImage = value
            Me.Invalidate()
        End Set
    End Property

    <Category("Caption")> _
    <Description("Czcionka nagłówka.")> _
    Public Property CaptionFont() As Font
        Get
            Return m_CaptionFont
        End Get
        Set(ByVal value As Font)
            m_CaptionFont = value
            Invalidate()
        End Set
    End Property

    <Category("Behavior")> _
    <Description("Czy użytkownik może rozwijać/zwijać panel.")> _
    Public Property CanToggle() As Boolean
        Get
            Return m_bCanToggle
        End Get
        Set(ByVal value As Boolean)
            m_bCanToggle = value
            Invalidate()
        End Set
    End Property


    ''' <summary>
    ''' Read only in Xpanel_Load, so changing it afterwards does not change the current state.
    ''' </summary>
    Private _ExpandAtStart As Boolean = True
    <Category("Behavior")> _
    <Description("Początkowy stan panelu.")> _
    Public Property ExpandAtLoad() As Boolean
        Get
            Return _ExpandAtStart
        End Get
        Set(ByVal Value As Boolean)
            _ExpandAtStart = Value
        End Set
    End Property

    <Category("Caption")> _
    <Description("Caption Style.")> _
    <DefaultValue(GetType(CaptionStyleEnum), "CaptionStyleEnum.Normal")> _
    Public Property CaptionStyle() As CaptionStyleEnum
        Get
            Return m_CaptionStyle
        End Get
        Set(ByVal value As CaptionStyleEnum)
            m_CaptionStyle = value
            Invalidate()
        End Set
    End Property
    <Category("Behavior")> _
    <Description("Animacja zwijania/rozwijania.")> _
    <DefaultValue(GetType(Boolean), "True")> _
    Public Property Animated() As Boolean
        Get
            Return m_bAnimated
        End Get
        Set(ByVal value As Boolean)
            m_bAnimated = value
        End Set
    End Property
    <Category("Behavior")> _
    <Description("Automatyczne rozwijanie.")> _
    <DefaultValue(GetType(Boolean), "False")> _
    Public Property AutoExpand() As Boolean
        Get
            Return m_AutoExpand
        End Get
        Set(ByVal value As Boolean)
            m_AutoExpand = value
        End Set
    End Property
    <Category("Behavior")> _
    <Description("Automatyczne zwijanie.")> _
    <DefaultValue(GetType(Boolean), "False")> _
    Public Property AutoCollapse() As Boolean
        Get
            Return m_AutoCollapse
        End Get
        Set(ByVal value As Boolean)
            m_AutoCollapse = value
        End Set
    End Property

    <Category("Behavior")> _
    <Description("Show tooltips.")> _
    Public Property ShowTooltips() As Boolean
        Get
            Return m_bShowTooltips
        End Get
        Set(ByVal value As Boolean)
            m_bShowTooltips = value
            ' Switching tooltips off deactivates the tooltip, but switching them back on
            ' reactivates nothing here. OnMouseMove activates it when the pointer is over the
            ' caption.
            If Not m_bShowTooltips Then
                m_Tooltip.Active = False
            End If
        End Set
    End Property
    <Category("Behavior")> _
     <Description("Tooltip Text")> _
     Public Property TooltipText() As String
        Get
            Return m_TooltipText
        End Get
        Set(ByVal value As String)
            m_TooltipText = value
        End Set
    End Property
    <DesignOnly(True)> _
      <Browsable(False)> _
      <Description("Height of the control when expanded")> _
    Public Property ExpandedHeight() As Integer
        Get
            ' This is the same field the transitions use as the expanded height, so a value set
            ' here is overwritten by Height on the next collapse.
            Return m_ControlHeight
        End Get
        Set(ByVal value As Integer)
            m_ControlHeight = value
        End Set
    End Property

    Public ReadOnly Property IsExpanded() As Boolean
        Get
            Return m_Expanded
        End Get
    End Property

#End Region

#Region "Control Initialization/Setup"

    Private Sub Xpanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.ContainerControl, True)
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        ' Reserving the caption height as top padding makes docked children start below the
        ' caption.
        DockPadding.Top = m_CaptionHeight
        BackColor = Color.Transparent
        ' A panel that should start collapsed keeps its designed height as the expanded height. It
        ' then shrinks to the caption at once, without animation or events.
        If Not _ExpandAtStart Then
            m_ControlHeight = Height
            Height = m_CaptionHeight
            m_Expanded = False

        End If

        ' TOOLTIP SETUP
        m_Tooltip.AutoPopDelay = 2000
        m_Tooltip.InitialDelay = 500
        m_Tooltip.ReshowDelay = 300
        ' The tooltip is attached with the current TooltipText but left inactive. OnMouseMove
        ' turns it on only while the pointer is over the caption.
        If m_bShowTooltips Then
            m_Tooltip.SetToolTip(Me, m_TooltipText)
            m_Tooltip.Active = False
        End If
    End Sub

#End Region

#Region "Painting/Background Painting"

    ''' <summary>
    ''' Only the caption is drawn here. The pane body, its gradient and the watermark come from
    ''' OnPaintBackground, which runs first.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        ' DETERMINE CAPTION TEXT COLOR
        Dim capcolor As New Color
        ' For example, an enabled panel under the pointer uses CaptionTextHighlightColor, while a
        ' disabled panel uses the system gray text color whether highlighted or not.
        If Enabled Then
            If m_IsCaptionHighlighted Then
                capcolor = m_CaptionTextHighlightColor
            Else
                capcolor = m_CaptionTextColor
            End If
        Else
            capcolor = SystemColors.GrayText

        End If

        'PAINT NOMRAL CAPTION AREA
        If m_CaptionHeight > 0 Then
            DrawNormalStyleCaption(e.Graphics, capcolor)
        End If

    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)

        MyBase.OnPaintBackground(pevent)
        'DRAW THE GRADIENT BODY
        If Height > CaptionHeight Then
            ' The body starts at the caption's lower edge and is filled diagonally from
            ' PaneTopLeftColor to PaneBottomRightColor, so there is nothing to fill at caption
            ' height. Because the transitions animate the alpha of these colors, the body fades in
            ' and out with the panel's height.
            Dim rec As New Rectangle(0, CaptionHeight, Width, Height - CaptionHeight)
            Dim br As New LinearGradientBrush(rec, m_PaneTopLeftColor, m_PaneBottomRightColor, LinearGradientMode.ForwardDiagonal)
            pevent.Graphics.SmoothingMode = SmoothingMode.AntiAlias

            pevent.Graphics.FillRectangle(br, rec)
            br.Dispose()

            ' Drawn only when m_Expanded is True, so the watermark is absent during an expansion
            ' and present during a collapse. For example, a 32 by 32 image with WaterMarkSize 2 in
            ' a 200 by 150 panel fills a 64 by 64 box at (134, 84), 2 pixels in from the right and
            ' bottom edges.
            If _BackgroundImage IsNot Nothing And m_Expanded Then
                Dim imgX, imgY As Integer

                'Draw the control's background image
                imgX = (_BackgroundImage.Width * _WaterMarkSize)
                imgY = (_BackgroundImage.Height * _WaterMarkSize)
                Dim rImage As New Rectangle((Me.Width - imgX) - 2, (Me.Height - imgY) - 2, imgX, imgY)
                pevent.Graphics.DrawImage(imgFX.Translucent(_BackgroundImage, 0.2F), rImage)
            End If


        End If
    End Sub


#End Region

#Region "Mouse Events"

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        ' The caption zone is every Y from the top through CaptionHeight inclusive, the same test
        ' OnMouseDown uses. The highlight is turned on only when toggling is allowed, but the
        ' tooltip activates either way.
        If e.Y <= CaptionHeight Then
            If m_bCanToggle Then
                Cursor.Current = Cursors.Hand ' SET CURSOR
                m_IsCaptionHighlighted = True
            Else
                Cursor.Current = Cursors.Default
            End If

            ' HANDLE TOOLTIPS
            If m_bShowTooltips Then
                m_Tooltip.Active = True
            End If
        Else
            Cursor.Current = Cursors.Default
            m_IsCaptionHighlighted = False
            m_Tooltip.Active = False
        End If

        ' Repaints on every mouse move, so the caption text color, icon and circle border follow
        ' the highlight flag.
        Invalidate()
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' Or evaluates every part, but each part can only reject the click. Right clicks, clicks
        ' below the caption, clicks during a running transition and clicks on a panel with
        ' CanToggle off all do nothing.
        If e.Button <> MouseButtons.Left Or e.Y > CaptionHeight _
            Or m_GroupState <> GroupState.Standby Or Not m_bCanToggle Then
            Exit Sub
        End If
        ChangeHeight()
    End Sub
    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        ' Expanding on pointer entry needs both AutoExpand and CanToggle, and Expand then also
        ' requires Standby.
        If m_AutoExpand And m_bCanToggle And Not m_Expanded Then
            Expand()
        End If
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        ' The highlight is cleared only when it was set, so leaving the panel from the body area
        ' does not trigger a repaint.
        If m_IsCaptionHighlighted Then
            m_IsCaptionHighlighted = False
            Cursor.Current = Cursors.Default
            Invalidate()
        End If
        If m_AutoCollapse And m_bCanToggle And m_Expanded Then
            Collapse()
        End If
    End Sub
    ''' <summary>
    ''' Expand and Collapse do nothing when the panel is already in the requested state or a
    ''' transition is running, so callers may invoke them repeatedly.
    ''' </summary>
    Public Sub Expand()
        If Not m_Expanded And m_GroupState = GroupState.Standby Then
            ChangeHeight()
        End If
    End Sub
    Public Sub Collapse()
        If m_Expanded And m_GroupState = GroupState.Standby Then
            ChangeHeight()
        End If
    End Sub
    Private Sub ChangeHeight()
        If m_Expanded Then
            m_ControlHeight = Height ' STORE CURRENT HEIGHT IN CASE OF USER RESIZE
            ' The direction is recorded before any fading starts, because SetControlsOpacity reads
            ' it to decide whether to fade out or in.
            m_GroupState = GroupState.Collapsing
        Else
            m_GroupState = GroupState.Expanding
        End If
        ' With animation off, QuickToggle finishes the change inside this call, raising
        ' XpanelExpanded or XpanelCollapsed before ChangeHeight returns. With animation on, the
        ' timer does the work tick by tick.
        If m_bAnimated And m_AnimationTime > 0 Then
            ' USE ANIMATION TIMER
            Timer1.Interval = m_AnimationTime
            Timer1.Enabled = True
        Else
            QuickToggle()
        End If
    End Sub
#End Region

#Region "Expand/Contract Transition"

    ''' <summary>
    ''' Disabling the timer on entry keeps ticks from overlapping while this handler resizes and
    ''' repaints; both transition branches re-enable it on exit.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False

        ' The step starts at 1 pixel. With the default 30 ms the threshold below is 30 / 5 = 6, so
        ' the interval goes 30, 24, 18, 12, 6 over the first four ticks while the step stays 1.
        ' From the fifth tick the interval stays at 6 and the step grows by 2 each tick: 3, 5, 7
        ' and so on.
        If m_TransitionSizeDelta = 0 Then
            m_TransitionSizeDelta = 1
        End If

        ' FIRST FIVE TICKS SPEED UP ANIM.
        If Timer1.Interval > (m_AnimationTime / 5) Then
            Timer1.Interval -= (m_AnimationTime / 5)
        Else
            'NORMAL FRAME
            m_TransitionSizeDelta += 2
        End If

        ' INCREMENT ALPHA CHANNEL
        If m_TransitionAlphaChannel = 0 Then
            m_TransitionAlphaChannel = m_ImageOffsetY
        Else
            If m_TransitionAlphaChannel + (m_ImageOffsetY) < 255 Then
                m_TransitionAlphaChannel += (m_ImageOffsetY)
            End If
        End If

        If m_GroupState = GroupState.Expanding Then                     ' EXPANDING
            ' For example, at Height 100 aiming for 150 with a step of 7, the panel grows to 107.
            ' Once Height plus the step would reach or pass the target, the else branch snaps to
            ' the target instead of overshooting.
            If Height + m_TransitionSizeDelta < m_ControlHeight Then
                ' IN TRANSIT
                SetControlsOpacity(m_TransitionAlphaChannel)
                ' Body colors take the rising alpha directly, so the pane fades from nearly
                ' transparent to nearly opaque while the panel grows.
                m_PaneBottomRightColor = Color.FromArgb(m_TransitionAlphaChannel, m_PaneBottomRightColor)
                m_PaneTopLeftColor = Color.FromArgb(m_TransitionAlphaChannel, m_PaneTopLeftColor)
                m_PaneOutlineColor = Color.FromArgb(m_TransitionAlphaChannel, m_PaneOutlineColor)
                Height += m_TransitionSizeDelta
                SetControlsVisible()

            Else
                ' EXPANDED

                SetControlsOpacity(255)
                m_PaneBottomRightColor = Color.FromArgb(255, m_PaneBottomRightColor)
                m_PaneTopLeftColor = Color.FromArgb(255, m_PaneTopLeftColor)
                m_PaneOutlineColor = Color.FromArgb(255, m_PaneOutlineColor)

                m_TransitionAlphaChannel = 0
                ' The final delta is the remaining gap, so the last XpanelExpanding reports the
                ' pixels actually moved. That event is raised after XpanelExpanded.
                m_TransitionSizeDelta = m_ControlHeight - Height
                Height = m_ControlHeight
                m_Expanded = True
                m_GroupState = GroupState.Standby
                SetControlsVisible()
                RaiseEvent XpanelExpanded(Me)
            End If
            RaiseEvent XpanelExpanding(Me, m_TransitionSizeDelta)

            Invalidate()
            ' The timer is re-enabled even after a transition finishes. The next tick finds
            ' Standby, disables the timer and resets the step to zero.
            Timer1.Enabled = True                                   ' CONTINUE TRANSITION
            Exit Sub
        End If


        If m_GroupState = GroupState.Collapsing Then                    ' COLLAPSING
            ' This mirrors the expanding test: the panel shrinks while the result stays above the
            ' caption, and otherwise snaps to CaptionHeight.
            If Height - m_TransitionSizeDelta > CaptionHeight Then
                ' IN TRANSIT
                SetControlsOpacity(m_TransitionAlphaChannel)  'reduce opacity
                Height -= m_TransitionSizeDelta
                ' Collapsing uses 255 minus the alpha, so the body fades out: 245 on the first
                ' tick, 235 on the next, down to 5.
                m_PaneBottomRightColor = Color.FromArgb(255 - m_TransitionAlphaChannel, m_PaneBottomRightColor)
                m_PaneTopLeftColor = Color.FromArgb(255 - m_TransitionAlphaChannel, m_PaneTopLeftColor)
                m_PaneOutlineColor = Color.FromArgb(255 - m_TransitionAlphaChannel, m_PaneOutlineColor)
                SetControlsVisible()

            Else
                ' COLAPSED
                m_TransitionAlphaChannel = 0
                SetControlsOpacity(0)
                m_PaneBottomRightColor = Color.FromArgb(0, m_PaneBottomRightColor)
                m_PaneTopLeftColor = Color.FromArgb(0, m_PaneTopLeftColor)
                m_PaneOutlineColor = Color.FromArgb(0, m_PaneOutlineColor)

                ' The remaining gap is reported as a positive number: collapsing from Height 40 to
                ' a 25-pixel caption reports 15.
                m_TransitionSizeDelta = (CaptionHeight - Height) * -1
                Height = CaptionHeight
                m_Expanded = False
                m_GroupState = GroupState.Standby
                SetControlsVisible()
                RaiseEvent XpanelCollapsed(Me)
            End If
            RaiseEvent XpanelCollapsing(Me, m_TransitionSizeDelta)

            Invalidate()
            Timer1.Enabled = True                                   ' CONTINUE TRANSITION

            Exit Sub
        End If

        ' NOT TRANSITING
        If m_GroupState = GroupState.Standby Then
            ' Reached on the tick after a transition completes, since both transition branches
            ' exit above. The step resets here so the next transition starts again at 1 pixel.
            Timer1.Enabled = False
            m_TransitionSizeDelta = 0
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' During a collapse, each child's fore color and its non-transparent back color get alpha 255
    ''' minus opacity; during an expansion they get alpha opacity; in Standby nothing changes. The
    ''' type check uses Is, so only controls whose exact type is TextBox are skipped, not
    ''' subclasses.
    ''' </summary>
    Private Sub SetControlsOpacity(ByVal opacity As Integer)
        For Each ctrl As Control In Controls
            ' The empty Catch moves on to the next control when a setter throws, for example when
            ' a control without transparent back color support is given a non-opaque BackColor.
            ' That control's ForeColor is then left unchanged.
            Try
                If ctrl.GetType() Is GetType(System.Windows.Forms.TextBox) Then
                    Continue For
                End If
                If m_GroupState = GroupState.Collapsing Then
                    ' ToArgb compares the full ARGB value, so only back colors equal in value to
                    ' Color.Transparent are left alone.
                    If ctrl.BackColor.ToArgb() <> Color.Transparent.ToArgb() Then
                        ctrl.BackColor = Color.FromArgb(255 - opacity, ctrl.BackColor)
                    End If
                    ctrl.ForeColor = Color.FromArgb(255 - opacity, ctrl.ForeColor)
                ElseIf m_GroupState = GroupState.Expanding Then
                    If ctrl.BackColor.ToArgb() <> Color.Transparent.ToArgb() Then
                        ctrl.BackColor = Color.FromArgb(opacity, ctrl.BackColor)
                    End If
                    ctrl.ForeColor = Color.FromArgb(opacity, ctrl.ForeColor)
                End If
            Catch
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Visibility depends only on each child's Top compared with CaptionHeight, not on the current
    ''' Height. Children that start inside the caption band are hidden, and all others are shown
    ''' even when a collapsed panel clips them.
    ''' </summary>
    Private Sub SetControlsVisible()
        For Each ctrl As Control In Controls
            If ctrl.Top < CaptionHeight Then
                ctrl.Visible = False
            Else
                ctrl.Visible = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Performs the same end-of-transition steps as the final timer tick, but without the timer and
    ''' without an XpanelExpanding or XpanelCollapsing event. It relies on ChangeHeight having set
    ''' m_GroupState; called in Standby, it only repaints.
    ''' </summary>
    Private Sub QuickToggle()
        If m_GroupState = GroupState.Expanding Then
            SetControlsOpacity(255)
            m_PaneBottomRightColor = Color.FromArgb(255, m_PaneBottomRightColor)
            m_PaneTopLeftColor = Color.FromArgb(255, m_PaneTopLeftColor)
            m_PaneOutlineColor = Color.FromArgb(255, m_PaneOutlineColor)

            m_TransitionAlphaChannel = 0
            Height = m_ControlHeight
            m_Expanded = True
            m_GroupState = GroupState.Standby
            SetControlsVisible()
            RaiseEvent XpanelExpanded(Me)
        ElseIf m_GroupState = GroupState.Collapsing Then
            m_TransitionAlphaChannel = 0
            SetControlsOpacity(0)
            m_PaneBottomRightColor = Color.FromArgb(0, m_PaneBottomRightColor)
            m_PaneTopLeftColor = Color.FromArgb(0, m_PaneTopLeftColor)
            m_PaneOutlineColor = Color.FromArgb(0, m_PaneOutlineColor)
            Height = CaptionHeight

            m_Expanded = False
            m_GroupState = GroupState.Standby
            SetControlsVisible()
            RaiseEvent XpanelCollapsed(Me)
        End If
        Invalidate()
    End Sub
#End Region

    ''' <summary>
    ''' Moves every direct child by the same offset, which is negative when the caption shrinks; a
    ''' zero offset returns at once.
    ''' </summary>
    Private Sub RepositionChildControls(ByVal Offset As Integer)
        If Offset = 0 Then Exit Sub
        Dim ctrl As Control
        For Each ctrl In Controls
            With ctrl
                .Top += Offset
            End With
        Next
    End Sub

#Region "Drawing Sub Routines"

    ''' <summary>
    ''' The caption shape is a closed GraphicsPath built from a top edge between the rounded top
    ''' corners. Below that it has square bottom corners at CaptionHeight while the panel is
    ''' expanded or animating, and rounded bottom corners once it rests collapsed, so a collapsed
    ''' panel appears as a rounded bar.
    ''' </summary>
    Private Sub DrawNormalStyleCaption(ByVal g As Graphics, ByVal capcolor As Color)
        ' DRAW THE CAPTION AREA
        Dim recCap As New Rectangle(0, 0, Me.Width, CaptionHeight)
        Dim path As New GraphicsPath
        Dim intBorderOffsetY As Integer = 0

        path.AddLine(m_CaptionCurveRadius, intBorderOffsetY, Me.Width - (m_CaptionCurveRadius * 2), intBorderOffsetY)
        If m_CaptionCurveRadius > 0 Then
            path.AddArc(Me.Width - (m_CaptionCurveRadius * 2) - 1, intBorderOffsetY, m_CaptionCurveRadius * 2, m_CaptionCurveRadius * 2, 270, 90)
        End If
        ' The resting-collapsed case is Standby together with not expanded. In that state
        ' Me.Height equals CaptionHeight, so the bottom arcs placed from Me.Height close the bar
        ' at the caption's lower edge.
        If Not (m_GroupState = GroupState.Standby And Not m_Expanded) Then
            path.AddLine(Me.Width, m_CaptionCurveRadius - intBorderOffsetY, Me.Width, CaptionHeight)
            path.AddLine(Me.Width, CaptionHeight, 0, CaptionHeight)
            path.AddLine(0, CaptionHeight, 0, m_CaptionCurveRadius - intBorderOffsetY)
        Else
            path.AddLine(Me.Width, m_CaptionCurveRadius - intBorderOffsetY, Me.Width, CaptionHeight - m_CaptionCurveRadius)
            If m_CaptionCurveRadius > 0 Then
                path.AddArc(Me.Width - (2 * m_CaptionCurveRadius) - 1, Me.Height - (2 * m_CaptionCurveRadius) - 1, m_CaptionCurveRadius * 2, m_CaptionCurveRadius * 2, 0, 90)
            End If
            path.AddLine(Me.Width - m_CaptionCurveRadius, CaptionHeight, m_CaptionCurveRadius, CaptionHeight)
            If m_CaptionCurveRadius > 0 Then
                path.AddArc(0, Me.Height - (2 * m_CaptionCurveRadius) - 1, m_CaptionCurveRadius * 2, m_CaptionCurveRadius * 2, 90, 90)
            End If
            path.AddLine(0, CaptionHeight - m_CaptionCurveRadius, 0, m_CaptionCurveRadius)
        End If
        If m_CaptionCurveRadius > 0 Then
            path.AddArc(0, intBorderOffsetY, m_CaptionCurveRadius * 2, m_CaptionCurveRadius * 2, 180, 90)
        End If
        ' The horizontal gradient spans the whole caption rectangle, from CaptionLeftColor at the
        ' left edge to CaptionRightColor at the right.
        Dim br As New LinearGradientBrush(recCap, m_CaptionLeftColor, m_CaptionRightColor, LinearGradientMode.Horizontal)
        g.FillPath(br, path)

        ' PAINT THE BORDER
        If Me.Height > m_CaptionHeight Then
            ' The left, right and bottom borders use the pane outline color, whose alpha the
            ' transitions animate, and they are skipped at caption height.
            g.DrawLine(New Pen(m_PaneOutlineColor), 1, CaptionHeight, 0, Height)
            g.DrawLine(New Pen(m_PaneOutlineColor), Width - 1, CaptionHeight, Width - 1, Height)
            g.DrawLine(New Pen(m_PaneOutlineColor), 1, Height - 1, Width - 1, Height - 1)
        End If

        ' DRAW THE CAPTION HEADER TEXT

        Dim spacer As Integer = 4
        Dim spaceOffset As Integer = 8
        Dim imgOffset As Integer = 0
        Dim u As Integer = 1
        Dim rAllign As Integer
        ' An icon shifts the text right by its width plus 8: a 16-pixel icon puts the text at 8 +
        ' 24 = 32 instead of 8. The icon is drawn at (8, 4) through imgFX.GreyScale when disabled,
        ' unchanged when highlighted, and through imgFX.Translucent otherwise.
        If Image IsNot Nothing Then
            imgOffset = imgOffset + Image.Width + spaceOffset
            Dim rBounds As RectangleF = Image.GetBounds(u)
            Dim rImage As New Rectangle(spaceOffset, spacer, Image.Width, Image.Height)
            If Not Enabled Then
                g.DrawImage(imgFX.GreyScale(Image, 0.33333F), spaceOffset, spacer)
            ElseIf m_IsCaptionHighlighted Then
                g.DrawImage(Image, spaceOffset, spacer)
            Else
                g.DrawImage(imgFX.Translucent(Image, 0.8F), spaceOffset, spacer)
            End If
        End If

        ' rAllign stays 0 when the panel can toggle but is disabled, so the text width then
        ' reserves no room for the circle.
        If m_bCanToggle And Enabled Then
            rAllign = DrawChevronArrowsInCircle(g, intBorderOffsetY)
        End If
        Dim SizeText As SizeF = g.MeasureString(CaptionText, m_CaptionFont)
        Dim sizeRect As Size = SizeText.ToSize()
        Dim offsettext As Single = spaceOffset + imgOffset
        ' Vertically centers one line of text within the caption height minus 2: a 25-pixel
        ' caption and 13-pixel text give Y = (23 - 13) / 2 = 5.
        Dim YY As Single = CSng(((CaptionHeight + intBorderOffsetY - 2) - sizeRect.Height) / 2)
        Dim WW As Single
        ' With width 200, no icon and the 16-pixel circle, the text box is 200 - 8 - 7 - 16 = 169
        ' wide; without toggling it is 200 - 8 - 2 = 190. Longer text is cut with an ellipsis to
        ' fit.
        If m_bCanToggle Then
            WW = Width - offsettext - 7 - rAllign
        Else

            WW = (Width - offsettext) - 2
        End If
        Dim HH As Single = sizeRect.Height
        Dim layoutRectangle As New RectangleF(offsettext, YY, WW, HH)
        Dim drawFormat As New StringFormat
        drawFormat.Trimming = StringTrimming.EllipsisCharacter
        If Enabled Then
            g.DrawString(CaptionText, m_CaptionFont, New SolidBrush(capcolor), layoutRectangle, drawFormat)
        Else
            g.DrawString(CaptionText, m_CaptionFont, New SolidBrush(Color.Gray), layoutRectangle, drawFormat)
        End If
    End Sub


    ''' <summary>
    ''' The offset is a quarter of the circle width, 4 for the 16-pixel circle. An expanded panel
    ''' shows two upward chevrons 4 and 8 pixels below the circle top, and a collapsed one shows two
    ''' downward chevrons at 8 and 12. Each chevron is 8 pixels wide and starts 4 pixels from the
    ''' left, so the pair is centered horizontally.
    ''' </summary>
    Private Sub DrawChevronsAIC(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal offset As Integer)
        If m_Expanded Then
            DrawChevronAIC(g, x + offset, y + (1 * offset), -1)
            DrawChevronAIC(g, x + offset, y + (2 * offset), -1)
        Else
            DrawChevronAIC(g, x + offset, y + (2 * offset), 1)
            DrawChevronAIC(g, x + offset, y + (3 * offset), 1)
        End If
    End Sub

    ''' <summary>
    ''' One chevron 8 px wide and 4 px high with its top at y: pointing up for direction -1, down for 1.
    ''' </summary>
    Private Sub DrawChevronAIC(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal direction As Integer)
        ' Any direction that is not negative, zero included, draws the chevron pointing downward.
        Dim tip As Integer = If(direction < 0, y, y + 4)
        Dim ends As Integer = If(direction < 0, y + 4, y)
        Using pen As New Pen(Color.RoyalBlue, 2)
            g.DrawLines(pen, New Point() {New Point(x, ends), New Point(x + 4, tip), New Point(x + 8, ends)})
        End Using
    End Sub

    ''' <summary>
    ''' Returns the circle's 16-pixel width so the caption text can be shortened to leave room for
    ''' it. The circle sits 7 pixels from the right edge and is centered vertically with CInt, which
    ''' rounds halves to even: a 25-pixel caption gives (25 - 16) / 2 = 4.5, rounded to 4.
    ''' </summary>
    Private Function DrawChevronArrowsInCircle(ByVal g As Graphics, ByVal OffsetY As Integer) As Integer

        'DRAW WHITE CIRCLE WITH BLUE BORDER
        Dim sizO As Integer = 16
        Dim RecLoc As New Point(Me.Width - sizO - 7, CInt((CaptionHeight - sizO) / 2))
        Dim sizR As New Size(sizO, sizO)
        Dim rec As New Rectangle(RecLoc, sizR)

        Dim borderc As Color
        Dim inborderCir As Color
        If Not m_IsCaptionHighlighted Then

            borderc = Color.RoyalBlue
            inborderCir = Color.CornflowerBlue
        Else
            borderc = Color.CornflowerBlue
            inborderCir = Color.CornflowerBlue

        End If
        ' Draws a white disc with a RoyalBlue ring normally, or a CornflowerBlue ring when
        ' highlighted, before the chevrons are added.
        g.FillEllipse(Brushes.White, rec)
        g.DrawEllipse(New Pen(borderc), rec)

        ' DRAW CHEVRONS
        DrawChevronsAIC(g, rec.X, rec.Y, rec.Width / 4)

        ' DRAW SECONDARY WHITE CIRCLE / BORDER IF HIGHLIGHTED
        rec.X -= 1
        rec.Y -= 1
        rec.Width += 2
        rec.Height += 2
        ' This second CornflowerBlue ring uses the rectangle grown by one pixel on every side, so
        ' it surrounds the first ring in both states.
        g.DrawEllipse(New Pen(inborderCir), rec)

        Return sizO
    End Function

#End Region

End Class
End Namespace
