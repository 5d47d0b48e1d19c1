Imports System.Text
Imports EtDruk_Konfig
Imports Microsoft.Win32

''' <summary>Jobs K1-K7 of EtDrukKonfig (FormKonfig), the configuration dialog.</summary>
Public Class KonfigTesty
    ''' <summary>
    ''' Registry lines in Pilot's "name=value" form. K1 writes them before a run and expects the
    ''' dialog to show them. K2 reads back the same names in this order, so its expected array must
    ''' keep the same positions. Transmisyjny=Nie is what makes K1 expect the port and option
    ''' controls disabled.
    ''' </summary>
    Private Shared ReadOnly Zapisane As String() = {"Katalog Plików=/sieć/pliki", "Katalog transmisji z kolektorem danych=/sieć/terminal", "Transmisyjny=Nie",
        "Numer portu Com dla 8300 RS-232=2", "Numer portu Com dla 8300 DOK-IR=4", "Numer portu Com dla 8400 Bluetooth=6", "Numer portu Com dla 8400 VCOM=8",
        "Domyślne urządzenie/port=8300 DOK-IR", "Kasuj bez pytania=Nie", "Domyślny rodzaj transmisji=Transmisja pełna"}

    ''' <summary>What the dialog shows: folders, port numbers, device, options, and which controls are enabled.</summary>
    Public Shared Function Stan(ByVal Forma As Form) As String
        ' Joins three parts with "|". The first is the six text values. The second is the names of
        ' the checked radio buttons and check boxes, in the listed order; unchecked ones drop out,
        ' so this part's length varies. The third is Enabled of the two groups and the test
        ' button. Checked is read through reflection on whatever control type Kontrolka returns.
        ' Everything runs on the window's thread through Na. For example, an empty files folder
        ' makes the string start with a bare "|".
        Return Na(Forma, Function() String.Join("|", From Nazwa In {"TextKatalogDlaPlikow", "TextKatalogTransmisjiZKolektorem", "NumerCom8300RS", "NumerCom8300Dok", "NumerCom8400Bt", "NumerCom8400VCom"} Select Kontrolka(Forma, Nazwa).Text) & "|" &
            String.Join("|", From Nazwa In {"RadioCom8300RS", "RadioCom8300Dok", "RadioCom8400Bt", "RadioCom8400VCom", "RadioTransmisjaRoznicowa", "CheckKasujBezPytania", "CheckKompTransmis"} Where Kontrolka(Forma, Nazwa).GetType.GetProperty("Checked").GetValue(Kontrolka(Forma, Nazwa)) Select Nazwa) & "|" &
            String.Join("|", From Nazwa In {"GroupCom", "GroupOpcje", "ButTestCom"} Select Kontrolka(Forma, Nazwa).Enabled))
    End Function

    ''' <summary>
    ''' Reads from the key that Pilot creates and fills before the program starts. It runs inside
    ''' the program's process, so it sees the registry under that run's HOME. A missing value gives
    ''' Nothing, which K7 relies on.
    ''' </summary>
    Private Shared Function Rejestr(ByVal Nazwa As String) As String
        Using Klucz As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\PELRIMEX\\EtDruk - KC-Firma\\Konfiguracja")
            Return Klucz.GetValue(Nazwa)
        End Using
    End Function

    <Fact>
    Public Sub K1_OdczytUstawienZRejestruIDomyslnych()
        Using S As New Srodowisko(Nothing)
            S.Konfiguracja.Clear()
            S.Uruchom("EtDrukKonfig.exe", AddressOf K1_Domyslne)
            S.Konfiguracja.AddRange(Zapisane)
            S.Uruchom("EtDrukKonfig.exe", AddressOf K1_Zapisane)
        End Using
    End Sub

    Public Shared Sub K1_Domyslne()
        Dim Forma As FormKonfig = Okno(Of FormKonfig)()
        Assert.Equal("|C:\KC-Firma\Terminal|1|3|5|7|RadioCom8400VCom|RadioTransmisjaRoznicowa|CheckKasujBezPytania|CheckKompTransmis|True|True|True", Stan(Forma))
        Zamknij(Forma)
    End Sub

    Public Shared Sub K1_Zapisane()
        Dim Forma As FormKonfig = Okno(Of FormKonfig)()
        ' With Transmisyjny=Nie the transmitting-computer box is unchecked, so all three Enabled
        ' values are False. "Nie" for deleting and "Transmisja pełna" leave only the DOK-IR radio
        ' among the checked names.
        Assert.Equal("/sieć/pliki|/sieć/terminal|2|4|6|8|RadioCom8300Dok|False|False|False", Stan(Forma))
        Zamknij(Forma)
    End Sub

    <Fact>
    Public Sub K2_ZapisWszystkichUstawien()
        Using S As New Srodowisko(Nothing)
            ' The save writes into the shared HOME's registry. Clearing Konfiguracja before
            ' EtDruk_read means Pilot writes nothing over it, so the device the reader shows can
            ' only come from what the dialog saved.
            S.Uruchom("EtDrukKonfig.exe", AddressOf K2_Zapisz)
            S.Konfiguracja.Clear()
            S.Uruchom("EtDruk_read.exe", AddressOf K2_Odczytaj)
        End Using
    End Sub

    Public Shared Sub K2_Zapisz()
        Dim Forma As FormKonfig = Okno(Of FormKonfig)()
        Ustaw(Forma, "TextKatalogDlaPlikow", "/sieć/pliki")
        Ustaw(Forma, "NumerCom8300RS", 2)
        Ustaw(Forma, "NumerCom8300Dok", 4)
        Ustaw(Forma, "NumerCom8400Bt", 6)
        Ustaw(Forma, "NumerCom8400VCom", 8)
        Ustaw(Forma, "RadioCom8300Dok", True)
        Ustaw(Forma, "RadioTransmisjaPełna", True)
        Ustaw(Forma, "CheckKasujBezPytania", False)
        Klik(Forma, "ButZapisz")
        ' Saving closes the window. The expected list lines up with Zapisane by name. The terminal
        ' folder and Transmisyjny=Tak come unchanged from the world's base configuration, since
        ' the scenario never touches them.
        Assert.True(Forma.IsDisposed)
        Assert.Equal({"/sieć/pliki", Swiat("terminal"), "Tak", "2", "4", "6", "8", "8300 DOK-IR", "Nie", "Transmisja pełna"},
                     Zapisane.Select(Function(L) Rejestr(L.Split("="c)(0))))
    End Sub

    Public Shared Sub K2_Odczytaj()
        Dim Forma As EtDruk_WyslijOdbierz.FormWeWy = Okno(Of EtDruk_WyslijOdbierz.FormWeWy)()
        Assert.True(Na(Forma, Function() CType(Kontrolka(Forma, "RadioCom8300Dok"), RadioButton).Checked))
        Zamknij(Forma)
    End Sub

    <Fact>
    Public Sub K3_ZapisInstalujeProgramyKomunikacyjne()
        Using S As New Srodowisko(Nothing)
            ' Saving into an existing transmission folder shows no message and copies both
            ' communication programs there byte for byte.
            Assert.Empty(S.Uruchom("EtDrukKonfig.exe", AddressOf Zapisz))
            For Each Program As String In {"EtDruk_read.exe", "EtDruk_send.exe"}
                Assert.Equal(File.ReadAllBytes(Path.Combine(Srodowisko.Programy, Program)), File.ReadAllBytes(Path.Combine(S.Terminal, Program)))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Shared scenario: one click on save, with any question the dialog asks afterwards answered by
    ''' Pilot.
    ''' </summary>
    Public Shared Sub Zapisz()
        Klik(Okno(Of FormKonfig), "ButZapisz")
    End Sub

    <Fact>
    Public Sub K3_InnaWersjaPodmienianaTaSamaZostaje()
        Using S As New Srodowisko(Nothing)
            Dim Czytaj As Byte() = File.ReadAllBytes(Path.Combine(Srodowisko.Programy, "EtDruk_read.exe"))
            ' The sending program gets one extra zero byte, so its bytes differ while its version
            ' resource does not.
            Dim Wysylaj As Byte() = File.ReadAllBytes(Path.Combine(Srodowisko.Programy, "EtDruk_send.exe")).Concat({CByte(0)}).ToArray
            Dim Stara As Byte() = Czytaj.Clone
            Dim Wersja As Byte() = Encoding.Unicode.GetBytes("1.0.0.0")
            For i As Integer = 0 To Stara.Length - Wersja.Length
                If Stara.Skip(i).Take(Wersja.Length).SequenceEqual(Wersja) Then Encoding.Unicode.GetBytes("9.1.0.0").CopyTo(Stara, i)
            Next
            File.WriteAllBytes(Path.Combine(S.Terminal, "EtDruk_read.exe"), Stara)
            File.WriteAllBytes(Path.Combine(S.Terminal, "EtDruk_send.exe"), Wysylaj)
            Assert.Equal("9.1.0.0", FileVersionInfo.GetVersionInfo(Path.Combine(S.Terminal, "EtDruk_read.exe")).FileVersion)
            ' After saving, the reader with the other version is put back to the shipped bytes.
            ' The sender, which differs only in bytes, is left as it was.
            Assert.Empty(S.Uruchom("EtDrukKonfig.exe", AddressOf Zapisz))
            Assert.Equal(Czytaj, File.ReadAllBytes(Path.Combine(S.Terminal, "EtDruk_read.exe")))
            Assert.Equal(Wysylaj, File.ReadAllBytes(Path.Combine(S.Terminal, "EtDruk_send.exe")))
        End Using
    End Sub

    <Theory>
    <InlineData("Yes")>
    <InlineData("No")>
    Public Sub K3_InnyProgramPodmienianyPoPytaniu(ByVal Odpowiedz As String)
        Using S As New Srodowisko(Nothing)
            Dim Inny As Byte() = File.ReadAllBytes(Path.Combine(Srodowisko.Programy, "EtDrukKonfig.exe"))
            ' Another program's bytes under the reader's name make the dialog ask once whether to
            ' replace the programs. Yes installs both shipped programs; No leaves the reader as it
            ' was and writes no sender.
            File.WriteAllBytes(Path.Combine(S.Terminal, "EtDruk_read.exe"), Inny)
            Assert.Contains("zainstalowane są inne programy komunikacyjne", S.Uruchom("EtDrukKonfig.exe", AddressOf Zapisz, "inne programy=" & Odpowiedz).Single)
            Dim Zainstalowane As Boolean = Odpowiedz = "Yes"
            Assert.Equal(Zainstalowane, File.ReadAllBytes(Path.Combine(S.Terminal, "EtDruk_read.exe")).SequenceEqual(File.ReadAllBytes(Path.Combine(Srodowisko.Programy, "EtDruk_read.exe"))))
            Assert.Equal(Zainstalowane, File.Exists(Path.Combine(S.Terminal, "EtDruk_send.exe")))
        End Using
    End Sub

    <Fact>
    Public Sub K3_BrakFolderuTransmisjiOstrzega()
        Using S As New Srodowisko(Nothing)
            ' Without the transmission folder, saving gives a single warning about it.
            Directory.Delete(S.Terminal)
            Assert.Contains("nie istnieje. Sprawdź lokalizację folderu transmisji", S.Uruchom("EtDrukKonfig.exe", AddressOf Zapisz).Single)
        End Using
    End Sub

    <Fact>
    Public Sub K4_WskazanieFolderow()
        Using S As New Srodowisko(Nothing)
            ' One file makes the files folder non-empty, and clearing Konfiguracja leaves both
            ' text boxes at their defaults. The "=No" answer is used once, so the two expected
            ' messages come from asking twice about the same folder.
            File.WriteAllText(Path.Combine(S.Pliki, "plik.txt"), "")
            S.Konfiguracja.Clear()
            Dim Komunikaty As List(Of String) = S.Uruchom("EtDrukKonfig.exe", AddressOf K4_Wskaz, "zawiera jakieś pliki=No")
            Assert.Equal(2, Komunikaty.Count)
            Assert.All(Komunikaty, Sub(K) Assert.Contains("Wskazany katalog zawiera jakieś pliki.", K))
        End Using
    End Sub

    Public Shared Sub K4_Wskaz()
        Dim Forma As FormKonfig = Okno(Of FormKonfig)()
        ' The first pick is declined and the box stays empty. The second pick gets Pilot's default
        ' Yes to a question and is taken. The empty transmission folder is accepted without any
        ' message.
        WskazFolder(Forma, "ButWskazKatalogPlikow", Swiat("pliki"))
        Assert.Equal("", Tekst(Forma, "TextKatalogDlaPlikow"))
        WskazFolder(Forma, "ButWskazKatalogPlikow", Swiat("pliki"))
        Assert.Equal(Swiat("pliki"), Tekst(Forma, "TextKatalogDlaPlikow"))
        WskazFolder(Forma, "ButWskazKatalogTransmisjiZKolektorem", Swiat("terminal"))
        Assert.Equal(Swiat("terminal"), Tekst(Forma, "TextKatalogTransmisjiZKolektorem"))
        Klik(Forma, "ButAnuluj")
    End Sub

    <Fact>
    Public Sub K5_TestPolaczeniaZKolektorem()
        Using S As New Srodowisko
            S.InneUrzadzenie("COM1", "pty,raw,echo=0")
            S.InneUrzadzenie("COM3", "SYSTEM:head -c 7 >/dev/null; printf OK-STATUS; cat >/dev/null")
            S.InneUrzadzenie("COM5", "EXEC:cat")
            Dim Komunikaty As List(Of String) = S.Uruchom("EtDrukKonfig.exe", AddressOf K5_Testuj)
            Assert.Equal(4, Komunikaty.Count)
            Assert.StartsWith("Brak komunikacji z kolektorem", Komunikaty(0))
            Assert.StartsWith("OK-STATUS ->", Komunikaty(1))
            Assert.StartsWith("Nie rozpoznane urządzenie", Komunikaty(2))
            Assert.StartsWith("S/N:10000001 Program:EtDruk ver.3 PJ Records DB:0 Transactions:0", Komunikaty(3))
            Assert.Contains("OK-STATUS", Komunikaty(3))
        End Using
    End Sub

    Public Shared Sub K5_Testuj()
        Dim Forma As FormKonfig = Okno(Of FormKonfig)()
        For Each Urzadzenie As String In {"RadioCom8300RS", "RadioCom8300Dok", "RadioCom8400Bt", "RadioCom8400VCom"}
            ' Klik waits on the window's thread, so each test and its message box end before the
            ' next device is chosen.
            Ustaw(Forma, Urzadzenie, True)
            Klik(Forma, "ButTestCom")
        Next
        Klik(Forma, "ButAnuluj")
    End Sub

    <Fact>
    Public Sub K6_KomputerTransmisyjnyWlaczaOpcjePortow()
        Using S As New Srodowisko(Nothing)
            S.Uruchom("EtDrukKonfig.exe", AddressOf K6_Przelacz)
        End Using
    End Sub

    Public Shared Sub K6_Przelacz()
        Dim Forma As FormKonfig = Okno(Of FormKonfig)()
        ' The transmitting-computer box alone drives the last three Enabled values; EndsWith keeps
        ' the check apart from the rest of the state.
        Ustaw(Forma, "CheckKompTransmis", False)
        Assert.EndsWith("|False|False|False", Stan(Forma))
        Ustaw(Forma, "CheckKompTransmis", True)
        Assert.EndsWith("|CheckKompTransmis|True|True|True", Stan(Forma))
        Klik(Forma, "ButAnuluj")
    End Sub

    <Fact>
    Public Sub K7_AnulujZamykaBezZapisu()
        Using S As New Srodowisko(Nothing)
            S.Uruchom("EtDrukKonfig.exe", AddressOf K7_Anuluj)
        End Using
    End Sub

    Public Shared Sub K7_Anuluj()
        Dim Forma As FormKonfig = Okno(Of FormKonfig)()
        Ustaw(Forma, "CheckKompTransmis", False)
        ' Cancelling closes the window but writes nothing. Transmisyjny still holds the Tak that
        ' Pilot wrote, and the device value, never in the base configuration, stays absent.
        Klik(Forma, "ButAnuluj")
        Assert.True(Forma.IsDisposed)
        Assert.Equal("Tak", Rejestr("Transmisyjny"))
        Assert.Null(Rejestr("Domyślne urządzenie/port"))
    End Sub

    <Fact>
    Public Sub ZlyNumerPortuDajeDomyslny()
        Using S As New Srodowisko(Nothing)
            ' Only the RS-232 value is accepted. The non-numeric value, 150, and the missing VCom
            ' entry fall back to 3, 5 and 7, while both folders come from the world's base lines.
            S.Konfiguracja.AddRange({"Numer portu Com dla 8300 RS-232=2", "Numer portu Com dla 8300 DOK-IR=abc", "Numer portu Com dla 8400 Bluetooth=150"})
            S.Uruchom("EtDrukKonfig.exe", AddressOf ZlyNumerPortu)
        End Using
    End Sub

    Public Shared Sub ZlyNumerPortu()
        Dim Forma As FormKonfig = Okno(Of FormKonfig)()
        Assert.StartsWith(Swiat("pliki") & "|" & Swiat("terminal") & "|2|3|5|7|RadioCom8400VCom|", Stan(Forma))
        Zamknij(Forma)
    End Sub

End Class
