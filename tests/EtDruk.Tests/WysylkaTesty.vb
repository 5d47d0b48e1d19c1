''' <summary>Jobs S1-S7 of EtDruk_send (Form1): one transmission, then the program exits.</summary>
Public Class WysylkaTesty

    <Fact>
    Public Sub S1_WysylkaRoznicowaWysylaTylkoZmienioneTowary()
        Using S As New Srodowisko
            Dim Towary As String() = {Srodowisko.Towar("5901234123457", "Mleko", "3.49"), Srodowisko.Towar("12345", "Cukier"), Srodowisko.Towar("12?34", "Sól")}
            S.Produkty(Towary)
            ' The first run finds no records and adds all three products.
            Assert.Contains("Liczba towarów dodanych: 3", S.Uruchom("EtDruk_send.exe").Last)
            ' Only the price of the first product changes, from 3.49 to 3.59.
            Towary(0) = Srodowisko.Towar("5901234123457", "Mleko", "3.59")
            S.Produkty(Towary)
            Dim Komunikaty As List(Of String) = S.Uruchom("EtDruk_send.exe")
            ' The second run sends just that product as an update. The collector still holds three
            ' records, and the first carries 3.59.
            Assert.Contains("Liczba towarów dodanych: 0 Liczba towarów zaktualizowanych: 1", Komunikaty.Last)
            Assert.Equal(3, S.Rekordy.Length)
            Assert.Contains("3.59", S.Rekordy(0))
            Dim Kopia As String() = File.ReadAllLines(S.Kopia)
            ' The copy's header must equal the first line of the collector's state file, and its
            ' remaining lines must equal the records.
            Assert.Equal(File.ReadAllLines(Path.Combine(S.Kolektor, "stan.txt"))(0), Kopia(0))
            Assert.Equal(S.Rekordy, Kopia.Skip(1))
        End Using
    End Sub

    ''' <summary>The 6th record command (the 2nd of the second run) is lost; the user stops the send.</summary>
    <Fact>
    Public Sub S1_PrzerwanaWysylkaNieGubiZmian()
        ' "gubi=6": the first run sends four records, so the sixth command is the second record of
        ' the second run.
        Using S As New Srodowisko("gubi=6")
            Dim Towary As String() = {"1", "2", "3", "4"}.Select(Function(K) Srodowisko.Towar(K, "T" & K)).ToArray
            S.Produkty(Towary)
            S.Uruchom("EtDruk_send.exe")
            ' Raises every price text from 1.00 to 2.00, so all four products count as changed.
            S.Produkty(Towary.Select(Function(T) T.Replace("1.00", "2.00")).ToArray)
            ' Answering No to the lost-connection question ends the run without any success
            ' message.
            Assert.DoesNotContain(S.Uruchom("EtDruk_send.exe", Odpowiedzi:="Utracono połączenie=No"), Function(K) K.Contains("pomyślnie"))
            S.Uruchom("EtDruk_send.exe")
            ' A third run with the same file must deliver what the stopped run lost, so every
            ' record shows 2.00.
            Assert.All(S.Rekordy, Sub(R) Assert.Contains("2.00", R))
        End Using
    End Sub

    <Fact>
    Public Sub S2_TransmisjaPelnaKasujeKolektorIWysylaWszystko()
        Using S As New Srodowisko
            S.Konfiguracja.Add("Domyślny rodzaj transmisji=Transmisja pełna")
            S.Produkty(Srodowisko.Towar("1111111111111", "Stary"), Srodowisko.Towar("2222222222222", "Drugi"))
            S.Uruchom("EtDruk_send.exe")
            S.Produkty(Srodowisko.Towar("2222222222222", "Drugi"), Srodowisko.Towar("3333333333333", "Nowy"))
            ' 2222222222222 was already on the collector, yet full mode counts both products as
            ' added. The old 1111111111111 record is gone.
            Assert.Contains("Liczba towarów dodanych: 2 Liczba towarów zaktualizowanych: 0", S.Uruchom("EtDruk_send.exe").Last)
            Assert.Equal({"2222222222222", "3333333333333"}, S.Rekordy.Select(Function(R) R.Substring(0, 13)))
        End Using
    End Sub

    <Fact>
    Public Sub S3_PlikZArgumentuLubZUstawien()
        Using S As New Srodowisko
            S.Konfiguracja.Add("Ostatni wysłany plik=ostatni.txt")
            ' Two different send files: the one named in the settings and another passed later as
            ' an argument.
            S.Produkty("ostatni.txt", {Srodowisko.Towar("1111111111111", "Z ustawień")})
            S.Produkty("inne.txt", {Srodowisko.Towar("2222222222222", "Z argumentu")})
            S.Uruchom("EtDruk_send.exe")
            Assert.Equal({"1111111111111"}, S.Rekordy.Select(Function(R) R.Substring(0, 13)))
            S.Uruchom("EtDruk_send.exe", Argumenty:="inne.txt")
            ' The argument overrides the setting. The differential send keeps the earlier
            ' 1111111111111 record beside the new one.
            Assert.Equal({"1111111111111", "2222222222222"}, S.Rekordy.Select(Function(R) R.Substring(0, 13)))
        End Using
    End Sub

    <Fact>
    Public Sub S4_ZaDlugiKodTrafiaDoDziennika()
        Dim Dziennik As String = Path.Combine(Srodowisko.Programy, "Inwent", "Błędne_kody.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(Dziennik))
        ' The log lives outside the test environment, so deleting it first lets Single count only
        ' this run's entry.
        File.Delete(Dziennik)
        Using S As New Srodowisko
            ' A 17-digit code is too long for the record, so only the 13-digit product may be
            ' sent.
            S.Produkty(Srodowisko.Towar("59012341234570001", "Kod za długi"), Srodowisko.Towar("5901234123457", "Dobry"))
            Assert.Contains("Liczba towarów dodanych: 1", S.Uruchom("EtDruk_send.exe").Last)
            Assert.Equal({"5901234123457"}, S.Rekordy.Select(Function(R) R.Substring(0, 13)))
        End Using
        ' The log line must end with the rejected code and the product name in parentheses.
        Assert.EndsWith(" - Za długi kod: 59012341234570001 (Kod za długi)", File.ReadAllLines(Dziennik).Single)
    End Sub

    <Fact>
    Public Sub S5_ZegarKolektoraUstawianyPoPytaniu()
        Using S As New Srodowisko("zegar=10")
            S.Produkty(Srodowisko.Towar("5901234123457", "Mleko"))
            ' The first message must be the clock-difference question.
            Assert.Contains("Czas systemowy kolektora różni się od czasu w komputerze.", S.Uruchom("EtDruk_send.exe").First)
            ' After the run, the second line of the state file must lie within -60 to 60, showing
            ' that the collector clock was set.
            Assert.InRange(CDbl(File.ReadAllLines(Path.Combine(S.Kolektor, "stan.txt"))(1)), -60, 60)
        End Using
    End Sub

    <Theory>
    <InlineData("niekonfigurowany", "nie jest skonfigurowany")>
    <InlineData("nietransmisyjny", "nie jest skonfigurowany jako transmisyjny")>
    <InlineData("brak pliku", "Brak pliku z bazą danych:")>
    <InlineData("pusty plik", "Brak danych do wysłania")>
    <InlineData("brak odpowiedzi", "Brak komunikacji z kolektorem")>
    <InlineData("program='XYZ ver.1'", "Nieobsługiwana wersja oprogramowania w kolektorze")>
    <InlineData("pamiec=300", "Bład zapisu danych w pamięci kolektora")>
    <InlineData("rekord=100", "Nieprawidłowy format bazy danych.")>
    Public Sub S6_Odmowy(ByVal Przypadek As String, ByVal Komunikat As String)
        ' Only cases containing "=" are passed to Srodowisko. The others are set up by the Select
        ' Case below.
        Using S As New Srodowisko(If(Przypadek.Contains("="), Przypadek, ""))
            S.Produkty(Srodowisko.Towar("1111111111111", "Pierwszy"), Srodowisko.Towar("2222222222222", "Drugi"))
            Select Case Przypadek
                Case "niekonfigurowany" : S.Konfiguracja.Clear()
                Case "nietransmisyjny" : S.Konfiguracja.Add("Transmisyjny=Nie")
                Case "brak pliku" : File.Delete(Path.Combine(S.Terminal, "EtDruk_send.txt"))
                Case "pusty plik" : S.Produkty()
                Case "brak odpowiedzi" : S.ZatrzymajKolektor()
            End Select
            ' The two cases starting with "n" and "brak pliku" get ZamknijOkno, which closes the
            ' window after the message. The rest run without a scenario.
            Dim Scenariusz As Action = If(Przypadek.StartsWith("n") OrElse Przypadek = "brak pliku", New Action(AddressOf ZamknijOkno), Nothing)
            Dim Komunikaty As List(Of String) = S.Uruchom("EtDruk_send.exe", Scenariusz)
            Assert.NotEmpty(Komunikaty)
            ' Every message shown must contain the expected text, not just one of them.
            Assert.All(Komunikaty, Sub(K) Assert.Contains(Komunikat, K))
            ' For collector-side faults, fewer than two records may be stored, so the refusal must
            ' come before both products are written.
            If Przypadek.Contains("=") Then Assert.True(S.Rekordy.Length < 2)
        End Using
    End Sub

    Public Shared Sub ZamknijOkno()
        ' Waits for the refusal message before closing Form1.
        CzekajNaKomunikaty(1)
        Zamknij(Okno(Of EtDruk_Send.Form1))
    End Sub

    <Fact>
    Public Sub S7_OknoPojawiaSieWMiejscuZUstawien()
        Using S As New Srodowisko
            S.Konfiguracja.AddRange({"Okno\OdLewej=123", "Okno\OdGory=77"})
            ' No send file was written, so the missing-file message is the only message.
            Assert.Contains("Brak pliku z bazą danych:", S.Uruchom("EtDruk_send.exe", AddressOf S7_Okno).Single)
        End Using
    End Sub

    Public Shared Sub S7_Okno()
        Dim Forma As EtDruk_Send.Form1 = Okno(Of EtDruk_Send.Form1)()
        ' Polls up to 100 times at 50 ms intervals, about 5 s in all, until TopMost is switched
        ' off.
        For Proba As Integer = 1 To 100
            If Not Na(Forma, Function() Forma.TopMost) Then Exit For
            Threading.Thread.Sleep(50)
        Next
        ' -CInt(TopMost) turns False into 0; True would give 1, since CInt(True) is -1. Opacity
        ' 0.8 becomes 80.
        Assert.Equal({123, 77, 80, 0}, Na(Forma, Function() {Forma.Left, Forma.Top, CInt(Forma.Opacity * 100), -CInt(Forma.TopMost)}))
        Zamknij(Forma)
    End Sub

    <Theory>
    <InlineData("PCM ver.2", 169)>
    <InlineData("EtDruk ver.3 J", 177)>
    Public Sub UkladRekorduWedlugProgramuKolektora(ByVal Program As String, ByVal Dlugosc As Integer)
        Using S As New Srodowisko("program='" & Program & "'")
            ' The price is written with a comma, and the record must show it with a dot.
            S.Produkty(Srodowisko.Towar("5901234123457", "Mleko", "3,49", "12345678.5"))
            S.Uruchom("EtDruk_send.exe")
            Dim Rekord As String = S.Rekordy.Single
            ' The 76 characters from position 93 are the same for both programs and end the PCM
            ' ver.2 record at 169. The EtDruk ver.3 J record adds eight more characters, "op"
            ' padded, giving 177.
            Assert.Equal(Dlugosc, Rekord.Length)
            Assert.Equal("3.49    0.50    " & "---       " & "23% szt       C1      1.000   1" & "2026-12-01 08:00:00", Rekord.Substring(93, 76))
            Assert.Equal(If(Dlugosc = 177, "op      ", ""), Rekord.Substring(169))
        End Using
    End Sub

    <Fact>
    Public Sub KopiaBazyUzywanaTylkoGdyNaglowekZgodnyZKolektorem()
        Using S As New Srodowisko
            S.Produkty(Srodowisko.Towar("1111111111111", "A"), Srodowisko.Towar("2222222222222", "B"), Srodowisko.Towar("3333333333333", "C"))
            S.Uruchom("EtDruk_send.exe")
            Dim Plik As String = S.Kopia
            Dim Kopia As String() = File.ReadAllLines(Plik)
            File.WriteAllLines(Plik, {Kopia(0), Kopia(1), Kopia(3)})
            ' Dropping record B from the copy makes the next run send it once as an update.
            Assert.Contains("Liczba towarów dodanych: 0 Liczba towarów zaktualizowanych: 1", S.Uruchom("EtDruk_send.exe").Last)
            ' A header that does not match the collector makes the run count nothing, even though
            ' B is missing from the copy.
            File.WriteAllLines(Plik, {"2001-01-01 00:00:00", Kopia(1), Kopia(3)})
            Assert.Contains("Liczba towarów dodanych: 0 Liczba towarów zaktualizowanych: 0", S.Uruchom("EtDruk_send.exe").Last)
            ' Afterwards the copy holds the original header and all three records again.
            Assert.Equal(Kopia, File.ReadAllLines(Plik))
        End Using
    End Sub

End Class
