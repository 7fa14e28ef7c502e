' Small replacement for the Crownwood.Magic menu library, which no package registry serves: only the
' members that Lanlerix uses, built on Windows Forms' own MenuStrip and ContextMenuStrip.
Imports System.Collections.ObjectModel

Namespace Crownwood.Magic.Common
    Public Enum VisualStyle
        IDE
        Plain
    End Enum
End Namespace

Namespace Crownwood.Magic.Menus
    Public Enum Animation
        System
        Yes
        No
    End Enum

    ''' <summary>
    ''' One menu entry; the text "-" makes a separator. Click is raised with the command as sender.
    ''' </summary>
    Public Class MenuCommand
        Public Event Click As EventHandler

        Public Property Text As String
        Public Property ImageList As ImageList
        Public Property ImageIndex As Integer = -1
        Public Property Tag As Object
        Public Property Checked As Boolean
        Public ReadOnly Property MenuCommands As New MenuCommandCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String)
            Me.Text = text
        End Sub

        Public Sub New(ByVal text As String, ByVal clickHandler As EventHandler)
            Me.Text = text
            AddHandler Click, clickHandler
        End Sub

        Public Sub PerformClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        Friend Function ToItem() As ToolStripItem
            If Text = "-" Then Return New ToolStripSeparator
            Dim item As New ToolStripMenuItem(Text) With {.Checked = Checked}
            If ImageList IsNot Nothing AndAlso ImageIndex >= 0 AndAlso ImageIndex < ImageList.Images.Count Then
                item.Image = ImageList.Images(ImageIndex)
            End If
            If MenuCommands.Count > 0 Then
                item.DropDownItems.AddRange(MenuCommands.ToItems())
            Else
                AddHandler item.Click, Sub() PerformClick()
            End If
            Return item
        End Function
    End Class

    ''' <summary>
    ''' Raises Changed when a command is added here or anywhere below.
    ''' </summary>
    Public Class MenuCommandCollection
        Inherits Collection(Of MenuCommand)

        Friend Event Changed()

        Public Shadows Function Add(ByVal command As MenuCommand) As MenuCommand
            MyBase.Add(command)
            Return command
        End Function

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As MenuCommand)
            MyBase.InsertItem(index, item)
            AddHandler item.MenuCommands.Changed, AddressOf OnChanged
            OnChanged()
        End Sub

        Private Sub OnChanged()
            RaiseEvent Changed()
        End Sub

        Friend Function ToItems() As ToolStripItem()
            Dim items As New List(Of ToolStripItem)
            For Each command As MenuCommand In Me
                items.Add(command.ToItem())
            Next
            Return items.ToArray()
        End Function
    End Class

    Public Class PopupMenu
        Public Property Style As Crownwood.Magic.Common.VisualStyle
        Public Property AnimateStyle As Animation
        Public Property Font As Font
        Public ReadOnly Property MenuCommands As New MenuCommandCollection

        ''' <summary>
        ''' Shows the menu at a screen point; the chosen command raises its Click.
        ''' </summary>
        Public Sub TrackPopup(ByVal screenPosition As Point)
            Dim strip As New ContextMenuStrip
            If Font IsNot Nothing Then strip.Font = Font
            strip.Items.AddRange(MenuCommands.ToItems())
            strip.Show(screenPosition)
        End Sub
    End Class

    ''' <summary>
    ''' A menu bar: a MenuStrip kept in step with its MenuCommands.
    ''' </summary>
    Public Class MenuControl
        Inherits MenuStrip

        Public Property Style As Crownwood.Magic.Common.VisualStyle
        Public Property AnimateStyle As Animation
        Public ReadOnly Property MenuCommands As New MenuCommandCollection

        Public Sub New()
            AddHandler MenuCommands.Changed, AddressOf Rebuild
        End Sub

        Public Sub ResetColors()
            ResetBackColor()
            ResetForeColor()
        End Sub

        Private Sub Rebuild()
            Items.Clear()
            Items.AddRange(MenuCommands.ToItems())
        End Sub
    End Class
End Namespace
