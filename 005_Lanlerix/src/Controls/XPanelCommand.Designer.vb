Option Strict Off
Option Explicit On 
Namespace Controls
Partial Public Class XPanelCommand
    Inherits Lanlerix.Controls.XPanel


    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Public WithEvents ImageList As System.Windows.Forms.ImageList
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(XPanelCommand))
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        '
        'ImageList
        '
        Me.ImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Black
        '
        'XPanelCommand
        '
        Me.BackColor = System.Drawing.Color.Transparent
        Me.DockPadding.Top = 25
        Me.Name = "XPanelCommand"
        Me.Size = New System.Drawing.Size(128, 168)

    End Sub

End Class
End Namespace
