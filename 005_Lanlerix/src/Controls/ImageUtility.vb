' Cuts horizontal image strips into equal-width frames, converts between bitmaps and icons, makes
' a colour transparent, and loads images and icons from files or from manifest resources of the
' assembly given to the constructor. The image-returning helpers work on new Bitmap copies, so the
' source image is not altered. Every embedded lookup goes through GetEmbededStream, which builds
' the resource name.
Namespace Controls


Public Class ImageUtility
    '			Ikona jest zasobem za co należy używać ImageList.

    Private _ExecutingAssembly As System.Reflection.Assembly

    ''' <summary>
    ''' Keeps the assembly whose manifest resources the embedded getters read.
    ''' </summary>
    Sub New(ByVal ExecutingAssembly As System.Reflection.Assembly)
        _ExecutingAssembly = ExecutingAssembly
    End Sub

    ''' <summary>
    ''' Frame ImageIndex starts at x = ImageIndex * Width and spans the strip's full height: Width
    ''' 16 and index 3 copy columns 48 to 63.
    ''' </summary>
    Public Function GetImageFromImages(ByVal Img As Image, ByVal Width As Integer, ByVal ImageIndex As Integer) As Image
        Dim P As Integer = Img.Height
        Dim BMP As New Bitmap(Width, P)
        Dim G As Graphics = Graphics.FromImage(BMP)
        Dim R As New Rectangle(ImageIndex * Width, 0, Width, P)

        G.DrawImage(Img, 0, 0, R, GraphicsUnit.Pixel)
        G.Dispose()

        Return BMP
    End Function

    Public Function GetImageListFromImages(ByVal Img As Image, ByVal Width As Integer) As ImageList
        ' The top-left pixel is taken as the transparent colour.
        Dim BMP2 As New Bitmap(Img)
        Dim Trans As Color = BMP2.GetPixel(0, 0)
        Return GetImageListFromImages(Img, Trans, Width)
    End Function

    Public Function GetImageListFromImages(ByVal Img As Image, ByVal TransparentColor As Color, ByVal Width As Integer) As ImageList
        Dim H As Integer = Img.Height
        ' Only whole frames count: width 100 with Width 16 gives 6, and width 120 gives 7.
        Dim Count As Integer = Img.Width \ Width
        Dim i As Integer

        Dim ImgL As New ImageList
        ImgL.ImageSize = New Size(Width, H)
        ImgL.TransparentColor = TransparentColor
        ' Each frame is copied into its own bitmap before it is added to the list.
        For i = 0 To Count - 1
            Dim BMP As New Bitmap(Width, H)
            Dim G As Graphics = Graphics.FromImage(BMP)
            Dim R As New Rectangle(i * Width, 0, Width, H)

            G.DrawImage(Img, 0, 0, R, GraphicsUnit.Pixel)
            G.Dispose()
            ImgL.Images.Add(BMP)
        Next

        Return ImgL

    End Function

    Public Function GetIconFromFile(ByVal FileName As String) As Icon
        Return New Icon(FileName)
    End Function

    Public Function GetBitmapFromFile(ByVal FileName As String) As Bitmap
        Return New Bitmap(FileName)
    End Function

    Public Function GetIconFromBitmap(ByVal bmp As Bitmap) As Icon
        ' The icon wraps an HICON created from the bitmap.
        Return Icon.FromHandle(bmp.GetHicon())
    End Function


    Public Function GetIconFromImage(ByVal img As Image) As Icon
        Return GetIconFromBitmap(New Bitmap(img))
    End Function

    Public Function MakeTransparent(ByVal img As Image, ByVal TransparencyColor As Color) As Image
        Dim bmp As New Bitmap(img)

        bmp.MakeTransparent(TransparencyColor)

        Return bmp

    End Function

    Public Function MakeTransparent(ByVal img As Image) As Image
        Dim BMP As New Bitmap(img)
        ' The colour of the top-left pixel is made transparent in the copy.
        Dim F As Color = BMP.GetPixel(0, 0)

        BMP.MakeTransparent(F)

        Return BMP

    End Function


    Public Function GetIconEmbeded(ByVal appNamespace As String, ByVal strNameWithExtension As String) As Icon
        Return New Icon(GetEmbededStream(appNamespace, strNameWithExtension))
    End Function

    Public Function GetBitmapEmbeded(ByVal appNamespace As String, ByVal strNameWithExtension As String) As Bitmap
        Return New Bitmap(GetEmbededStream(appNamespace, strNameWithExtension))
    End Function

    Public Function GetImageEmbeded(ByVal appNamespace As String, ByVal strNameWithExtension As String) As Image
        Try
            ' If the resource cannot be read or decoded, a message box shows the full resource
            ' name and Nothing is returned.
            Return Image.FromStream(GetEmbededStream(appNamespace, strNameWithExtension))
        Catch
            MsgBox("Nie można odnaleźć zasobu: " & appNamespace & "." & strNameWithExtension)
        End Try
        Return Nothing
    End Function

    Public Function GetEmbededStream(ByVal appNamespace As String, ByVal strNameWithExtension As String) As System.IO.Stream
        ' The name is appNamespace and the file name joined with a dot, so "MyApp" and "logo.png"
        ' look up "MyApp.logo.png".
        Return _ExecutingAssembly.GetManifestResourceStream(appNamespace & "." & strNameWithExtension)
    End Function
End Class

End Namespace
