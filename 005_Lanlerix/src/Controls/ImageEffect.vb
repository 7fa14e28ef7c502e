' Applies GDI+ colour-matrix effects to images. GreyScale, Bleach and Translucent fill a
' ColorMatrix and hand it to SetColorMatrix, which returns a new same-size bitmap and leaves the
' source untouched; DropShadow layers one such result under the original. translate, grayscale and
' negative rewrite the passed image in place via draw_adjusted_image and return whether that
' worked. The shared texture routines grey a texture, turn its brightness into alpha and tile it
' over a bitmap.
Imports System.Drawing.Imaging


Namespace Controls

Public Class ImageEffect

    'contains effect code gathered from various internet tutorials


#Region " Effects "

    Public Function GreyScale(ByVal img As Image, Optional ByVal Amount As Single = 0.33333F) As Image
        ' ToRange01 makes 2.5 act as 0.25 and -0.4 act as 0.4.
        Amount = ToRange01(Amount)
        Dim cm As New ColorMatrix

        ' Each colour channel becomes Amount times R+G+B: the default 0.33333 gives their average,
        ' and 0.15 turns white into a 0.45 grey; the alpha row keeps its identity value.
        cm.Matrix00 = Amount
        cm.Matrix01 = Amount
        cm.Matrix02 = Amount
        cm.Matrix10 = Amount
        cm.Matrix11 = Amount
        cm.Matrix12 = Amount
        cm.Matrix20 = Amount
        cm.Matrix21 = Amount
        cm.Matrix22 = Amount
        '   Simply call the function passing the ColorMatrix object
        Return Me.SetColorMatrix(img, cm)

    End Function

    Public Function DropShadow(ByVal img As Image, Optional ByVal OffSet As Byte = 2, Optional ByVal Shadow As Single = 0.15F) As Image
        Dim bmp As Bitmap
        Dim g As Graphics

        ' The canvas grows by OffSet so the shifted shadow fits: a 32x32 image with OffSet 2 gives
        ' 34x34.
        bmp = New Bitmap(img.Width + OffSet, img.Height + OffSet)
        g = Graphics.FromImage(bmp)


        ' The shadow is drawn first and the original over it at the origin, so the shadow shows
        ' only past the right and bottom edges and through transparent pixels.
        Using grey As Image = Me.GreyScale(img, Shadow)
            g.DrawImage(grey, OffSet, OffSet)
        End Using
        g.DrawImage(img, 0, 0)
        g.Dispose()

        Return bmp

    End Function

    Public Function Bleach(ByVal img As Image, Optional ByVal Amount As Single = 0.5F) As Image
        Amount = ToRange01(Amount)

        Dim cm As New ColorMatrix
        cm.Matrix00 = 1.0F
        cm.Matrix11 = 1.0F
        cm.Matrix22 = 1.0F
        ' Only alpha is scaled, so 0.5 halves every pixel's opacity.
        cm.Matrix33 = Amount
        Return Me.SetColorMatrix(img, cm)

    End Function

    Public Function Translucent(ByVal img As Image, Optional ByVal Amount As Single = 0.5F) As Image
        Amount = ToRange01(Amount)

        Dim cm As New ColorMatrix
        cm.Matrix00 = 1.0F
        cm.Matrix11 = 1.0F
        cm.Matrix22 = 1.0F
        cm.Matrix33 = Amount
        cm.Matrix44 = 1.0F
        Return Me.SetColorMatrix(img, cm)

    End Function

    Private Function SetColorMatrix(ByVal img As Image, ByVal cm As ColorMatrix) As Bitmap
        Dim bmp As New Bitmap(img.Width, img.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim ia As New ImageAttributes

        ia.SetColorMatrix(cm, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)
        g.DrawImage(img, New Rectangle(0, 0, img.Width, img.Height), 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, ia)
        g.Dispose()
        ia.Dispose()
        Return bmp
    End Function

    ''' <summary>
    ''' Takes the absolute value, then divides by 10 until the value is at most 1: 15 gives 1.5 and
    ''' then 0.15.
    ''' </summary>
    Private Function ToRange01(ByVal value As Single) As Single
        If value < 0 Then value = Math.Abs(value)
        Do While value > 1.0F
            value /= 10
        Loop
        Return value
    End Function

    ''' <summary>
    ''' Inputs are on a 0-255 scale and become offsets in the last row, so red 51 adds 0.2 to red.
    ''' img is changed in place.
    ''' </summary>
    Function translate(ByVal img As Image, ByVal red As Single, ByVal green As Single, ByVal blue As Single, Optional ByVal alpha As Single = 0) As Boolean

        Dim matrix As ColorMatrix
        red /= 255
        green /= 255
        blue /= 255
        alpha /= 255

        Dim ptsArray()() As Single = {New Single() {1, 0, 0, 0, 0}, _
            New Single() {0, 1, 0, 0, 0}, _
            New Single() {0, 0, 1, 0, 0}, _
            New Single() {0, 0, 0, 1, 0}, _
            New Single() {red, green, blue, alpha, 1}}

        matrix = New ColorMatrix(ptsArray)
        Return draw_adjusted_image(img, matrix)

    End Function

    Friend Function grayscale(ByVal img As Image) As Boolean

        Dim matrix As ColorMatrix
        ' Row i is input channel i's share of each output channel; the weights sum to 1, so white
        ' stays white and pure red becomes a 0.299 grey.
        Dim ptsArray()() As Single = {New Single() {0.299, 0.299, 0.299, 0, 0}, _
            New Single() {0.587, 0.587, 0.587, 0, 0}, _
            New Single() {0.114, 0.114, 0.114, 0, 0}, _
            New Single() {0, 0, 0, 1, 0}, _
            New Single() {0, 0, 0, 0, 1}}

        matrix = New ColorMatrix(ptsArray)
        Return draw_adjusted_image(img, matrix)

    End Function

    Friend Function negative(ByVal img As Image) As Boolean

        Dim matrix As ColorMatrix
        ' Each channel becomes 1 minus itself: -1 times the channel plus 1 from the last row.
        Dim ptsArray()() As Single = {New Single() {-1, 0, 0, 0, 0}, _
            New Single() {0, -1, 0, 0, 0}, _
            New Single() {0, 0, -1, 0, 0}, _
            New Single() {0, 0, 0, 1, 0}, _
            New Single() {1, 1, 1, 0, 1}}

        matrix = New ColorMatrix(ptsArray)
        Return draw_adjusted_image(img, matrix)

    End Function

    Private Function draw_adjusted_image(ByVal img As Image, ByVal cm As ColorMatrix) As Boolean

        Try
            ' The copy is the draw source, so img can be painted over itself; an exception
            ' anywhere, for instance from Graphics.FromImage on an indexed-format image, yields
            ' False.
            Dim bm_source As New Bitmap(img)
            Dim gr_dest As Graphics

            Dim image_attributes As New ImageAttributes
            Dim r As New Rectangle(0, 0, img.Width, img.Height)

            gr_dest = Graphics.FromImage(img)
            image_attributes.SetColorMatrix(cm)
            gr_dest.DrawImage(bm_source, r, 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, image_attributes)

            gr_dest.Dispose()
            bm_source.Dispose()

            Return True  ' success
        Catch

            Return False  ' operation not finished

        End Try

    End Function

#End Region

#Region " Effects with Texture "

    Public Shared Sub ApplyTexture(ByRef bmp As Bitmap, ByVal texture As Bitmap, ByVal textureTransparency As Single)

        If bmp Is Nothing OrElse texture Is Nothing Then
            Throw New ArgumentNullException()
        ElseIf textureTransparency < 0 OrElse textureTransparency > 1 Then
            Throw New ArgumentOutOfRangeException("textureTransparency must be between 0 and 1.")
        End If

        Dim newAlpha As Integer
        ' Greys the caller's texture in place, so afterwards R equals the grey level.
        MakeImageGrayscale(texture)


        For i As Integer = 0 To texture.Width - 1

            For j As Integer = 0 To texture.Height - 1
                Dim pixel As Color = texture.GetPixel(i, j)
                ' Brighter texels become more opaque: R 200 with transparency 0.5 gives alpha 100.
                newAlpha = CInt(pixel.R * textureTransparency)
                pixel = Color.FromArgb(newAlpha, pixel)
                texture.SetPixel(i, j, pixel)
            Next j
        Next i

        Dim grafx As Graphics = Graphics.FromImage(bmp)
        Dim tx As New TextureBrush(texture)

        ' The texture brush tiles the texture over all of bmp.
        grafx.FillRectangle(tx, bmp.GetBounds(GraphicsUnit.Pixel))
        tx.Dispose()
        grafx.Dispose()

    End Sub


    Public Shared Sub MakeImageGrayscale(ByVal bmp As Bitmap)

        Dim cm As New ColorMatrix(New Single()() {New Single() {0.299, 0.299, 0.299, 0, 0}, New Single() {0.587, 0.587, 0.587, 0, 0}, New Single() {0.114, 0.114, 0.114, 0, 0}, New Single() {0, 0, 0, 1, 0}, New Single() {0, 0, 0, 0, 1}})
        Dim ia As New ImageAttributes
        Dim graphic As Graphics
        ia.SetColorMatrix(cm)
        graphic = Graphics.FromImage(bmp)
        ' Drawing bmp onto itself through the matrix changes it in place.
        graphic.DrawImage(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height), 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel, ia)
        graphic.Dispose()
    End Sub

#End Region

End Class

End Namespace
