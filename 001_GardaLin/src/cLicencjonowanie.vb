Imports System.Security.Cryptography
Imports System.Text
Imports System.IO

''' <summary>
''' Decides whether the program may run under which licence, using four files next to the executable
''' that share its base name. The .dat file holds the user data, the .dta file holds the encrypted
''' end date of the trial, the .lic file holds a 16-character licence code and the .act file holds
''' an activation key. A cloud licence manager is used instead when new-style licensing is
''' requested.
''' </summary>
Public Class cLicencjonowanie

    Private _programType As DbManager.enProgram
    ''' <summary>
    ''' Filled by CloudIsLicensed through the cloud manager and read by GetstructLicencja(True)
    ''' under the keys EmployeeQuantity and DatabaseQuantity, so the cloud check must run first.
    ''' </summary>
    Private cloudDict As New Dictionary(Of String, String)
    
    ''' <summary>
    ''' Key for clsCryptAES, used both for the .dta end date and for GenerateActivationKey; changing
    ''' it makes every existing .dta file and activation key unreadable or mismatched.
    ''' </summary>
    Private _Key As String = "123%#hahYtGhnsrasddshjshhjfkohfa"
    
    Public Enum enProducent
        Calritix = 1
        ralveNix = 2
        Demo = 3
        DemoCalritix = 4
    End Enum

    Public Enum enProgram
        Kadry = 1
        KPiRPlus = 2
        MagazynPlus = 3
        Demo = 4
        Fakturowanie = 5
        Magazyn = 6
        KPiR = 7
        FakturowaniePlus = 8
        KadryMikro = 9
        KadryPlus = 0
    End Enum

    ''' <summary>
    ''' Results of LicencjaType, plus NowaAktualizacja, which only Test passes to the form when the
    ''' installed version outgrows a full licence.
    ''' </summary>
    Public Enum enProgramType
        BrakInformacji
        Demo
        LicencjonowanaBezAktywacji
        Licencjonowana
        Wlamanie
        PrzekroczonyOkres
        NowaAktualizacja
    End Enum

    Public Structure structLicencja
        Public Producent As enProducent
        Public Program As enProgram
        Public WersjaGL As Integer
        Public Wersja As Integer
        Public NumerProdukcji As Integer
        Public IleFirm As Integer
        Public ProgramSpec As Integer

        ''' <summary>
        ''' Text for the producer shown to the user; unmapped values give an empty string.
        ''' </summary>
        Public Function ProducentName() As String

            Select Case Me.Producent
                Case enProducent.ralveNix : Return "ralveNix S.A."
                Case enProducent.Calritix : Return "ralveNix Calritix"
                Case enProducent.Demo : Return "ralveNix S.A. & ralveNix Calritix"
                Case Else : Return ""
            End Select

        End Function

    End Structure

    Public Sub New(ByVal Program As DbManager.enProgram)
        _programType = Program
    End Sub

    Public Sub ShowForm(ByVal ApplicationProductVersion As String)
        Dim prType As enProgramType = LicencjaType()
        Dim f As New frmLicencja

        f.AktywnyProgram = _programType
        f.cLic = Me
        f.ProgramType = prType

        f.Version = ApplicationProductVersion

        f.ShowDialog()
    End Sub

    ''' <summary>
    ''' Stores the version in the registry under a module name, then runs one of two checks. With
    ''' NoweLicencjonowanie False, the local files are checked: first the licence program, then the
    ''' major and minor version, and last the licence state, which may open frmLicencja. Otherwise
    ''' the cloud manager is asked. It returns True only when work may continue.
    ''' </summary>
    Public Function Test(ByVal Version As String, Optional ByVal NoweLicencjonowanie As Boolean = False) As Boolean

        ' Default module name for every program not matched below, for example all Kadry variants.
        Dim module1 As String = "Kadry5"

        Select Case _programType
            Case DbManager.enProgram.KPiR, DbManager.enProgram.KPiRPlus
                module1 = "KPiR"
            Case DbManager.enProgram.Fakturowanie, DbManager.enProgram.FakturowaniePlus, DbManager.enProgram.MagazynPlus, DbManager.enProgram.Magazyn
                module1 = "Magazyn"
        End Select

        Lanlerix.Common.Registry.SetLocalMachineKeyValue("SOFTWARE\Calritix", module1, Version)
        If NoweLicencjonowanie = False Then
            Dim licencjaTyp As enProgramType, strArray As String()

            ' Reads the .lic file; a missing or short code parses as the demo licence, whose
            ' Program passes CheckExpectedLicenseProgram.
            Dim licencja As structLicencja = GetstructLicencja(NoweLicencjonowanie)
            ' A licence for another program deletes both licence files, so the next start sees the
            ' trial or expired state.
            If Not CheckExpectedLicenseProgram(licencja.Program, _programType) Then
                MsgBox("Wykryto naruszenie zabezpieczeń licencji." & vbCrLf & _
                 "Nieprawidłowa licencja programu" & vbCrLf & _
                 "Praca NIE będzie kontynuowana", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "UWAGA")

                File.Delete(Licencja_FileName())
                File.Delete(Aktywacja_FileName())

                Return False
            End If

            licencjaTyp = LicencjaType()

            Select Case licencjaTyp
                Case enProgramType.LicencjonowanaBezAktywacji
                    strArray = Version.Split("."c)
                    If Not TestLicencja(CInt(strArray(0)), CInt(strArray(1))) Then
                        MsgBox("Wykryto naruszenie zabezpieczeń licencji." & vbCrLf & _
                        "Nieprawidłowa wersja programu" & vbCrLf & _
                        "Praca NIE będzie kontynuowana", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "UWAGA")

                        File.Delete(Licencja_FileName())
                        File.Delete(Aktywacja_FileName())

                        Return False
                    End If

                Case enProgramType.Licencjonowana
                    strArray = Version.Split("."c)
                    If Not TestLicencja(CInt(strArray(0)), CInt(strArray(1))) Then
                        MsgBox("Wykryto naruszenie zabezpieczeń licencji." & vbCrLf & _
                        "Używana jest nowsza wersja programu." & vbCrLf & _
                        "Do czasu ponownej aktywacji praca będzie kontynuowana w wersji demonstracyjnej", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "UWAGA")

                        Dim BezpTxt As New clsCryptAES(_Key)
                        ' Restarts the trial at today plus 61 days before removing the licence
                        ' files, so LicencjaType reports Demo until the user activates again.
                        SetPlikZawartosc(Me.Data_FileName(), BezpTxt.Encrypting(Now.Date.AddDays(61).ToShortDateString))

                        File.Delete(Licencja_FileName())
                        File.Delete(Aktywacja_FileName())

                        Dim f As New frmLicencja
                        f.AktywnyProgram = _programType
                        f.cLic = Me
                        f.ProgramType = enProgramType.NowaAktualizacja
                        f.Version = Version
                        f.ShowDialog()

                        ' Cancel stops the program; any other result lets it run in the restarted
                        ' trial.
                        If f.DialogResult = Windows.Forms.DialogResult.Cancel Then Return False
                        Return True
                    End If
            End Select

            ' Reached for a matching version or for any state the first Select skipped; for each
            ' state it decides whether to show the form, ask or stop.
            Select Case licencjaTyp

                Case enProgramType.Demo, enProgramType.LicencjonowanaBezAktywacji, enProgramType.BrakInformacji
                    Dim f As New frmLicencja
                    f.AktywnyProgram = _programType
                    f.cLic = Me
                    f.ProgramType = licencjaTyp
                    f.Version = Version
                    f.ShowDialog()

                    ' The form decides: Cancel ends the run, anything else continues, even while
                    ' still in trial.
                    If f.DialogResult = Windows.Forms.DialogResult.Cancel Then Return False
                    Return True

                Case enProgramType.Licencjonowana
                    Return True

                Case enProgramType.PrzekroczonyOkres
                    If MsgBox("Przekroczono dopuszczalny okres użytkowania." & vbCrLf & vbCrLf & _
                              "Chcesz dokonać aktywacji produktu", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Przekroczony okres") = MsgBoxResult.Yes Then

                        Dim f As New frmLicencja
                        f.AktywnyProgram = _programType
                        f.cLic = Me
                        f.ProgramType = licencjaTyp
                        f.Version = Version
                        f.ShowDialog()

                        If f.DialogResult = Windows.Forms.DialogResult.Cancel Then Return False
                        Return True
                    End If
                    Return False

                Case enProgramType.Wlamanie
                    MsgBox("Wykryto naruszenie zabezpieczeń licencji." & vbCrLf & _
                                     "Praca nie będzie kontynuowana", MsgBoxStyle.OkOnly Or _
                                                         MsgBoxStyle.Exclamation, "Wlamanie")

                    Return False

            End Select

        Else

#Region " Test Cloud "
            ' The cloud check fills cloudDict, which GetstructLicencja(True) later depends on.
            Dim cloud = New CloudApiClient.LicenseManager(GetCloudName(), Version)
            Dim cloudActive As Boolean = CloudIsLicensed(cloud)
            If cloudActive Then
                cloud.ShowWelcomeMessage()
            End If
            Return cloudActive
#End Region
        End If

        ' Reached only if licencjaTyp matched no case in the second Select.
        Return False
    End Function

    Public Sub ShowLicenceDialog(ByVal Version As String)
        Dim cloud As New CloudApiClient.LicenseManager(GetCloudName(), Version)
        Dim licensed As Boolean = False
        ' Only when the dialog leaves licensed True is cloudDict refreshed with the cloud licence
        ' data.
        cloud.ShowLicenseDialog(licensed)
        If licensed Then
            CloudIsLicensed(cloud)
        End If
    End Sub

    Private Function CloudIsLicensed(api As CloudApiClient.LicenseManager) As Boolean

        ' A fresh dictionary each time, so values from an earlier check never survive a failed
        ' one.
        cloudDict = New Dictionary(Of String, String)
        Return api.IsProgramLicensed(cloudDict)
    End Function

    ''' <summary>
    ''' Program name sent to the cloud manager; it follows the same three-way grouping as the
    ''' registry module name in Test.
    ''' </summary>
    Friend Function GetCloudName() As String

        Select Case _programType
            Case DbManager.enProgram.KPiR, DbManager.enProgram.KPiRPlus
                Return "Księga PRO"

            Case DbManager.enProgram.Fakturowanie, DbManager.enProgram.FakturowaniePlus, DbManager.enProgram.MagazynPlus, DbManager.enProgram.Magazyn
                Return "Magazyn i Fakturowanie PRO"

            Case Else
                Return "Kadry, Płace i ZUS PRO"

        End Select
    End Function

    ''' <summary>
    ''' The checks run in a fixed order, and the first missing file decides the result. A missing
    ''' .dat means no information. A missing .dta means a break-in. A missing .lic or .act means
    ''' trial or licence without activation, unless the .dta date has passed, which means expired.
    ''' When all four files exist, the activation key must match.
    ''' </summary>
    Public Overloads Function LicencjaType() As enProgramType
        If Not File.Exists(Dane_FileName()) Then Return enProgramType.BrakInformacji

        If Not File.Exists(Data_FileName()) Then Return enProgramType.Wlamanie

        If Not File.Exists(Licencja_FileName()) Then
            ' EndDate is only consulted once .dta is known to exist.
            If EndDate() < Now Then
                Return enProgramType.PrzekroczonyOkres
            Else
                Return enProgramType.Demo
            End If
        End If

        If Not File.Exists(Aktywacja_FileName()) Then
            If EndDate() < Now Then
                Return enProgramType.PrzekroczonyOkres
            Else
                Return enProgramType.LicencjonowanaBezAktywacji
            End If
        End If

        If CompareLicencjaAktywacja() = True Then Return enProgramType.Licencjonowana

        Return enProgramType.Wlamanie
    End Function

    ''' <summary>
    ''' Maps the running program, taken from _programType rather than runningProgram, to this
    ''' class's enum. KadryPodatnik counts as Kadry, and unmapped programs stay Demo. A Demo licence
    ''' always passes; any other licence must name exactly that program.
    ''' </summary>
    Public Function CheckExpectedLicenseProgram(licenseProgram As enProgram, runningProgram As DbManager.enProgram) As Boolean
        Dim result = True

        Dim currentProgram = enProgram.Demo

        Select Case _programType
            Case DbManager.enProgram.KadryMikro
                currentProgram = enProgram.KadryMikro
            Case DbManager.enProgram.KadryPlus
                currentProgram = enProgram.KadryPlus
            Case DbManager.enProgram.Kadry, DbManager.enProgram.KadryPodatnik
                currentProgram = enProgram.Kadry
            Case DbManager.enProgram.KPiR
                currentProgram = enProgram.KPiR
            Case DbManager.enProgram.KPiRPlus
                currentProgram = enProgram.KPiRPlus
            Case DbManager.enProgram.Magazyn
                currentProgram = enProgram.Magazyn
            Case DbManager.enProgram.MagazynPlus
                currentProgram = enProgram.MagazynPlus
            Case DbManager.enProgram.Fakturowanie
                currentProgram = enProgram.Fakturowanie
            Case DbManager.enProgram.FakturowaniePlus
                currentProgram = enProgram.FakturowaniePlus
        End Select

        If licenseProgram <> enProgram.Demo AndAlso licenseProgram <> currentProgram Then
            result = False
        End If

        Return result
    End Function

    Public Overloads Function TestLicencja(ByVal Ver1 As Integer, ByVal ver2 As Integer, ByVal Licencja As String) As Boolean
        Dim Lic As structLicencja = GetstructLicencja(Licencja)
        ' Both the major and minor version must match; for example, licence 3.5 rejects a program
        ' at 3.6 or 4.5.
        If Lic.WersjaGL = Ver1 And Lic.Wersja = ver2 Then
            Return True
        End If
        Return False
    End Function

    Public Overloads Function TestLicencja(ByVal Ver1 As Integer, ByVal ver2 As Integer) As Boolean
        Dim Lic As structLicencja = GetstructLicencja()
        If Lic.WersjaGL = Ver1 And Lic.Wersja = ver2 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' With False, parses the local .lic code. With True, builds a record from cloudDict; a missing
    ''' key there throws KeyNotFoundException, so CloudIsLicensed must have run first.
    ''' </summary>
    Public Overloads Function GetstructLicencja(Optional ByVal NoweLicencjonowanie As Boolean = False) As structLicencja
        If Not NoweLicencjonowanie Then
            Return GetstructLicencja(GetLicencja)
        End If

        Dim result As New structLicencja With {
            .Producent = enProducent.Calritix
        }

        Select Case result.Program
            Case enProgram.Kadry, enProgram.KadryPlus, enProgram.KadryMikro
                result.ProgramSpec = CInt(cloudDict.Item("EmployeeQuantity"))
            Case Else
                result.ProgramSpec = 0
        End Select

        result.IleFirm = CInt(cloudDict.Item("DatabaseQuantity"))
        ' Cloud licences report Program Demo and zero versions, so version checks against them
        ' fail and CheckExpectedLicenseProgram accepts them.
        result.Program = enProgram.Demo
        result.Wersja = 0
        result.WersjaGL = 0
        result.NumerProdukcji = 0

        Return result

    End Function

    ''' <summary>
    ''' Fixed-position code parser, for example "1230512345100207". This gives producer 1, program 2
    ''' (KPiRPlus), major version 3, minor version 5, production number 12345 and firm code 1, which
    ''' means 50 firms, plus a spec of 0020, which is 20. The sixteenth character is not read.
    ''' Non-digit characters in the fields read with CInt throw.
    ''' </summary>
    Public Overloads Function GetstructLicencja(ByVal Lic As String) As structLicencja

        Dim Licencja As New structLicencja

        ' Any other length, including the empty string read from a missing file, yields the demo
        ' defaults.
        If Lic.Length <> 16 Then
            Licencja.Producent = enProducent.Demo
            Licencja.Program = enProgram.Demo
            Licencja.WersjaGL = 10
            Licencja.Wersja = 100
            Licencja.NumerProdukcji = 0
            Licencja.IleFirm = 1
            Licencja.ProgramSpec = 20
            Return Licencja
        End If

        Licencja.Producent = CType(CInt(Lic.Substring(0, 1)), enProducent)
        Licencja.Program = CType(CInt(Lic.Substring(1, 1)), enProgram)
        Licencja.WersjaGL = CInt(Lic.Substring(2, 1))
        Licencja.Wersja = CInt(Lic.Substring(3, 2))
        Licencja.NumerProdukcji = CInt(Lic.Substring(5, 5))

        ' Val returns 0 for a non-digit, so such a character gives 3 firms. Code 2 stores 0, which
        ' GetLicencjaInfo shows as unlimited.
        Select Case Val(Lic.Substring(10, 1))
            Case 0 : Licencja.IleFirm = 3

            Case 1 : Licencja.IleFirm = 50

            Case 2 : Licencja.IleFirm = 0

            Case Else : Licencja.IleFirm = 1

        End Select

        Licencja.ProgramSpec = CInt(Lic.Substring(11, 4))

        Return Licencja
    End Function

    ''' <summary>
    ''' Base path is the current directory plus the program's file name, so the four licence files
    ''' move with the working directory.
    ''' </summary>
    Private Function ProgramFileName() As String
        Dim Pth As String = My.MyApplication.CurrentDirectory()

        Dim ProgramName As String = Pth & "\" & GetFileName()
        Return ProgramName
    End Function

    Private Function Dane_FileName() As String
        Dim ProgramName As String = ProgramFileName() & ".dat"
        Return ProgramName
    End Function

    Private Function Data_FileName() As String
        Dim ProgramName As String = ProgramFileName() & ".dta"
        Return ProgramName
    End Function

    Private Function Licencja_FileName() As String
        Dim ProgramName As String = ProgramFileName() & ".lic"
        Return ProgramName
    End Function

    Private Function Aktywacja_FileName() As String
        Dim ProgramName As String = ProgramFileName() & ".act"
        Return ProgramName
    End Function

    ''' <summary>
    ''' Each program variant has its own set of licence files; an unmapped program gives an empty
    ''' name, so the files are named only by their extensions.
    ''' </summary>
    Private Function GetFileName() As String
        Select Case _programType
            Case DbManager.enProgram.Kadry, DbManager.enProgram.KadryPodatnik
                Return "KadryApplication"

            Case DbManager.enProgram.KadryMikro
                Return "KadryApplicationMikro"

            Case DbManager.enProgram.KadryPlus
                Return "KadryApplicationPlus"

            Case DbManager.enProgram.KPiR
                Return "KsiegaApplication"

            Case DbManager.enProgram.KPiRPlus
                Return "KsiegaApplicationPlus"

            Case DbManager.enProgram.Magazyn
                Return "MagazynApplication"

            Case DbManager.enProgram.MagazynPlus
                Return "MagazynApplicationPlus"

            Case DbManager.enProgram.Fakturowanie
                Return "FakturowanieApplication"

            Case DbManager.enProgram.FakturowaniePlus
                Return "FakturowanieApplicationPlus"

            Case Else
                Return ""

        End Select
    End Function

    ''' <summary>
    ''' Any read error, such as a missing file, is swallowed and returns an empty string, which
    ''' callers treat as no data.
    ''' </summary>
    Private Function GetPlikZawartosc(ByVal FileName As String) As String
        Dim Txt As String = ""
        Try
            ' Windows-1250 matches the encoding SetPlikZawartosc writes with, so Polish characters
            ' read back unchanged.
            Dim pf As TextReader = New StreamReader(FileName, System.Text.Encoding.GetEncoding("windows-1250"))
            Txt = pf.ReadToEnd
            pf.Close()
        Catch
        End Try
        Return Txt
    End Function

    ''' <summary>
    ''' Overwrites the file; unlike reading, write errors propagate to the caller.
    ''' </summary>
    Private Sub SetPlikZawartosc(ByVal FileName As String, ByVal Contents As String)
        Dim pf As TextWriter = New StreamWriter(FileName, False, System.Text.Encoding.GetEncoding("windows-1250"))
        pf.Write(Contents)
        pf.Close()
    End Sub

    Public Sub SaveDane(ByVal Value As String)
        SetPlikZawartosc(Dane_FileName(), Value)
        Dim BezpTxt As New clsCryptAES(_Key)
        ' The trial date is created only once, so registering again does not extend the 61 days.
        If Not File.Exists(Data_FileName()) Then
            SetPlikZawartosc(Data_FileName(), BezpTxt.Encrypting(Now.Date.AddDays(61).ToShortDateString()))
        End If
    End Sub

    Public Sub SaveLicencje(ByVal Value As String)
        SetPlikZawartosc(Licencja_FileName(), Value)
    End Sub

    Public Sub SaveAktywacja(ByVal Value As String)
        SetPlikZawartosc(Aktywacja_FileName(), Value)
    End Sub

    Public Function GetDane() As String
        Return GetPlikZawartosc(Dane_FileName())
    End Function

    Public Function GetLicencja() As String
        Return GetPlikZawartosc(Licencja_FileName())
    End Function

    Public Function GetLicencjaInfo() As String
        Dim Lic As structLicencja = GetstructLicencja()
        Dim Txt As String = ""
        ' An IleFirm of 0 reads as unlimited; any other value is shown as an upper limit.
        Txt = CStr("Obsługa baz (" & IIf(Lic.IleFirm = 0, "bez ograniczeń", "do " & CType(Lic.IleFirm, String)) & ")")
        Select Case _programType
            ' The employee limit from ProgramSpec is appended only for the Kadry variants.
            Case DbManager.enProgram.Kadry, DbManager.enProgram.KadryPodatnik, DbManager.enProgram.KadryPlus, DbManager.enProgram.KadryMikro
                Txt &= "; pracowników ( do" & Lic.ProgramSpec & ")"
        End Select
        Return Txt
    End Function

    Public Function GetAktywacja() As String
        Return GetPlikZawartosc(Aktywacja_FileName())
    End Function


    ''' <summary>
    ''' Recomputes the key from the .lic content followed by the .dat content. It compares that key
    ''' with the given string, or with the .act file when the string is empty. Editing the user data
    ''' or the licence therefore invalidates the activation.
    ''' </summary>
    Public Overloads Function CompareLicencjaAktywacja(Optional ByVal strAktywacja As String = "") As Boolean
        Dim Txt As String = GetPlikZawartosc(Licencja_FileName())
        Txt = Txt & GetPlikZawartosc(Dane_FileName())

        Dim aktyw As String = GenerateActivationKey(Txt)
        Dim akt2 As String
        If strAktywacja.Length > 0 Then
            akt2 = strAktywacja
        Else
            akt2 = GetPlikZawartosc(Aktywacja_FileName())
        End If


        If aktyw = akt2 Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Decrypts the .dta text and parses it with CDate under the current culture, matching the
    ''' ToShortDateString format it was written with; unparsable text throws.
    ''' </summary>
    Public Function EndDate() As Date
        Dim BezpTxt As New clsCryptAES(_Key)
        Dim Txt As String = BezpTxt.Decrypting(GetPlikZawartosc(Data_FileName()))
        Dim Dta As Date = CDate(Txt)
        Return Dta
    End Function

    ''' <summary>
    ''' Signed days from Data to the end date; for example, from the 1st to an end date on the 11th
    ''' gives 10, and a passed end date gives a negative count.
    ''' </summary>
    Public Function EndDni(ByVal Data As Date) As Integer
        Dim Ile As Integer = CInt(DateDiff(DateInterval.Day, Data, EndDate))
        Return Ile
    End Function

    Public Function LegalUser() As String
        Dim Txt As String = ""

        ' PrzekroczonyOkres matches no case and returns an empty string.
        Select Case LicencjaType()

            Case enProgramType.Demo, enProgramType.BrakInformacji
                Txt = "Wersja demonstracyjna - nielicencjonowana"

            Case enProgramType.LicencjonowanaBezAktywacji, enProgramType.Licencjonowana
                Dim str As String = GetPlikZawartosc(Dane_FileName())
                ' Multi-line user data is shown on one line, with each line break turned into ";
                ' ".
                Txt = str.Replace(vbCrLf, "; ").Trim()

            Case enProgramType.Wlamanie
                Txt = "!!!!! Wersja nielagalna !!!!!"

        End Select
        Return Txt
    End Function

    ''' <summary>
    ''' Encrypts, hashes and then converts the result with clsCryptAES under _Key, so a key depends
    ''' on both the exact text and the key.
    ''' </summary>
    Public Function GenerateActivationKey(ByVal Source As String) As String
        Dim BezpTxt As New clsCryptAES(_Key)
        Source = BezpTxt.Encrypting(Source)
        Source = BezpTxt.Hash(Source)
        Source = BezpTxt.ToStandardString(Source)
        Return Source
    End Function
End Class
