' Stand-in for the barcode data collector on the serial line (a device, not rebuilt here). It
' answers the commands that EtDruk_send, EtDrukKonfig and EtDruk_read send, each ended with CR,
' and keeps its memory in a folder between runs:
'   baza.txt       the product records, as sent without their command prefix
'   stan.txt       the database date (DATE-DB) and the clock offset in seconds
'   dokumenty.txt  the documents, one DOK|... or POZ|... line each, written as the scanner leaves them
' Start: Kolektor.exe <collector end of the line> <folder> [sn=...] [program=...] [pamiec=<characters>]
'        [beep=tak|nie] [zegar=<minutes the clock is off>] [rekord=<record length>]
'        [gubi=<n>: the n-th record command is lost on the line] [bez=<a STATUS line left out>]
Module Kolektor
    Private Ustawienia As New Dictionary(Of String, String) From {
        {"sn", "10000001"}, {"program", "EtDruk ver.3 PJ"}, {"pamiec", "16000000"}, {"beep", "tak"}, {"gubi", "0"}, {"bez", ""}}
    Private Katalog As String
    Private Rekordy As New List(Of String)
    Private Indeks As New Dictionary(Of String, Integer)
    Private DataBazy As String = "2000-01-01 00:00:00"
    Private Przesuniecie As TimeSpan
    Private Zapisy As Integer
    Private Linia As Stream
    Private Zapis As New Threading.Timer(AddressOf Zapisz)

    Sub Main(ByVal Argumenty As String())
        Katalog = Argumenty(1)
        Directory.CreateDirectory(Katalog)
        For i As Integer = 2 To Argumenty.Length - 1
            Dim Para As String() = Argumenty(i).Split("=".ToCharArray, 2)
            Ustawienia(Para(0)) = Para(1)
        Next
        If File.Exists(Plik("baza.txt")) Then
            For Each Rekord As String In File.ReadAllLines(Plik("baza.txt"))
                Dodaj(Rekord)
            Next
        End If
        If File.Exists(Plik("stan.txt")) Then
            Dim Stan As String() = File.ReadAllLines(Plik("stan.txt"))
            DataBazy = Stan(0)
            Przesuniecie = TimeSpan.FromSeconds(Double.Parse(Stan(1), Globalization.CultureInfo.InvariantCulture))
        End If
        If Ustawienia.ContainsKey("zegar") Then Przesuniecie = TimeSpan.FromMinutes(CDbl(Ustawienia("zegar")))
        Zapisz(Nothing)

        Linia = New FileStream(Argumenty(0), FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        Dim Polecenie As New List(Of Byte)
        Dim Bufor(4095) As Byte
        Do
            Dim Ile As Integer = Linia.Read(Bufor, 0, Bufor.Length)
            If Ile = 0 Then Exit Do
            For i As Integer = 0 To Ile - 1
                If Bufor(i) = 13 Then
                    SyncLock Rekordy
                        Wykonaj(Encoding.Default.GetString(Polecenie.ToArray).Trim(vbLf))
                    End SyncLock
                    Zapis.Change(100, Threading.Timeout.Infinite)
                    Polecenie.Clear()
                Else
                    Polecenie.Add(Bufor(i))
                End If
            Next
        Loop
    End Sub

    Private Sub Wykonaj(ByVal Polecenie As String)
        Dim Czesci As String() = Polecenie.Split(":".ToCharArray, 2)
        Dim Wartosc As String = If(Czesci.Length > 1, Czesci(1), Nothing)
        Select Case Czesci(0)
            Case "STATUS"
                Odpowiedz(Array.FindAll({"S/N:" & Ustawienia("sn"), "Program:" & Ustawienia("program"), "Records DB:" & Rekordy.Count,
                          "Transactions:" & Dokumenty.Length, "Free mem.:" & (CInt(Ustawienia("pamiec")) - Zajete()),
                          "Date DB:" & DataBazy, "System date:" & Zegar.ToString("yyyy-MM-dd"),
                          "System time:" & Zegar.ToString("HH:mm:ss"), "OK-STATUS"}, Function(L) L.Split(":"c)(0) <> Ustawienia("bez")))
            Case "SEND-DB"
                For Each Rekord As String In Rekordy
                    Odpowiedz("REC-DB:" & Rekord)
                Next
                Odpowiedz("OK-SEND-DB")
            Case "ADD-DB", "ADO-DB"
                Zapisy += 1
                If Zapisy = CInt(Ustawienia("gubi")) Then
                    ' lost on the line: neither stored nor answered
                ElseIf Wartosc Is Nothing OrElse Wartosc.Length <> DlugoscRekordu() Then
                    Odpowiedz("BAD-ADD-DB")
                ElseIf Czesci(0) = "ADD-DB" AndAlso Indeks.ContainsKey(Wartosc.Substring(0, 13)) Then
                    Rekordy(Indeks(Wartosc.Substring(0, 13))) = Wartosc
                    Odpowiedz("OK-UPD-DB")
                ElseIf Zajete() + Wartosc.Length > CInt(Ustawienia("pamiec")) Then
                    Odpowiedz("ERR-UPD-DB")
                Else
                    Dodaj(Wartosc)
                    Odpowiedz("OK-ADD-DB")
                End If
            Case "CLEAR-DB"
                Rekordy.Clear()
                Indeks.Clear()
                Odpowiedz("OK-CLEAR-DB")
            Case "DATE-DB"
                DataBazy = Wartosc
                Odpowiedz("OK-DATE-DB")
            Case "PROGRAM", "BACKLIGHT"
                Odpowiedz("OK-" & Czesci(0))
            Case "BEEP"
                Odpowiedz(If(Wartosc Is Nothing OrElse Ustawienia("beep") = "tak", "OK-BEEP", "ERR-UNKNOWN"))
            Case "SEND-TRA"
                Dim Linie As String() = Dokumenty()
                For i As Integer = 0 To Linie.Length - 1
                    Odpowiedz(i + 1 & ":" & Linie(i))
                Next
                Odpowiedz("OK-SEND-TRA")
            Case "CLEAR-TRA"
                File.Delete(Plik("dokumenty.txt"))
                Odpowiedz("OK-CLEAR-TRA")
            Case "SYS-DATE"
                Przesuniecie = Date.Parse(Wartosc).Add(Zegar.TimeOfDay) - Now
            Case "SYS-TIME"
                Przesuniecie = Zegar.Date.Add(TimeSpan.Parse(Wartosc)) - Now
            Case Else
                Odpowiedz("ERR-UNKNOWN")
        End Select
    End Sub

    ''' <summary>
    ''' Code 13, name 80, retail price 8, purchase price 8, stock 10, VAT 4, unit 10, CKU 8, factor 8,
    ''' flag 1, change date 19; a "P" after "ver." in the program adds the producer (25), a "J" the
    ''' second unit (8). The setting "rekord" gives another length, for a database laid out otherwise.
    ''' </summary>
    Private Function DlugoscRekordu() As Integer
        If Ustawienia.ContainsKey("rekord") Then Return CInt(Ustawienia("rekord"))
        Dim Program As String = Ustawienia("program")
        Dim Wersja As Integer = Math.Max(Program.IndexOf("ver."), 0)
        Return 169 + If(Program.IndexOf("P", Wersja) >= 0, 25, 0) + If(Program.IndexOf("J", Wersja) >= 0, 8, 0)
    End Function

    Private Function Zajete() As Integer
        Zajete = 0
        For Each Rekord As String In Rekordy
            Zajete += Rekord.Length
        Next
    End Function

    Private Sub Dodaj(ByVal Rekord As String)
        Indeks(Rekord.Substring(0, 13)) = Rekordy.Count
        Rekordy.Add(Rekord)
    End Sub

    Private Function Dokumenty() As String()
        If Not File.Exists(Plik("dokumenty.txt")) Then Return New String() {}
        Return Array.FindAll(File.ReadAllLines(Plik("dokumenty.txt")), Function(L) L.Trim <> "")
    End Function

    Private Function Zegar() As Date
        Return Now.Add(Przesuniecie)
    End Function

    Private Function Plik(ByVal Nazwa As String) As String
        Return Path.Combine(Katalog, Nazwa)
    End Function

    Private Sub Odpowiedz(ByVal ParamArray Linie As String())
        Dim Bajty As Byte() = Encoding.Default.GetBytes(String.Join(vbCr, Linie) & vbCr)
        Linia.Write(Bajty, 0, Bajty.Length)
        Linia.Flush()
    End Sub

    Private Sub Zapisz(ByVal Stan As Object)
        SyncLock Rekordy
            File.WriteAllLines(Plik("baza.txt"), Rekordy)
            File.WriteAllLines(Plik("stan.txt"), New String() {DataBazy, Przesuniecie.TotalSeconds.ToString(Globalization.CultureInfo.InvariantCulture)})
        End SyncLock
    End Sub
End Module
