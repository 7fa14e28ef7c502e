' Shows the images of Images in turn in PictureBox1, advancing on a thread-pool timer that Start
' creates and Koniec disposes.
Namespace Controls

Public Class ucBanner

    Private CurrentImage As Integer = -1

    Public Property Interval() As Integer
        Get
            Return _Interval
        End Get
        Set(ByVal value As Integer)
            _Interval = value
        End Set
    End Property
    Private _Interval As Integer
    Private imglist As ImageList
    Property Images() As ImageList
        Get
            Return imglist
        End Get
        Set(ByVal value As ImageList)
            imglist = value
        End Set
    End Property
    Private _Timer As Threading.Timer
    Sub Start()
        ' The first slide shows at once, then one more every Interval seconds; with Interval 0
        ' only one slide is shown.
        _Timer = New Threading.Timer(New Threading.TimerCallback(AddressOf PokazSlajd), Me, 0, _Interval * 1000)
    End Sub
    Sub Koniec()
        _Timer.Dispose()
    End Sub

    Private Sub PokazSlajd(ByVal state As Object)
        ' The picture is changed on the control's own thread once it has a window.
        If InvokeRequired Then
            BeginInvoke(New Threading.TimerCallback(AddressOf PokazSlajd), state)
            Return
        End If
        ' CurrentImage starts at -1, so the first tick shows index 0, and it wraps back to 0 after
        ' the last image.
        CurrentImage += 1
        If CurrentImage = imglist.Images.Count Then CurrentImage = 0
        PictureBox1.Image = imglist.Images(CurrentImage)
    End Sub
End Class

End Namespace
