Imports Lanlerix.Controls
Imports Lanlerix.Controls.Common

Public Class ControlTests
    ''' <summary>
    ''' Sets the text, runs Validate and returns ErrorMessage, so each assertion reads as input
    ''' against message. An empty string means the box accepted the value, as the IsValid check
    ''' after the decimal case shows.
    ''' </summary>
    Private Shared Function Checked(ByVal box As dsTextBox, ByVal text As String) As String
        box.Text = text
        box.Validate()
        Return box.ErrorMessage
    End Function

    <Fact>
    Public Sub TextBoxChecksTypeRequiredPatternAndHours()
        Dim box As New dsTextBox With {.Type = GetType(Decimal), .Required = True}
        ' A single space with Required set counts as empty, so it gets the required-field message
        ' rather than a number error.
        Assert.Equal("To pole jest wymagane!", Checked(box, " "))
        box.Text = "abc"
        ' Text that does not parse as Decimal leaves Value as Nothing instead of raising.
        Assert.Null(box.Value)
        ' The separator comes from the current culture, so "12" and "50" join into 12.5 on any
        ' machine. A hard-coded comma or dot would fail under the other kind of culture.
        Assert.Equal("", Checked(box, "12" & Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator & "50"))
        Assert.Equal(12.5D, CDec(box.Value))
        Assert.True(box.IsValid)

        box = New dsTextBox With {.RegularExpressions = "^\d{2}-\d{3}$"}
        ' With RegularExpressions set, "00950" lacks the dash the pattern needs and gets the
        ' format message. "00-950" matches two digits, a dash and three digits.
        Assert.Equal("To nie jest prawidłowy format!", Checked(box, "00950"))
        Assert.Equal("", Checked(box, "00-950"))

        ' SystemGodzinowy reads the part after the comma as minutes, and these cases pin its
        ' limits.
        box = New dsTextBox With {.Type = GetType(Decimal), .SystemGodzinowy = True}
        ' "8,5" fails, so a single digit after the comma is refused. 75 fails as a minute count,
        ' 30 passes, and a bare trailing comma fails.
        Assert.Equal("Nieprawidłowa ilość minut!", Checked(box, "8,5"))
        Assert.Equal("Nieprawidłowa ilość minut!", Checked(box, "8,75"))
        Assert.Equal("", Checked(box, "8,30"))
        Assert.Equal("Nieprawidłowa ilość minut!", Checked(box, "8,"))

        ' Autocomplete with no items leaves the typed text alone.
        Assert.Equal("", Checked(New dsTextBox With {.AutoComplete = True}, "a"))

        ' A malformed entry gets the type message and stays as typed when the box is left.
        box = New dsTextBox With {.Type = GetType(Date)}
        box.Text = "31-02-2009"
        ' OnLostFocus is protected, so it is reached through reflection, since a test box never
        ' gets real focus to lose. The 31st of February does not parse, and the handler keeps the
        ' typed text while setting the error.
        GetType(dsTextBox).GetMethod("OnLostFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, New Object() {EventArgs.Empty})
        Assert.Equal("31-02-2009", box.Text)
        Assert.Equal("To nie jest data!", box.ErrorMessage)
        Assert.False(box.IsValid)
    End Sub

    <Fact>
    Public Sub TextBoxIsReadOnlyOutsideEditModeAndGivesItsDatabaseValue()
        Dim box As New dsTextBox With {.Type = GetType(String)}
        ' A new box starts read-only, and turning EditMode on is what unlocks it.
        Assert.True(box.ReadOnly)
        box.EditMode = True
        Assert.False(box.ReadOnly)
        box.Text = "O'Neil"
        ' DbStringValue wraps the text in single quotes and drops the apostrophe inside it, so
        ' O'Neil becomes 'ONeil'.
        Assert.Equal("'ONeil'", box.DbStringValue)
    End Sub

    <Fact>
    Public Sub ComboBoxesGiveTheValueBehindTheShownText()
        Dim combo As New dsComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Type = GetType(Integer)}
        ' SetData takes the shown texts and the values behind them as parallel arrays, so index 1
        ' pairs Warszawa with 14.
        combo.SetData(New String() {"Kraków", "Warszawa"}, New String() {"12", "14"})
        combo.SelectedIndex = 1
        Assert.Equal("Warszawa", combo.Text)
        Assert.Equal("14", combo.Value)
        ' With Type Integer the database form is the bare number, not a quoted string as with the
        ' String box.
        Assert.Equal("14", combo.DbStringValue)
        ' A box that has never left edit mode keeps its style and takes a value like a list.
        combo.EditMode = True
        Assert.Equal(ComboBoxStyle.DropDownList, combo.DropDownStyle)
        ' Setting Value in edit mode selects the entry whose value matches, so "12" shows Kraków.
        combo.Value = "12"
        Assert.Equal("Kraków", combo.Text)
        ' Leaving edit mode twice in a row and then entering it again leaves DropDownStyle at
        ' DropDownList.
        combo.EditMode = False
        combo.EditMode = False
        combo.EditMode = True
        Assert.Equal(ComboBoxStyle.DropDownList, combo.DropDownStyle)

        Dim flag As New dsComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Type = GetType(Boolean)}
        ' A Boolean box given no items still shows "Nie" once Value is set to it.
        flag.Value = "Nie"
        Assert.Equal("Nie", flag.Text)
        ' DropDown style lets free text in, so "abc" reaches Validate and gets the integer
        ' message.
        Dim number As New dsComboBox With {.DropDownStyle = ComboBoxStyle.DropDown, .Type = GetType(Integer), .Text = "abc"}
        number.Validate()
        Assert.Equal("To nie jest liczba całkowita!", number.ErrorMessage)
        Assert.False(number.IsValid)

        Dim yesNo As New dsComboBoxBool
        ' dsComboBoxBool fills itself with the two answers when constructed, in this order.
        Assert.Equal({"Tak", "Nie"}, yesNo.Items.Cast(Of String)())
        yesNo.Value = False
        Assert.Equal("Nie", yesNo.Text)
        ' The string "True" is accepted and read back as the Boolean True, whose database form is
        ' 1.
        yesNo.Value = "True"
        Assert.Equal(True, yesNo.Value)
        Assert.Equal("1", yesNo.DbStringValue)
    End Sub

    <Fact>
    Public Sub ValidationRulesCheckDatesNumbersAndKeys()
        Dim message As String = ""
        ' The day comes first in the dd-mm-rrrr layout, so the year-first form on the next line is
        ' rejected with the format message.
        Assert.True(Validate.ValidateString(Validate.iValidate.enValidateMode.vmDate, True, "15-03-2005", message))
        Assert.False(Validate.ValidateString(Validate.iValidate.enValidateMode.vmDate, True, "2005-03-15", message))
        Assert.Equal("To nie jest data (prawidłowy format 'dd-mm-rrrr')", message)
        Assert.True(Validate.ValidateString(Validate.iValidate.enValidateMode.vmDate, False, "15-12-2026", message))
        ' A well-formed date past 2079 is refused with its own message, separate from the format
        ' one.
        Assert.False(Validate.ValidateString(Validate.iValidate.enValidateMode.vmDate, False, "15-03-2080", message))
        Assert.Equal("Data po 2079 roku", message)
        ' In text mode, two spaces count as empty when the flag is True.
        Assert.False(Validate.ValidateString(Validate.iValidate.enValidateMode.vmText, True, "  ", message))
        Assert.Equal("Wymagane jest wypełnienie tego pola.", message)
        ' Key checks work per character. A letter is refused in number mode, while the dash is
        ' accepted for postal codes.
        Assert.False(Validate.ValidateKeyChar(Validate.iValidate.enValidateMode.vmNumber, "a"c, message))
        Assert.True(Validate.ValidateKeyChar(Validate.iValidate.enValidateMode.vmKodPocztowy, "-"c, message))

        ' The lambda captures message by reference, so each assertion after a failing call reads
        ' the text that call left behind.
        Dim valid = Function(mode As Validate.iValidate.enValidateMode, value As String) Validate.ValidateString(mode, False, value, message)
        Assert.True(valid(Validate.iValidate.enValidateMode.vmKodPocztowy, "00-950"))
        Assert.False(valid(Validate.iValidate.enValidateMode.vmKodPocztowy, "00950"))
        Assert.Equal("To nie jest kod pocztowy (prawidłowy format 'dd-ddd')", message)
        ' Dashes in the tax number are accepted. This number and the rejected 1234563217 differ in
        ' their last digit alone, so the check digit decides.
        Assert.True(valid(Validate.iValidate.enValidateMode.vmNip, "123-456-32-18"))
        Assert.True(valid(Validate.iValidate.enValidateMode.vmNip, "5260001246"))
        Assert.False(valid(Validate.iValidate.enValidateMode.vmNip, "1234563217"))
        Assert.Equal("To nie jest prawidłowy numer NIP.", message)
        ' These two PESEL numbers differ in their last digit, which makes the second fail. The
        ' ten-digit one further down is one digit short.
        Assert.True(valid(Validate.iValidate.enValidateMode.vmPesel, "44051401359"))
        Assert.False(valid(Validate.iValidate.enValidateMode.vmPesel, "44051401358"))
        Assert.Equal("To nie jest prawidłowy numer PESEL.", message)
        Assert.False(valid(Validate.iValidate.enValidateMode.vmPesel, "4405140135"))
    End Sub

    <Fact>
    Public Sub ValuesAreFormattedByTheirType()
        ' The expected text comes from Format with the same grouping pattern, trimmed, so it
        ' matches whatever separators the culture gives. The input uses the culture's decimal
        ' separator for the same reason.
        Assert.Equal(Format(1234567.5D, "### ### ### ##0.00").Trim, ControlHelp.TextFormat("Decimal", "1234567" & Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator & "5"))
        ' "t" is read as true and shown as Tak. Text that is not a number becomes an empty string
        ' for Int32.
        Assert.Equal("Tak", ControlHelp.TextFormat("Boolean", "t"))
        Assert.Equal("", ControlHelp.TextFormat("Int32", "abc"))
        ' For the database, a comma decimal is written with a dot, so "12,5" becomes 12.5.
        Assert.Equal("12.5", ControlHelp.GetFormatToDB("Decimal", "12,5"))
        ' The pinned output turns the 1850 date into year 2000 with month and day kept. It is
        ' written month/day/year in single quotes.
        Assert.Equal("'2/3/2000'", ControlHelp.GetFormatToDB("DateTime", New Date(1850, 2, 3)))
        ' DBNull becomes the SQL keyword null, without quotes.
        Assert.Equal("null", ControlHelp.GetFormatToDB("String", DBNull.Value))
        ' A comma is not an allowed keystroke for an Int32 field.
        Assert.False(ControlHelp.KeyCharIsAllow("Int32", ","c))
    End Sub

    <Fact>
    Public Sub PanelAndBannerDrawTheirContent()
        Dim panel As New dsPanel With {.Caption = "Dane", .Size = New Size(200, 80), .FillBackground = True, .BackColor = Color.LightBlue}
        Using bmp As New Bitmap(200, 80)
            panel.DrawToBitmap(bmp, New Rectangle(0, 0, 200, 80))
            ' The sample point (100, 60) lies in the lower part of the panel, away from the
            ' caption, where FillBackground paints BackColor.
            Assert.Equal(Color.LightBlue.ToArgb, bmp.GetPixel(100, 60).ToArgb)
        End Using

        Dim images As New ImageList
        images.Images.Add(New Bitmap(16, 16))
        images.Images.Add(New Bitmap(16, 16))
        ' Two blank images and an interval of 1 make the banner change pictures quickly. WaitFor
        ' polls until PictureBox1 has an image before Koniec is called.
        Dim banner As New ucBanner With {.Images = images, .Interval = 1}
        banner.Start()
        Dim picture As PictureBox = UiDriver.Find(Of PictureBox)(banner, "PictureBox1")
        UiDriver.WaitFor(Function() picture.Image IsNot Nothing)
        banner.Koniec()
    End Sub

    <Fact>
    Public Sub ImagesAreCutFromStripsAndGreyed()
        ' The 48 by 16 strip holds three 16-pixel tiles: white, red, white.
        Dim strip As New Bitmap(48, 16)
        Using g As Graphics = Graphics.FromImage(strip)
            g.Clear(Color.White)
            g.FillRectangle(Brushes.Red, 16, 0, 16, 16)
        End Using
        Dim utility As New ImageUtility(GetType(ImageUtility).Assembly)
        ' Tile index 1 is the middle one, so its centre (8, 8) is red. Cutting the whole strip
        ' gives 48 / 16 = 3 images.
        Dim second As Bitmap = CType(utility.GetImageFromImages(strip, 16, 1), Bitmap)
        Assert.Equal(Color.Red.ToArgb, second.GetPixel(8, 8).ToArgb)
        Assert.Equal(3, utility.GetImageListFromImages(strip, 16).Images.Count)

        ' Grey scale leaves equal red, green and blue, checked at the same centre point.
        Dim grey As Bitmap = CType(New ImageEffect().GreyScale(second), Bitmap)
        Dim pixel As Color = grey.GetPixel(8, 8)
        Assert.Equal(pixel.R, pixel.G)
        Assert.Equal(pixel.G, pixel.B)

        ' The negative turns red into cyan in place.
        Assert.True(CBool(GetType(ImageEffect).GetMethod("negative", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(New ImageEffect, New Object() {second})))
        ' The call returns True and changes second itself. Taking 255 minus each channel turns
        ' (255, 0, 0) into (0, 255, 255).
        Assert.Equal(Color.Cyan.ToArgb, second.GetPixel(8, 8).ToArgb)
    End Sub
End Class
