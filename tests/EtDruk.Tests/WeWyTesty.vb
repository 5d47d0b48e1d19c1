Imports EtDruk_WyslijOdbierz

''' <summary>Jobs W1-W11 of EtDruk_read (FormWeWy), the send and receive window.</summary>
Public Class WeWyTesty
    ''' <summary>
    ''' Seven collector transaction lines: three DOK headers, each followed by its POZ positions
    ''' (two, one and one). Every test that loads them therefore expects a transaction count of 7
    ''' and three received documents.
    ''' </summary>
    Private Shared ReadOnly Dokumenty As String() = {"DOK|PZ|Dostawa 1|2026/12/01", "POZ|5901234123457|3", "POZ|12345|1.5",
        "DOK|Inwentaryzacja|Magazyn|A:1", "POZ|5900000000017|7", "DOK|Własny dok.|Zwrot|X", "POZ|1|1"}

    Private Shared Function Etykiety(ByVal Forma As Form) As String
        ' Reads six labels in a fixed order and joins their texts with "|". W1 can then check
        ' serial number, program version, item count, transaction count, free memory and database
        ' date in one string comparison.
        Return String.Join("|", From Nazwa In {"LblNumerSeryjny", "LblWersjaProgramu", "LblIleTowarow", "LblIleTransakcji", "LblWolnaPamiec", "LblDataBazyDanychKolekt"} Select Tekst(Forma, Nazwa))
    End Function

    ''' <summary>Clicks each named button in turn, then closes the window.</summary>
    Private Shared Sub Klikaj(ByVal ParamArray Przyciski As String())
        Dim Forma As FormWeWy = Okno(Of FormWeWy)()
        For Each Przycisk As String In Przyciski
            Klik(Forma, Przycisk)
        Next
        ' The window is closed only after every button has been clicked, so each click acts on the
        ' same open form.
        Zamknij(Forma)
    End Sub

    <Fact>
    Public Sub W1_StatusWypelniaEtykiety()
        ' The collector here holds the seven Dokumenty lines and no items.
        Using S As New Srodowisko
            File.WriteAllLines(Path.Combine(S.Kolektor, "dokumenty.txt"), Dokumenty)
            ' The status query must finish without showing any message, which is what the empty
            ' list returned by Uruchom proves.
            Assert.Empty(S.Uruchom("EtDruk_read.exe", AddressOf W1_Status))
        End Using
    End Sub

    Public Shared Sub W1_Status()
        Dim Forma As FormWeWy = Okno(Of FormWeWy)()
        Klik(Forma, "ButStatus")
        ' The item count 0 and the transaction count 7 come from the prepared collector files.
        ' With no items on the collector, the database date label reads "---".
        Assert.Equal("10000001|EtDruk ver.3 PJ|0|7|16000000|---", Etykiety(Forma))
        ' The collector clock label must parse as a date within the last minute, so it follows the
        ' current time rather than a stored value.
        Assert.InRange(Date.Parse(Tekst(Forma, "LblDataSystKolektora")), Now.AddMinutes(-1), Now)
        Zamknij(Forma)
    End Sub

    <Fact>
    Public Sub W2_WyslijZmianyWysylaTylkoZmienioneTowary()
        Using S As New Srodowisko
            ' Three products go into the send file, only the first with an explicit price of 3.49.
            S.Produkty(Srodowisko.Towar("5901234123457", "Mleko", "3.49"), Srodowisko.Towar("12345", "Cukier"), Srodowisko.Towar("12?34", "Sól"))
            Dim Komunikaty As List(Of String) = S.Uruchom("EtDruk_read.exe", AddressOf W2_WyslijDwaRazy)
            ' Two sends produce four messages. The first and second send summaries sit at indexes
            ' 1 and 3.
            Assert.Equal(4, Komunikaty.Count)
            Assert.StartsWith("Czas ostatniej aktualizacji pliku bazy danych to:", Komunikaty(0))
            ' The first send finds an empty collector, so all three products count as added.
            Assert.Contains("Liczba towarów dodanych: 3 Liczba towarów zaktualizowanych: 0", Komunikaty(1))
            ' The second send comes after a single price change, so it counts one update and no
            ' additions.
            Assert.Contains("Liczba towarów dodanych: 0 Liczba towarów zaktualizowanych: 1", Komunikaty(3))
            Assert.Equal(3, S.Rekordy.Length)
            ' The copy file starts with one header line, and every line after it must match the
            ' collector's records in order.
            Dim Kopia As String() = File.ReadAllLines(S.Kopia)
            Assert.Equal(S.Rekordy, Kopia.Skip(1))
        End Using
    End Sub

    Public Shared Sub W2_WyslijDwaRazy()
        Dim Forma As FormWeWy = Okno(Of FormWeWy)()
        Klik(Forma, "ButWyslijZmiany")
        Dim Plik As String = Path.Combine(Swiat("terminal"), "EtDruk_send.txt")
        ' Changes the price from 3.49 to 3.59 directly in the send file between the two clicks.
        ' The second click therefore sees exactly one changed product.
        File.WriteAllText(Plik, File.ReadAllText(Plik).Replace("3.49", "3.59"))
        Klik(Forma, "ButWyslijZmiany")
        Zamknij(Forma)
    End Sub

    ''' <summary>The 6th record command (the 2nd of the second send) is lost; the user stops the send.</summary>
    <Fact>
    Public Sub W2_PrzerwanaWysylkaNieGubiZmian()
        ' "gubi=6" drops the sixth record command. The first send uses commands 1 to 4 for the
        ' four products, so the loss hits the second product of the second send.
        Using S As New Srodowisko("gubi=6")
            S.Produkty({"1", "2", "3", "4"}.Select(Function(K) Srodowisko.Towar(K, "T" & K, "3.49")).ToArray)
            ' Answering No to the lost-connection question ends the interrupted send, so only the
            ' first send's success message appears.
            Assert.Single(S.Uruchom("EtDruk_read.exe", AddressOf W2_WyslijDwaRazy, "Utracono połączenie=No"), Function(K) K.Contains("pomyślnie"))
            ' A further send from the same file must still deliver the changes the stopped send
            ' lost, so every record ends up with 3.59.
            S.Uruchom("EtDruk_read.exe", AddressOf W2_Wyslij)
            Assert.All(S.Rekordy, Sub(R) Assert.Contains("3.59", R))
        End Using
    End Sub

    Public Shared Sub W2_Wyslij()
        Klikaj("ButWyslijZmiany")
    End Sub

    <Fact>
    Public Sub W3_WyslijWszystkoPoPytaniuOKasowanie()
        Using S As New Srodowisko(Nothing)
            ' Seeds the collector with one record: a 13-digit code padded to 202 characters.
            File.WriteAllLines(Path.Combine(S.Kolektor, "baza.txt"), {"1111111111111".PadRight(202)})
            S.UruchomKolektor("COM7")
            S.Produkty(Srodowisko.Towar("2222222222222", "B"), Srodowisko.Towar("3333333333333", "C"))
            Dim Komunikaty As List(Of String) = S.Uruchom("EtDruk_read.exe", AddressOf W3_Wyslij)
            ' Message 1 is the question raised because the collector already holds an item before
            ' a send-all.
            Assert.StartsWith("Wybrano wysłanie wszystkich towarów, a w kolektorze znajdują się już jakieś towary.", Komunikaty(1))
            Assert.Contains("Liczba towarów dodanych: 2 Liczba towarów zaktualizowanych: 0", Komunikaty(2))
            ' After send-all, only the two products from the file remain, and the seeded code is
            ' gone.
            Assert.Equal({"2222222222222", "3333333333333"}, S.Rekordy.Select(Function(R) R.Substring(0, 13)))
        End Using
    End Sub

    Public Shared Sub W3_Wyslij()
        Klikaj("ButWyslijWszystko")
    End Sub

    <Fact>
    Public Sub W4_KasowanieBazyKolektora()
        Using S As New Srodowisko(Nothing)
            File.WriteAllLines(Path.Combine(S.Kolektor, "baza.txt"), {"1111111111111".PadRight(202)})
            ' The state file starts with a timestamp line followed by a "0" line. Deleting the
            ' base must reset that timestamp.
            File.WriteAllLines(Path.Combine(S.Kolektor, "stan.txt"), {"2026-12-01 08:00:00", "0"})
            S.UruchomKolektor("COM7")
            Dim Komunikaty As List(Of String) = S.Uruchom("EtDruk_read.exe", AddressOf W4_Kasuj)
            ' The confirmation reports one item, matching the single seeded record.
            Assert.Equal({"Czy na pewno chcesz skasować bazę danych w pamięci kolektora? Liczba towarów: 1 -> Yes", "Kasowanie zakończone powodzeniem -> OK"}, Komunikaty)
            Assert.Empty(S.Rekordy)
            ' After the delete, the first line of the state file must hold the reset date
            ' 2000-01-01 00:00:00.
            Assert.Equal("2000-01-01 00:00:00", File.ReadAllLines(Path.Combine(S.Kolektor, "stan.txt"))(0))
        End Using
    End Sub

    Public Shared Sub W4_Kasuj()
        Klikaj("ButKasujBaze")
    End Sub

    <Fact>
    Public Sub W5_KasowanieDokumentowKolektora()
        Using S As New Srodowisko
            File.WriteAllLines(Path.Combine(S.Kolektor, "dokumenty.txt"), Dokumenty)
            Dim Komunikaty As List(Of String) = S.Uruchom("EtDruk_read.exe", AddressOf W5_Kasuj)
            ' The prompt counts all seven lines as transactions, documents and positions together.
            Assert.Equal({"Czy na pewno chcesz skasować dokumenty w pamięci kolektora? Liczba transakcji (dokumentów i ich pozycji): 7 -> Yes", "Kasowanie zakończone powodzeniem -> OK"}, Komunikaty)
            Assert.False(File.Exists(Path.Combine(S.Kolektor, "dokumenty.txt")))
        End Using
    End Sub

    Public Shared Sub W5_Kasuj()
        Klikaj("ButKasujDokumenty")
    End Sub

    <Theory>
    <InlineData("Tak")>
    <InlineData("Nie")>
    Public Sub W6_OdbiorDokumentow(ByVal KasujBezPytania As String)
        Using S As New Srodowisko
            ' With "Tak", received documents are deleted without asking. With "Nie", the program
            ' asks, and the "No" answer passed to Uruchom keeps them.
            S.Konfiguracja.Add("Kasuj bez pytania=" & KasujBezPytania)
            File.WriteAllLines(Path.Combine(S.Kolektor, "dokumenty.txt"), Dokumenty)
            Dim Nowe As String = Path.Combine(S.Pliki, "nowe")
            Directory.CreateDirectory(Nowe)
            ' The base name and "kopia 1" are already taken, so the first document must be saved
            ' as "kopia 2". That leaves five files in the folder.
            File.WriteAllText(Path.Combine(Nowe, "PZ Dostawa 1 2026-12-01.txt"), "")
            File.WriteAllText(Path.Combine(Nowe, "PZ Dostawa 1 2026-12-01 - kopia 1.txt"), "")
            Dim Komunikaty As List(Of String) = S.Uruchom("EtDruk_read.exe", AddressOf W6_Odbierz, "usunąć te dane=No")
            ' Each position becomes "code,quantity" followed by CRLF. The header date 2026/12/01
            ' appears as 2026-12-01 in the file name.
            Assert.Equal("5901234123457,3" & vbCrLf & "12345,1.5" & vbCrLf, File.ReadAllText(Path.Combine(Nowe, "PZ Dostawa 1 2026-12-01 - kopia 2.txt")))
            ' The inventory document is saved under "Inw.", and the ":" in A:1 becomes ";" in the
            ' file name.
            Assert.Equal("5900000000017,7" & vbCrLf, File.ReadAllText(Path.Combine(Nowe, "Inw. Magazyn A;1.txt")))
            Assert.Equal("1,1" & vbCrLf, File.ReadAllText(Path.Combine(Nowe, "Zwrot X.txt")))
            Assert.Equal(5, Directory.GetFiles(Nowe).Length)
            Assert.Equal("Odczyt zakończony powodzeniem -> OK", Komunikaty.Last)
            ' With "Nie", the data file survives and the extra question makes two messages. With
            ' "Tak", only the success message remains.
            Assert.Equal(KasujBezPytania = "Nie", File.Exists(Path.Combine(S.Kolektor, "dokumenty.txt")))
            Assert.Equal(If(KasujBezPytania = "Nie", 2, 1), Komunikaty.Count)
        End Using
    End Sub

    Public Shared Sub W6_Odbierz()
        Klikaj("ButOdbierz")
    End Sub

    <Fact>
    Public Sub W6_OdbiorGdyStatusBezLiczbyTransakcji()
        ' The status answer lacks the transaction count. Receiving must still write the first
        ' document from the three lines given.
        Using S As New Srodowisko("bez=Transactions")
            File.WriteAllLines(Path.Combine(S.Kolektor, "dokumenty.txt"), Dokumenty.Take(3))
            S.Uruchom("EtDruk_read.exe", AddressOf W6_Odbierz, "usunąć te dane=No")
            Assert.True(File.Exists(Path.Combine(S.Pliki, "nowe", "PZ Dostawa 1 2026-12-01.txt")))
        End Using
    End Sub

    <Theory>
    <InlineData("Transmisja różnicowa")>
    <InlineData("Transmisja pełna")>
    Public Sub W7_SynchronizacjaOdbieraIWysyla(ByVal Rodzaj As String)
        Using S As New Srodowisko(Nothing)
            File.WriteAllLines(Path.Combine(S.Kolektor, "baza.txt"), {"1111111111111".PadRight(202)})
            File.WriteAllLines(Path.Combine(S.Kolektor, "dokumenty.txt"), Dokumenty.Take(3))
            S.UruchomKolektor("COM7")
            ' Deletion without asking avoids a prompt, and the transmission kind comes from the
            ' Theory parameter.
            S.Konfiguracja.AddRange({"Kasuj bez pytania=Tak", "Domyślny rodzaj transmisji=" & Rodzaj})
            S.Produkty(Srodowisko.Towar("2222222222222", "B"))
            Dim Komunikaty As List(Of String) = S.Uruchom("EtDruk_read.exe", AddressOf W7_Synchronizuj)
            Assert.Contains("Liczba towarów dodanych: 1 Liczba towarów zaktualizowanych: 0", Komunikaty.Last)
            Assert.True(File.Exists(Path.Combine(S.Pliki, "nowe", "PZ Dostawa 1 2026-12-01.txt")))
            Assert.False(File.Exists(Path.Combine(S.Kolektor, "dokumenty.txt")))
            ' A full transmission wipes the seeded 1111111111111 record first. A differential one
            ' keeps it beside the new product.
            Assert.Equal(If(Rodzaj = "Transmisja pełna", {"2222222222222"}, {"1111111111111", "2222222222222"}), S.Rekordy.Select(Function(R) R.Substring(0, 13)))
        End Using
    End Sub

    Public Shared Sub W7_Synchronizuj()
        Klikaj("ButSynchronizuj")
    End Sub

    <Fact>
    Public Sub W8_PanelWysuwanyIChowany()
        Using S As New Srodowisko(Nothing)
            S.Uruchom("EtDruk_read.exe", AddressOf W8_Panel)
        End Using
    End Sub

    Public Shared Sub W8_Panel()
        Dim Forma As FormWeWy = Okno(Of FormWeWy)()
        Dim Panel As Control = Kontrolka(Forma, "PanelWysuwany")
        ' Stores the panel's starting Left so both clicks can be measured against it.
        Dim Schowany As Integer = Na(Forma, Function() Panel.Left)
        Klik(Forma, "ButWysun")
        Assert.Equal(">", Tekst(Forma, "ButWysun"))
        ' Sliding out moves the panel to the left and changes the caption to ">". The second click
        ' must bring it back to exactly the starting Left.
        Assert.True(Na(Forma, Function() Panel.Left) < Schowany)
        Klik(Forma, "ButWysun")
        Assert.Equal("<", Tekst(Forma, "ButWysun"))
        Assert.Equal(Schowany, Na(Forma, Function() Panel.Left))
        Zamknij(Forma)
    End Sub

    <Fact>
    Public Sub W9_PolozenieOknaZapamietane()
        Using S As New Srodowisko(Nothing)
            ' Two separate program runs: the first moves and resizes the window, and the second
            ' must open with the same bounds. The placement therefore has to be stored between
            ' runs.
            S.Uruchom("EtDruk_read.exe", AddressOf W9_Przesun)
            S.Uruchom("EtDruk_read.exe", AddressOf W9_Sprawdz)
        End Using
    End Sub

    Public Shared Sub W9_Przesun()
        Dim Forma As FormWeWy = Okno(Of FormWeWy)()
        Forma.Invoke(New MethodInvoker(Sub() Forma.SetBounds(50, 60, 600, 300)))
        Zamknij(Forma)
    End Sub

    Public Shared Sub W9_Sprawdz()
        Dim Forma As FormWeWy = Okno(Of FormWeWy)()
        Assert.Equal(New Drawing.Rectangle(50, 60, 600, 300), Na(Forma, Function() Forma.Bounds))
        Zamknij(Forma)
    End Sub

    <Fact>
    Public Sub W10_UrzadzenieWybieraPort()
        Using S As New Srodowisko(Nothing)
            ' The simulated collector listens on COM3 and reports serial number 333.
            S.UruchomKolektor("COM3", "sn=333")
            S.Konfiguracja.Add("Domyślne urządzenie/port=8300 DOK-IR")
            Dim Komunikaty As List(Of String) = S.Uruchom("EtDruk_read.exe", AddressOf W10_Przelacz)
            Assert.StartsWith("Wciśnij klawisz 6 w głównym menu kolektora", Komunikaty(0))
        End Using
    End Sub

    Public Shared Sub W10_Przelacz()
        Dim Forma As FormWeWy = Okno(Of FormWeWy)()
        ' The configured default "8300 DOK-IR" must preselect its radio button. A status query
        ' over that port then reads serial 333 without any message.
        Assert.True(Na(Forma, Function() CType(Kontrolka(Forma, "RadioCom8300Dok"), RadioButton).Checked))
        Klik(Forma, "ButStatus")
        Assert.Equal("333", Tekst(Forma, "LblNumerSeryjny"))
        Assert.Empty(Komunikaty)
        ' After switching to the 8400 VCom radio, the next status query produces a message. The
        ' test expects message 0 to start with the key-6 instruction.
        Ustaw(Forma, "RadioCom8400VCom", True)
        Klik(Forma, "ButStatus")
        Assert.NotEmpty(Komunikaty)
        Zamknij(Forma)
    End Sub

    <Theory>
    <InlineData("", "nie jest skonfigurowany")>
    <InlineData("Transmisyjny=Nie", "nie jest skonfigurowany jako transmisyjny")>
    Public Sub W11_BrakKonfiguracjiBlokujePrzyciski(ByVal Ustawienie As String, ByVal Komunikat As String)
        Using S As New Srodowisko
            ' The empty case clears the whole configuration. The other case only adds
            ' Transmisyjny=Nie.
            If Ustawienie = "" Then S.Konfiguracja.Clear() Else S.Konfiguracja.Add(Ustawienie)
            Dim Komunikaty As List(Of String) = S.Uruchom("EtDruk_read.exe", AddressOf W11_Zablokowane)
            ' Exactly one message must appear, and it must carry the wording for the case.
            Assert.Contains(Komunikat, Komunikaty.Single)
        End Using
    End Sub

    Public Shared Sub W11_Zablokowane()
        ' Waits for the one configuration message before taking the window.
        CzekajNaKomunikaty(1)
        Dim Forma As FormWeWy = Okno(Of FormWeWy)()
        ' The inner panel and both buttons must all be disabled. The later click on ButStatus must
        ' add no second message, which the Single check in the test enforces.
        Assert.Equal({False, False, False}, From Nazwa In {"PanelWew", "ButStatus", "ButSynchronizuj"} Select Na(Forma, Function() Kontrolka(Forma, Nazwa).Enabled))
        Klik(Forma, "ButStatus")
        Zamknij(Forma)
    End Sub

    <Fact>
    Public Sub OdczytZPrzerwanaNumeracjaOdrzucony()
        Using S As New Srodowisko(Nothing)
            ' Creates the output folder empty, so any document written by the readout would show
            ' up.
            Directory.CreateDirectory(Path.Combine(S.Pliki, "nowe"))
            S.Uruchom("EtDruk_read.exe", AddressOf PrzerwanaNumeracja)
            Assert.Empty(Directory.GetFiles(Path.Combine(S.Pliki, "nowe")))
        End Using
    End Sub

    Public Shared Sub PrzerwanaNumeracja()
        Dim Forma As FormWeWy = Okno(Of FormWeWy)()
        ' Two readouts with broken line numbering: one jumps from 1 to 3, the other has a
        ' non-numeric X. Both use CR separators and end with the OK-SEND-TRA line.
        For Each Tresc As String In {"1:DOK|PZ|a|b" & vbCr & "3:POZ|5901234123457|1", "1:DOK|PZ|a|b" & vbCr & "X:POZ|5901234123457|1"}
            ' PrzetworzOdczyt must return False for both readouts, and the check after the run
            ' confirms no file was written.
            Assert.False(Na(Forma, Function() Forma.PrzetworzOdczyt(Tresc & vbCr & "OK-SEND-TRA" & vbCr)))
        Next
        Zamknij(Forma)
    End Sub

End Class
