' Sends a tab-separated product file to a barcode data collector over a serial port, one
' fixed-width record per product, and waits for the collector's text acknowledgement after each
' record. On load the form reads its settings from the current user's registry. A one-shot timer
' then opens the port and runs Dzialaj, which asks the collector for its status, optionally clears
' its database, sends the records, and then sets the database date, program type, backlight and
' beep. In differential mode a local copy of the collector database, keyed by product code and
' stored per collector serial number, is used to skip unchanged records. That copy is loaded from
' disk when its header date matches the date the collector reports, is downloaded from the
' collector otherwise, and is rewritten after the send loop. Status labels on the form also act as
' shared state: the serial number label names the copy file, and the product count label chooses
' the record prefix and whether differential mode can apply.
Imports System.Text
Imports System.Threading
Imports Microsoft.Win32
Public Class Form1

    Enum TypTransmisji
        Zmiany
        Wszystko
        TylkoAktywne
        WgKonfiguracji
    End Enum

    ''' <summary>
    ''' Set when the collector reports a write or format error. The send loop then skips every
    ''' remaining line, and the closing commands (date, program, backlight, beep and the summary
    ''' message) are not sent.
    ''' </summary>
    Private Przerwij As Boolean = False
    Private Katalog As String
    Private KatalogPlikow As String
    Private KatalogTransmisjiZKolektorem As String
    Private NazwaApl As String = "EtDruk - KC-Firma"
    ''' <summary>
    ''' Database date taken from the collector's STATUS reply. It is compared with the header line
    ''' of the local copy file to decide whether that copy is current, and it stays Date.MinValue
    ''' until a status has been parsed.
    ''' </summary>
    Private DataBazyDanychKolekt As Date = Nothing
    Private KasujBezPytania As Boolean = True
    ''' <summary>
    ''' True when differential mode is chosen in the registry. Dzialaj also turns it off when the
    ''' collector reports zero products, because there is then nothing to compare against.
    ''' </summary>
    Private TransmisjaRoznicowa As Boolean = False

    ''' <summary>
    ''' Field widths of the fixed-width record sent to the collector. The copy loaders cut the key
    ''' with DlugKod too (Substring(7, DlugKod) from the collector, Substring(0, DlugKod) from the
    ''' file).
    ''' </summary>
    Private DlugKod As Integer = 13
    Private DlugNazwa As Integer = 80
    Private DlugCenaDet As Integer = 8
    Private DlugCenaZak As Integer = 8
    Private DlugStan As Integer = 10
    Private DlugVAT As Integer = 4
    Private DlugJM As Integer = 10
    Private DlugCKU As Integer = 8
    Private DlugCenaPrzel As Integer = 8
    Private DlugPrzelicznik As Integer = 8
    Private DlugWysylacUrz As Integer = 1
    Private DlugDataZmiany As Integer = 19
    Private DlugProducent As Integer = 25
    Private DlugJM2 As Integer = 8
    ''' <summary>
    ''' Worked sum: 17 + 13 + 80 + 8 + 8 + 10 + 4 + 10 + 8 + 8 + 8 + 1 + 19 = 194. SprawdzIlosc
    ''' divides by this value.
    ''' </summary>
    Private DlugRekorduDB As Integer = 17 + DlugKod + DlugNazwa + DlugCenaDet + DlugCenaZak + DlugStan + DlugVAT + DlugJM + DlugCKU + DlugCenaPrzel + DlugPrzelicznik + DlugWysylacUrz + DlugDataZmiany
    ''' <summary>
    ''' 194 + 25 + 8 = 227: the base width plus the optional producer and second-unit fields.
    ''' </summary>
    Private DlugRekorduDBMax As Integer = DlugRekorduDB + DlugProducent + DlugJM2
    Private Zamknij As Boolean = False
    ''' <summary>
    ''' Both flags are set by StatusKolektora from the collector's program string. When a flag is
    ''' true, each record gets the producer field or the second-unit field appended after the change
    ''' date.
    ''' </summary>
    Private ProducentWbazie As Boolean = False
    Private JM2Wbazie As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Both directories are required. When either is missing, or this computer is not
            ' marked as transmitting, the handler returns before the timers start, so the form
            ' stays open but no transfer is attempted.
            KatalogPlikow = OdczytParam("Konfiguracja", "Katalog Plików", "")
            KatalogTransmisjiZKolektorem = OdczytParam("Konfiguracja", "Katalog transmisji z kolektorem danych", "")
            If KatalogPlikow = "" Or KatalogTransmisjiZKolektorem = "" Then
                MessageBox.Show("Program do ubsługi kolektora danych EtDruk nie jest skonfigurowany" & vbCrLf & "Uruchom program konfiguracyjny EtDruk", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            ' A trailing backslash is added so that file names can be appended directly, as
            ' Dzialaj does with the last-sent file name.
            If Not KatalogPlikow.EndsWith("\") Then KatalogPlikow += "\"
            If Not KatalogTransmisjiZKolektorem.EndsWith("\") Then KatalogTransmisjiZKolektorem += "\"
            If OdczytParam("Konfiguracja", "Transmisyjny", "") <> "Tak" Then
                MessageBox.Show("Ten komputer nie jest skonfigurowany jako transmisyjny do kolektora.", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Any stored value other than the exact default text selects full transmission.
            If OdczytParam("Konfiguracja", "Domyślny rodzaj transmisji", "Transmisja różnicowa") = "Transmisja różnicowa" Then
                TransmisjaRoznicowa = True
            Else
                TransmisjaRoznicowa = False
            End If

        Catch ex As Exception
            ' A failure while reading the registry ends the application instead of leaving a
            ' half-configured form.
            MessageBox.Show("Wystąpił błąd podczas odczytu konfiguracji" & vbCrLf & "(" & ex.Message & ")", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Application.Exit()
            Exit Sub
        End Try
        Try
            ' The window position is kept in the VB GetSetting store under the application name.
            ' The values are then pulled back inside the primary screen's working area, and any
            ' read or conversion error falls back to 300, 30.
            Me.Left = GetSetting(NazwaApl, "Okno", "OdLewej", "300")
            Me.Top = GetSetting(NazwaApl, "Okno", "OdGory", "30")
            If Me.Left > Screen.PrimaryScreen.WorkingArea.Width - Me.Width Then Me.Left = Screen.PrimaryScreen.WorkingArea.Width - Me.Width - 20
            If Me.Top > Screen.PrimaryScreen.WorkingArea.Height - Me.Height Then Me.Top = Screen.PrimaryScreen.WorkingArea.Height - Me.Height * 2
        Catch ex As Exception
            Me.Left = 300
            Me.Top = 30
        End Try
        ' TimerUp fades the window in. TimerStart fires once and starts the actual transfer, so
        ' the form is shown before the blocking serial work begins.
        Me.TimerUp.Start()

        TimerStart.Start()

    End Sub

    ''' <summary>
    ''' Reads a string from HKEY_CURRENT_USER under the application key and the given group, opened
    ''' read-only. A missing group key returns the default directly, and a missing value returns it
    ''' through GetValue. Other registry errors propagate to the caller.
    ''' </summary>
    Friend Overloads Function OdczytParam(ByVal Grupa As String, ByVal NazwaParam As String, ByVal WartoscDomyslna As String) As String
        Try
            Dim SubKey As RegistryKey
            SubKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\PELRIMEX\\" & NazwaApl & "\\" & Grupa, False)
            If SubKey Is Nothing Then Return WartoscDomyslna
            OdczytParam = SubKey.GetValue(NazwaParam, WartoscDomyslna)
            SubKey.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Parses a number written with either a comma or a point as the decimal mark by rewriting the
    ''' other mark to the culture's currency decimal separator. A leading mark gets a zero: with a
    ''' comma culture ",5" becomes "0,5" and then 0.5, and with a point culture "1,25" becomes
    ''' "1.25". CDec throws on empty or non-numeric text.
    ''' </summary>
    Private Overloads Function Num(ByVal Liczba As String) As Decimal
        If Liczba.StartsWith(",") Or Liczba.StartsWith(".") Then Liczba = "0" + Liczba
        If Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "." Then
            Return CDec(Liczba.Replace(",", Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator))
        Else
            Return CDec(Liczba.Replace(".", Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator))
        End If
    End Function

    ''' <summary>
    ''' Formats with two decimals and replaces a comma with a point, so in a comma or point culture
    ''' 12.5 gives "12.50".
    ''' </summary>
    Overloads Function Num(ByVal Liczba As Decimal) As String
        Return Liczba.ToString("0.00").Replace(",", ".")
    End Function

    ''' <summary>
    ''' Same as Num but with three decimals. It is used for the stock value before that value is
    ''' width-checked.
    ''' </summary>
    Overloads Function Num3(ByVal Liczba As Decimal) As String
        Return Liczba.ToString("0.000").Replace(",", ".")
    End Function

    ''' <summary>
    ''' Fixed-width numeric field: the value is formatted with two decimals, padded with spaces and
    ''' cut to Dlugosc. For 12.5 at width 8 the result is "12.50" followed by three spaces. Text
    ''' longer than the width is cut on the right, so 123456.789 becomes "123456.7".
    ''' </summary>
    Overloads Function Num(ByVal Liczba As Decimal, ByVal Dlugosc As Integer) As String
        Return Mid(Liczba.ToString("0.00").Replace(",", ".").Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace("  ", " ").Replace("  ", " ").Trim & StrDup(Dlugosc, " "), 1, Dlugosc)
    End Function

    ''' <summary>
    ''' Three-decimal fixed-width field, used for the conversion factor. For example, 1.5 at width 8
    ''' gives "1.500" plus three spaces.
    ''' </summary>
    Overloads Function Num3(ByVal Liczba As Decimal, ByVal Dlugosc As Integer) As String
        Return Mid(Liczba.ToString("0.000").Replace(",", ".").Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace("  ", " ").Replace("  ", " ").Trim & StrDup(Dlugosc, " "), 1, Dlugosc)
    End Function

    ''' <summary>
    ''' Turns text into a fixed-width field. Tabs, carriage returns and line feeds become spaces,
    ''' and the two passes of double-space replacement shrink runs of up to four spaces to one. The
    ''' ends are then trimmed, and the text is space-padded and cut to Dlugosc. Keeping each field
    ''' at its exact width is what puts the code at a fixed offset for the collector and for the
    ''' copy loaders.
    ''' </summary>
    Overloads Function Txt(ByVal Tresc As String, ByVal Dlugosc As Integer) As String
        Return Mid(Tresc.Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace("  ", " ").Replace("  ", " ").Trim & StrDup(Dlugosc, " "), 1, Dlugosc)
    End Function

    ''' <summary>
    ''' Runs one complete transfer and, on its normal paths, closes the application through
    ''' Pozamykaj. The record prefix, the choice of differential mode and the copy file name all
    ''' depend on labels that StatusKolektora fills, so the status call has to come before any of
    ''' them.
    ''' </summary>
    Sub Dzialaj()
        ' The default source file is the registry's last-sent file name inside the transmission
        ' directory.
        Dim NazwaPliku As String = KatalogTransmisjiZKolektorem & OdczytParam("Konfiguracja", "Ostatni wysłany plik", "EtDruk_send.txt")
        Try
            Try
                ' The first comma-separated command-line argument replaces the file when it ends
                ' in .txt. With no arguments, Split still yields one empty element, so the default
                ' stands.
                Dim ListaParam() As String = Command.Split(",")
                If ListaParam(0).ToLower.EndsWith(".txt") Then NazwaPliku = ListaParam(0)
            Catch ex As Exception
                NazwaPliku = "EtDruk_send.txt"
            End Try
            ' A bare file name is placed in the transmission directory.
            If System.IO.Path.GetDirectoryName(NazwaPliku) = "" Then NazwaPliku = KatalogTransmisjiZKolektorem & "\" & NazwaPliku

            LblRodzajTransm.Text = "Sprawdzanie pliku"
            ProgressBar1.Style = ProgressBarStyle.Marquee
            Application.DoEvents()
            If Not IO.File.Exists(NazwaPliku) Then
                MessageBox.Show("Brak pliku z bazą danych:" & vbCrLf & NazwaPliku, "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                LblRodzajTransm.Text = ""
                ProgressBar1.Style = ProgressBarStyle.Blocks
                Exit Sub
            End If
            LblRodzajTransm.Text = ""
            ProgressBar1.Style = ProgressBarStyle.Blocks
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Application.DoEvents()

        ' STATUS must succeed and recognise the collector program before anything is sent. It also
        ' sets the serial number, the product count and the optional-field flags used below.
        If StatusKolektora() Then
            Dim PlikWysylki() As String
            Dim DataBazy As Date
            Dim IdxRek As Integer
            Dim IleRek As Integer
            Dim IleWnList As Integer
            Dim TmpKod As String
            Dim TmpNazwa As String
            Dim TmpProd As String
            Dim TmpCenaDet As Decimal
            Dim TmpCenaZak As Decimal
            Dim TmpStan As Decimal
            Dim TmpStanTxt As String
            Dim TmpVAT As String
            Dim TmpJM As String
            Dim TmpJM2 As String
            Dim TmpCKU As String
            Dim TmpPrzelicz As Decimal
            Dim TmpWysylacUrz As String
            Dim TmpDataZmian As String
            Dim NowyRekBaza As String
            Dim KluczKodu As String
            Dim IleRekUstaw As Integer
            Dim IleRekDodaj As Integer
            Dim Szukacz As DataTable

            LblRodzajTransm.Text = "Przygotowanie danych do wysłania"
            ProgressBar1.Style = ProgressBarStyle.Marquee
            Application.DoEvents()
            ' Full mode clears the collector first. This resets the collector's database date and
            ' refreshes the product count, so when the collector then reports zero products the
            ' records below carry the ADO-DB prefix.
            If Not TransmisjaRoznicowa Then KasujBaze(False)
            Try

                ProgressBar1.Value = 0

                DataBazy = Now
                Try
                    ' The source file's last write time becomes the database date. It is sent to
                    ' the collector and also written as the copy file header, so the two agree on
                    ' the next differential run.
                    DataBazy = IO.File.GetLastWriteTime(NazwaPliku)
                Catch ex As Exception
                    DataBazy = Now
                End Try
                ' Encoding.Default reads the file in the system ANSI code page. The same encoding
                ' is used for every byte sent to the port.
                PlikWysylki = System.IO.File.ReadAllLines(NazwaPliku, Encoding.Default)

                IleRek = PlikWysylki.Length

                If IleRek = 0 Then
                    MessageBox.Show("Brak danych do wysłania", "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Pozamykaj()
                    Exit Sub
                End If

                Application.DoEvents()

                ' In-memory copy of the collector database. The key is the 13-character
                ' space-padded code and the value is the record without its 7-character prefix. In
                ' differential mode it is filled from the copy file or the collector; in full mode
                ' it is still built from the sent records, so a new copy file is written either
                ' way.
                Szukacz = New DataTable
                Szukacz.Columns.Add("EAN", GetType(System.String))
                Szukacz.Columns.Add("Rekord", GetType(System.String))
                Szukacz.PrimaryKey = New DataColumn() {Szukacz.Columns(0)}

                If TransmisjaRoznicowa Then
                    ' An empty collector has nothing to compare against, so the run falls back to
                    ' full sending without downloading anything.
                    If LblIleTowarow.Text = "0" Then
                        TransmisjaRoznicowa = False
                    Else
                        LblRodzajTransm.Text = "Sprawdzenie kopii bazy kolektora"
                        ProgressBar1.Style = ProgressBarStyle.Marquee
                        Application.DoEvents()
                        Dim SciezkaZapisuKopii As String = System.IO.Directory.GetParent(Application.LocalUserAppDataPath).FullName & "\Bazy\"
                        If Not System.IO.Directory.Exists(SciezkaZapisuKopii) Then System.IO.Directory.CreateDirectory(SciezkaZapisuKopii)
                        ' A copy file named after the collector serial number is used first.
                        ' PobierzBazeZPliku itself downloads from the collector when that file's
                        ' date header is stale.
                        If IO.File.Exists(SciezkaZapisuKopii & Me.LblNumerSeryjny.Text & ".txt") Then
                            PobierzBazeZPliku(Szukacz)
                        Else
                            PobierzBazeZKolektora(Szukacz)
                        End If
                    End If
                End If

                LblRodzajTransm.Text = "Wysyłanie danych"
                ProgressBar1.Style = ProgressBarStyle.Blocks
                ProgressBar1.Maximum = IleRek
                Application.DoEvents()
                IleWnList = 0
                IleRekDodaj = 0
                IleRekUstaw = 0
                Przerwij = False
                Try
                    ' The port is normally already open from StatusKolektora. An opening error is
                    ' only reported here, and the first write below then throws into the outer
                    ' handler.
                    If Not SerialPortCom.IsOpen Then
                        UstawComa()
                        SerialPortCom.Open()
                    End If
                Catch ex As Exception
                    MessageBox.Show("Błąd otwarcia portu" & vbCrLf & ex.Message, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
                ' Wyslano tracks whether a record has been written yet. The reply to a record is
                ' awaited just before the next write and once more after the loop, so at most one
                ' record is outstanding at a time.
                Dim WyslacRekord As Boolean
                Dim RekordKopii As DataRow
                Dim Wyslano As Boolean
                IdxRek = 0
                RekordKopii = Nothing
                WyslacRekord = True
                Wyslano = False

                ' Lines with fewer than 13 tab-separated fields are skipped silently, as is every
                ' line once Przerwij is set. Both kinds still advance the progress bar.
                For Each LinijkaPlikuWysylki As String In PlikWysylki
                    Dim dane() As String = LinijkaPlikuWysylki.Split(vbTab)
                    If dane.Length >= 13 And Not Przerwij Then
                        ' Field order in a source line: 0 code, 1 name, 2 retail price, 3 purchase
                        ' price, 4 stock, 5 VAT, 6 unit, 7 CKU, 8 conversion factor, 9 WysylacUrz,
                        ' 10 change date, 11 producer, 12 second unit.
                        TmpKod = Trim(dane(0) & " ")
                        TmpNazwa = dane(1)
                        TmpCenaDet = Num(dane(2))
                        TmpCenaZak = Num(dane(3))
                        TmpStan = Num(dane(4))
                        TmpStanTxt = Num3(TmpStan)
                        ' A stock value too wide for its 10-character field is sent as " ---". For
                        ' example, 12345678.5 formats as "12345678.500", which is 12 characters,
                        ' so it is replaced.
                        If TmpStanTxt.Length > DlugStan Then TmpStanTxt = " ---"
                        TmpVAT = dane(5)
                        TmpJM = dane(6)
                        TmpCKU = dane(7)
                        TmpPrzelicz = Num(dane(8))
                        TmpWysylacUrz = dane(9)
                        TmpProd = dane(11)
                        TmpDataZmian = dane(10)
                        TmpJM2 = dane(12)

                        ' Codes longer than 13 characters are logged by ZaDlugiKod and are neither
                        ' sent nor added to the copy.
                        If TmpKod.Length > DlugKod Then
                            ZaDlugiKod(TmpKod, TmpNazwa)
                        Else
                            ' The prefix is ADO-DB when the collector reported zero products and
                            ' ADD-DB otherwise. Both prefixes are 7 characters, which is why the
                            ' key and the stored record are taken from offset 7. Question marks
                            ' are stripped from the code before padding.
                            NowyRekBaza = IIf(LblIleTowarow.Text = 0, "ADO-DB:", "ADD-DB:").ToString & _
                                          Txt(TmpKod.Replace("?", ""), DlugKod) & _
                                          Txt(TmpNazwa, DlugNazwa) & _
                                          Num(TmpCenaDet, DlugCenaDet) & _
                                          Num(TmpCenaZak, DlugCenaZak) & _
                                          Txt(TmpStanTxt, DlugStan) & _
                                          Txt(TmpVAT, DlugVAT) & _
                                          Txt(TmpJM.Trim, DlugJM) & _
                                          Txt(TmpCKU.Trim, DlugCKU) & _
                                          Num3(TmpPrzelicz, DlugPrzelicznik) & _
                                          Txt(TmpWysylacUrz.Trim, DlugWysylacUrz) & _
                                          Txt(TmpDataZmian.Trim, DlugDataZmiany)
                            ' The optional trailing fields are appended only when the collector
                            ' program announced them, so the record width matches what that
                            ' program expects.
                            If ProducentWbazie Then NowyRekBaza += Txt(TmpProd, DlugProducent)
                            If JM2Wbazie Then NowyRekBaza += Txt(TmpJM2, DlugJM2)
                            WyslacRekord = True
                            ' klucz w tej samej postaci co w kopii bazy kolektora (kod dopełniony spacjami)
                            KluczKodu = NowyRekBaza.Substring(7, DlugKod)
                            ' There are three outcomes: a new code is added to the copy and sent,
                            ' an identical record is skipped, and a changed record replaces the
                            ' copy value and is sent. A code that repeats within the same file is
                            ' compared with its earlier line.
                            RekordKopii = Szukacz.Rows.Find(KluczKodu)
                            If RekordKopii Is Nothing Then
                                Szukacz.Rows.Add(KluczKodu, NowyRekBaza.Substring(7))
                            Else
                                If RekordKopii.Item(1).ToString = NowyRekBaza.Substring(7) Then
                                    WyslacRekord = False
                                Else
                                    Szukacz.Rows(Szukacz.Rows.IndexOf(RekordKopii)).Item(1) = NowyRekBaza.Substring(7)
                                End If
                            End If
                            ' The carriage return ends the command for the collector. It is added
                            ' after the copy value has been taken, so the copy holds no
                            ' terminator.
                            NowyRekBaza &= vbCr

                            If WyslacRekord Then
                                Dim arrNowyRekBaza() As Byte = Encoding.Default.GetBytes(NowyRekBaza)

                                Dim TmpLinKol As String = ""
                                Dim DodanoRek As Boolean = False
                                Dim IleCzekano As Integer = 0

                                ' Before the next record is written, the reply to the previous
                                ' record is collected.
                                If Wyslano Then
                                    ' Polls up to 400 times with 1 ms sleeps, appending whatever
                                    ' text has arrived. OK-ADD-DB counts an addition and OK-UPD-DB
                                    ' counts an update, while ERR-UPD-DB and BAD-ADD-DB stop the
                                    ' run through Przerwij.
                                    While IdxRek > 0 AndAlso IleCzekano < 400
                                        While SerialPortCom.BytesToRead > 0
                                            TmpLinKol &= SerialPortCom.ReadExisting
                                        End While
                                        If TmpLinKol.IndexOf("OK-ADD-DB") >= 0 Then
                                            DodanoRek = True
                                            IleRekDodaj = IleRekDodaj + 1
                                            Exit While
                                        ElseIf TmpLinKol.IndexOf("OK-UPD-DB") >= 0 Then
                                            DodanoRek = True
                                            IleRekUstaw += 1
                                            Exit While
                                        ElseIf TmpLinKol.IndexOf("ERR-UPD-DB") >= 0 Then
                                            DodanoRek = True
                                            MessageBox.Show("Bład zapisu danych w pamięci kolektora" & vbCrLf & "Może to być związane z przepełnieniem pamięci lub uszkodzeniem bazy danych w kolektorze", "Błąd", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                                            Przerwij = True
                                            Exit While
                                        ElseIf TmpLinKol.IndexOf("BAD-ADD-DB") >= 0 Then
                                            DodanoRek = True
                                            MessageBox.Show("Nieprawidłowy format bazy danych.", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            Przerwij = True
                                            Exit While
                                        Else
                                            Thread.Sleep(1)
                                            IleCzekano = IleCzekano + 1
                                        End If
                                    End While

                                    ' If no recognised reply arrives within the wait, the link is
                                    ' treated as lost. Answering No skips the copy save and the
                                    ' closing commands and goes straight to Pozamykaj; answering
                                    ' Yes writes the next record anyway.
                                    If IdxRek > 0 AndAlso Not DodanoRek Then
                                        If MessageBox.Show("Utracono połączenie z kolektorem" & vbCrLf & "Czy kontynuować wysyłanie towarów", "Błąd", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.No Then
                                            GoTo NieWyslaneProgramowanie
                                        End If
                                    End If
                                End If

                                ' The record is written as bytes so that its exact ANSI encoding
                                ' goes to the port.
                                SerialPortCom.Write(arrNowyRekBaza, 0, arrNowyRekBaza.Length)
                                Wyslano = True
                            End If
                        End If
                    End If
                    ' The index and progress bar advance for each line, including skipped and
                    ' invalid ones.
                    IdxRek = IdxRek + 1
                    ProgressBar1.Value = IdxRek
                    LblRodzajTransm.Text = IIf(TransmisjaRoznicowa, "Sprawdzenie zmian i wysyłanie danych ", "Wysyłanie danych ").ToString & IdxRek & " / " & IleRek
                    Application.DoEvents()
                Next
                ' Collects the reply to the last record written, using the same rules as inside
                ' the loop.
                If Wyslano Then
                    Dim IleCzekano As Integer = 0
                    Dim TmpLinKol As String = ""
                    Dim DodanoRek As Boolean = False
                    While IdxRek > 0 AndAlso IleCzekano < 400
                        While SerialPortCom.BytesToRead > 0
                            TmpLinKol &= SerialPortCom.ReadExisting
                        End While
                        If TmpLinKol.IndexOf("OK-ADD-DB") >= 0 Then
                            DodanoRek = True
                            IleRekDodaj = IleRekDodaj + 1
                            Exit While
                        ElseIf TmpLinKol.IndexOf("OK-UPD-DB") >= 0 Then
                            DodanoRek = True
                            IleRekUstaw += 1
                            Exit While
                        ElseIf TmpLinKol.IndexOf("ERR-UPD-DB") >= 0 Then
                            DodanoRek = True
                            MessageBox.Show("Bład zapisu danych w pamięci kolektora" & vbCrLf & "Może to być związane z przepełnieniem pamięci lub uszkodzeniem bazy danych w kolektorze", "Błąd", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                            Przerwij = True
                            Exit While
                        ElseIf TmpLinKol.IndexOf("BAD-ADD-DB") >= 0 Then
                            DodanoRek = True
                            MessageBox.Show("Nieprawidłowy format bazy danych.", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Przerwij = True
                            Exit While
                        Else
                            Thread.Sleep(1)
                            IleCzekano = IleCzekano + 1
                        End If
                    End While

                    If IdxRek > 0 AndAlso Not DodanoRek Then
                        If MessageBox.Show("Utracono połączenie z kolektorem" & vbCrLf & "Czy kontynuować wysyłanie towarów", "Błąd", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.No Then
                            GoTo NieWyslaneProgramowanie
                        End If
                    End If
                End If
                ' The copy is written with DataBazy as its header line. On the next differential
                ' run it is reused only if the collector then reports this same date, which the
                ' DATE-DB command below sets.
                ZapiszBazeDoPliku(Szukacz, DataBazy)
                Me.BringToFront()
                Me.Activate()
                LblRodzajTransm.Text = "Wysyłanie danych - zakończone"
                Application.DoEvents()
                If Not Przerwij Then

                    Dim KomunikatDataBazy As String = "."
                    ' Ustawianie daty bazy danych w kolektorze
                    Dim TmpLinKol As String = ""
                    Dim IleCzekano As Integer = 0
                    ' DataBazy holds either the file time or Now here, so the date command is
                    ' sent. The message assumes failure until OK-DATE-DB arrives within 100 polls
                    ' of 10 ms.
                    If DateTime.Compare(DataBazy, Nothing) <> 0 Then
                        KomunikatDataBazy = ", ale nie potwierdzono aktualizacji daty bazy danych w kolektorze."
                        Dim arrDataBazy() As Byte = Encoding.Default.GetBytes("DATE-DB:" & DataBazy.ToString("yyyy-MM-dd HH:mm:ss") & vbCr)
                        SerialPortCom.Write(arrDataBazy, 0, arrDataBazy.Length)
                        While IleCzekano < 100
                            While SerialPortCom.BytesToRead > 0
                                TmpLinKol &= SerialPortCom.ReadExisting
                            End While
                            If TmpLinKol.IndexOf("OK-DATE-DB") >= 0 Then
                                KomunikatDataBazy = ", data bazy danych w kolektorze zaktualizowana."
                                Exit While
                            Else
                                Thread.Sleep(10)
                            End If
                            IleCzekano = IleCzekano + 1
                        End While
                    End If

                    ' Ustawianie rodzaju programu
                    TmpLinKol = ""
                    IleCzekano = 0
                    Dim UstawionoProgram As Boolean = False
                    ' Tells the collector which stock program the data belongs to. Only a missing
                    ' confirmation is reported, as an extra line in the final message.
                    Dim arrProgram() As Byte = Encoding.Default.GetBytes("PROGRAM:KC-Firma" & vbCr)
                    SerialPortCom.Write(arrProgram, 0, arrProgram.Length)
                    While IleCzekano < 100
                        While SerialPortCom.BytesToRead > 0
                            TmpLinKol &= SerialPortCom.ReadExisting
                        End While
                        If TmpLinKol.IndexOf("OK-PROGRAM") >= 0 Then
                            UstawionoProgram = True
                            Exit While
                        Else
                            Thread.Sleep(10)
                        End If
                        IleCzekano = IleCzekano + 1
                    End While
                    If Not UstawionoProgram Then
                        KomunikatDataBazy += vbCrLf & "Brak potwierdzenia aktualizacji rodzaju programu magazynowego"
                    End If

                    ' Refreshes the status labels after the send; this call may again offer to
                    ' correct the collector clock.
                    StatusKolektora()

                    ' Włączanie podświetlania
                    TmpLinKol = ""
                    IleCzekano = 0
                    Dim arrPodswietlenie() As Byte = Encoding.Default.GetBytes("BACKLIGHT" & vbCr)
                    SerialPortCom.Write(arrPodswietlenie, 0, arrPodswietlenie.Length)
                    While IleCzekano < 100
                        While SerialPortCom.BytesToRead > 0
                            TmpLinKol &= SerialPortCom.ReadExisting
                        End While
                        If TmpLinKol.IndexOf("OK-BACKLIGHT") >= 0 Then
                            Exit While
                        Else
                            Thread.Sleep(10)
                        End If
                        IleCzekano = IleCzekano + 1
                    End While

                    Dim BeepPrawid As Boolean = False
                    TmpLinKol = ""
                    IleCzekano = 0
                    ' The parameterised beep is tried first. If the collector answers ERR-UNKNOWN
                    ' or gives no confirmation, a plain BEEP is sent instead.
                    Dim arrBeepZParametrami() As Byte = Encoding.Default.GetBytes("BEEP:201052088405" & vbCr)
                    SerialPortCom.Write(arrBeepZParametrami, 0, arrBeepZParametrami.Length)
                    While IleCzekano < 100
                        While SerialPortCom.BytesToRead > 0
                            TmpLinKol &= SerialPortCom.ReadExisting
                        End While
                        If TmpLinKol.IndexOf("OK-BEEP") >= 0 Then
                            BeepPrawid = True
                            Exit While
                        ElseIf TmpLinKol.IndexOf("ERR-UNKNOWN") >= 0 Then
                            BeepPrawid = False
                            Exit While
                        Else
                            Thread.Sleep(10)
                        End If
                        IleCzekano = IleCzekano + 1
                    End While

                    If Not BeepPrawid Then
                        TmpLinKol = ""
                        IleCzekano = 0
                        Dim arrBeep() As Byte = Encoding.Default.GetBytes("BEEP" & vbCr)
                        SerialPortCom.Write(arrBeep, 0, arrBeep.Length)
                        While IleCzekano < 100
                            While SerialPortCom.BytesToRead > 0
                                TmpLinKol &= SerialPortCom.ReadExisting
                            End While
                            If TmpLinKol.IndexOf("OK-BEEP") >= 0 Then
                                Exit While
                            Else
                                Thread.Sleep(10)
                            End If
                            IleCzekano = IleCzekano + 1
                        End While
                    End If

                    ' Both counts come from acknowledgements, so skipped unchanged records appear
                    ' in neither number.
                    MessageBox.Show("Transmisja zakończona pomyślnie" & KomunikatDataBazy & vbCrLf & "Liczba towarów dodanych: " & IleRekDodaj & vbCrLf & "Liczba towarów zaktualizowanych: " & IleRekUstaw, "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                ProgressBar1.Value = 0
                LblRodzajTransm.Text = ""

            Catch ex As Exception
                MessageBox.Show("Wystąpił błąd podczas wysyłania danych z bazy do kolektora" & vbCrLf & "(" & ex.Message & ")", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try
        End If
' Reached either normally or by choosing not to continue after a lost connection.
NieWyslaneProgramowanie:
        Application.DoEvents()
        Pozamykaj()

    End Sub

    ''' <summary>
    ''' Downloads the whole collector database with SEND-DB into the copy table. Replies are read as
    ''' ANSI lines ending in a carriage return. Each data line has a 7-character prefix, so the code
    ''' is the 13 characters at offset 7 and the stored value starts at offset 7, matching what
    ''' Dzialaj builds. OK-SEND-DB ends the download.
    ''' </summary>
    Private Sub PobierzBazeZKolektora(ByRef TabelaKopiiBazy As DataTable)
        Try
            LblRodzajTransm.Text = "Pobieranie bazy danych z kolektora"
            ProgressBar1.Style = ProgressBarStyle.Marquee
            Application.DoEvents()
            Dim IdxRek As Integer = 0
            Dim IleRek As Integer = 0
            Try
                ' The product count from the last status only sizes the progress bar; a
                ' non-numeric label leaves the bar in marquee mode.
                IleRek = CInt(LblIleTowarow.Text)
            Catch ex As Exception
            End Try
            If IleRek > 0 Then
                ProgressBar1.Maximum = IleRek
                ProgressBar1.Style = ProgressBarStyle.Blocks
            End If
            Dim SendDB() As Byte = Encoding.Default.GetBytes("SEND-DB" & vbCr)
            SerialPortCom.Write(SendDB, 0, SendDB.Length)
            SerialPortCom.NewLine = vbCr
            SerialPortCom.Encoding = Encoding.Default
            Dim Linijka As String = ""
            Dim GotowaLinijka As Boolean = False
            Dim Czekacz As Integer = 0
            ' The idle counter resets after each data line, so the 400 one-millisecond waits limit
            ' the gap between lines rather than the total time. If nothing arrives at all, the
            ' table stays empty and no error is raised; if the data stops after some lines, an
            ' exception is thrown.
            While Not GotowaLinijka AndAlso Czekacz < 400
                While SerialPortCom.BytesToRead > 0
                    Linijka = SerialPortCom.ReadLine
                    If Linijka.StartsWith("OK-SEND-DB") Then
                        GotowaLinijka = True
                    Else
                        ' A line shorter than 20 characters, or a repeated code in the primary-key
                        ' column, makes this call throw. The exception propagates to Dzialaj's
                        ' handler.
                        TabelaKopiiBazy.Rows.Add(Linijka.Substring(7, DlugKod), Linijka.Substring(7))
                        Czekacz = 0
                    End If
                    ProgressBar1.Value = IdxRek
                    LblRodzajTransm.Text = "Pobieranie bazy danych z kolektora " & IdxRek & " / " & IleRek
                    Application.DoEvents()
                    IdxRek += 1
                End While
                Thread.Sleep(1)
                Czekacz += 1
            End While

            ProgressBar1.Value = IleRek
            LblRodzajTransm.Text = "Pobieranie bazy danych z kolektora " & IleRek & " / " & IleRek
            Application.DoEvents()
            If IdxRek > 0 AndAlso Not GotowaLinijka Then
                Throw New Exception("Utracono połączenie z kolektorem")
            End If
        Catch ex As Exception
            ' Rethrown so that Dzialaj reports the failure and stops the transfer.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Writes the copy table to the Bazy folder next to the local app data folder, as &lt;serial
    ''' number&gt;.txt. The first line is the database date as yyyy-MM-dd HH:mm:ss, followed by one
    ''' line per stored record without its prefix, all in UTF-8 with CRLF endings. FileMode.Create
    ''' replaces any earlier copy. Failures are shown as messages rather than thrown to the caller.
    ''' </summary>
    Private Sub ZapiszBazeDoPliku(ByRef TabelaKopiiBazy As DataTable, ByVal DataBazy As Date)
        Dim SciezkaZapisuKopii As String
        Dim FileOut As System.IO.FileStream = Nothing
        Try
            SciezkaZapisuKopii = System.IO.Directory.GetParent(Application.LocalUserAppDataPath).FullName & "\Bazy\"
            If Not System.IO.Directory.Exists(SciezkaZapisuKopii) Then System.IO.Directory.CreateDirectory(SciezkaZapisuKopii)
            ' The serial number label set by StatusKolektora names the file, so each collector has
            ' its own copy. When no serial number was reported, the name is "---".
            FileOut = System.IO.File.Open(SciezkaZapisuKopii & Me.LblNumerSeryjny.Text & ".txt", IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Read)
        Catch ex As Exception
            MessageBox.Show("Nie udało się utworzyć pliku z kopią bazy danych kolektora" & vbCrLf & ex.Message, "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try

        Try
            Dim BuforNaglowka As Byte() = System.Text.Encoding.UTF8.GetBytes(DataBazy.ToString("yyyy-MM-dd HH:mm:ss") & vbCrLf)
            Dim BuforLinii As Byte()
            FileOut.Write(BuforNaglowka, 0, BuforNaglowka.Length)
            Dim Idx As Integer = 0
            Dim MaxIdx As Integer = TabelaKopiiBazy.Rows.Count
            ProgressBar1.Maximum = MaxIdx
            ProgressBar1.Style = ProgressBarStyle.Blocks
            For Each Wiersz As DataRow In TabelaKopiiBazy.Rows
                BuforLinii = System.Text.Encoding.UTF8.GetBytes(Wiersz.Item(1).ToString & vbCrLf)
                FileOut.Write(BuforLinii, 0, BuforLinii.Length)
                Idx = Idx + 1
                ' Progress is refreshed every 10 rows rather than on each line.
                If (Idx Mod 10) = 0 Then
                    ProgressBar1.Value = Idx
                    LblRodzajTransm.Text = "Zapis kopii bazy danych z kolektora na dysk " & Idx & " / " & MaxIdx
                    Application.DoEvents()
                End If
            Next
            ProgressBar1.Value = ProgressBar1.Maximum
            LblRodzajTransm.Text = "Zapis kopii bazy danych z kolektora na dysk " & MaxIdx & " / " & MaxIdx
            Application.DoEvents()
            FileOut.Close()

        Catch ex As Exception
            Try
                ' FileOut is open at this point, because a failure to open it already returned
                ' above.
                FileOut.Close()
            Catch ex2 As Exception
            End Try
            MessageBox.Show("Wystąpił błąd podczas zapisu pliku z kopią bazy danych kolektora" & vbCrLf & ex.Message, "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the copy table from the per-serial copy file. Its lines hold records without the
    ''' 7-character prefix, so the key is the first 13 characters. The first line must equal the
    ''' collector's reported database date in yyyy-MM-dd HH:mm:ss; if it does not, the file is
    ''' dropped and PobierzBazeZKolektora fills the table instead. A read error is shown as a
    ''' message and keeps the rows already added.
    ''' </summary>
    Private Sub PobierzBazeZPliku(ByRef TabelaKopiiBazy As DataTable)
        Dim SciezkaZapisuKopii As String
        Dim FileIn As System.IO.StreamReader = Nothing
        Try
            SciezkaZapisuKopii = System.IO.Directory.GetParent(Application.LocalUserAppDataPath).FullName & "\Bazy\"
            If Not System.IO.Directory.Exists(SciezkaZapisuKopii) Then System.IO.Directory.CreateDirectory(SciezkaZapisuKopii)
            ' OpenText reads UTF-8, which matches the encoding that ZapiszBazeDoPliku writes.
            FileIn = System.IO.File.OpenText(SciezkaZapisuKopii & Me.LblNumerSeryjny.Text & ".txt")
        Catch ex As Exception
            MessageBox.Show("Nie udało się utworzyć pliku z kopią bazy danych kolektora" & vbCrLf & ex.Message, "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try

        Try
            Dim Linijka As String = ""
            ProgressBar1.Style = ProgressBarStyle.Marquee
            Dim Licznik As Integer = 0
            ' An empty file skips the date check and leaves the table empty, so every record is
            ' then sent.
            If Not FileIn.EndOfStream Then
                Dim LinijkaPliku As String = FileIn.ReadLine
                ' After KasujBaze the collector date is 2000-01-01 00:00:00, so a copy written for
                ' any later date fails this test and is replaced by a download.
                If LinijkaPliku.Trim <> DataBazyDanychKolekt.ToString("yyyy-MM-dd HH:mm:ss") Then
                    FileIn.Close()
                    ' Jak sie róznią, to się bierze z kolektora i zapisuje do pliku
                    PobierzBazeZKolektora(TabelaKopiiBazy)
                    Exit Sub
                End If
            End If
            While Not FileIn.EndOfStream
                Linijka = FileIn.ReadLine
                TabelaKopiiBazy.Rows.Add(Linijka.Substring(0, DlugKod), Linijka)
                Licznik = Licznik + 1
                If (Licznik Mod 10) = 0 Then
                    LblRodzajTransm.Text = "Odczyt kopii bazy danych kolektora " & Licznik
                    Application.DoEvents()
                End If
            End While
            FileIn.Close()
            LblRodzajTransm.Text = "Odczyt kopii bazy danych kolektora zakończony"
            ProgressBar1.Style = ProgressBarStyle.Blocks
            ProgressBar1.Value = ProgressBar1.Maximum
            Application.DoEvents()

        Catch ex As Exception
            Try
                FileIn.Close()
            Catch ex2 As Exception
            End Try
            MessageBox.Show("Wystąpił błąd podczas odczytu pliku z kopią bazy danych kolektora" & vbCrLf & ex.Message, "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the collector database with CLEAR-DB and then sets its database date to 2000-01-01
    ''' 00:00:00, waiting up to 100 polls of 10 ms for each confirmation. The status is refreshed
    ''' only when both confirmations arrive (IleOk = 2); otherwise a no-communication warning is
    ''' shown. This fixed date makes the status label show "---" and causes any existing copy file
    ''' to fail the date check.
    ''' </summary>
    Private Sub KasujBaze(ByVal WyswietlKomunikat As Boolean)
        Try
            If Not SerialPortCom.IsOpen Then
                UstawComa()
                SerialPortCom.Open()
            End If
            Dim Linijka As String = ""
            Dim IleCzekano As Integer = 0
            Dim IleOk As Integer = 0
            Dim CleanDB() As Byte = Encoding.Default.GetBytes("CLEAR-DB" & vbCr)
            SerialPortCom.Write(CleanDB, 0, CleanDB.Length)
            While IleCzekano < 100
                While SerialPortCom.BytesToRead > 0
                    Linijka &= SerialPortCom.ReadExisting
                End While
                If Linijka.IndexOf("OK-CLEAR-DB") >= 0 Then
                    IleOk += 1
                    Exit While
                Else
                    Thread.Sleep(10)
                End If
                IleCzekano = IleCzekano + 1
            End While
            Linijka = ""
            IleCzekano = 0
            Dim DateDB() As Byte = Encoding.Default.GetBytes("DATE-DB:2000-01-01 00:00:00" & vbCr)
            SerialPortCom.Write(DateDB, 0, DateDB.Length)
            While IleCzekano < 100
                While SerialPortCom.BytesToRead > 0
                    Linijka &= SerialPortCom.ReadExisting
                End While
                If Linijka.IndexOf("OK-DATE-DB") >= 0 Then
                    IleOk += 1
                    Exit While
                Else
                    Thread.Sleep(10)
                End If
                IleCzekano = IleCzekano + 1
            End While

            If IleOk = 2 Then
                StatusKolektora()
                If WyswietlKomunikat Then MessageBox.Show("Kasowanie zakończone powodzeniem", "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Brak komunikacji z kolektorem", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MessageBox.Show("Błąd otwarcia portu" & vbCrLf & ex.Message, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the COM port number and baud rate for the device type stored in the registry. Any
    ''' other or missing device type uses the last group of settings. The baud rate string is
    ''' converted implicitly, so a non-numeric value throws to the caller.
    ''' </summary>
    Private Sub UstawComa()
        If OdczytParam("Konfiguracja", "Domyślne urządzenie/port", "") = "8300 RS-232" Then
            SerialPortCom.PortName = "COM" & OdczytParam("Konfiguracja", "Numer portu Com dla 8300 RS-232", "1")
            SerialPortCom.BaudRate = OdczytParam("Konfiguracja", "Prędkość portu Com dla 8300 RS-232", "115200")
        ElseIf OdczytParam("Konfiguracja", "Domyślne urządzenie/port", "") = "8300 DOK-IR" Then
            SerialPortCom.PortName = "COM" & OdczytParam("Konfiguracja", "Numer portu Com dla 8300 DOK-IR", "3")
            SerialPortCom.BaudRate = OdczytParam("Konfiguracja", "Prędkość portu Com dla 8300 DOK-IR", "38400")
        ElseIf OdczytParam("Konfiguracja", "Domyślne urządzenie/port", "") = "8400 Bluetooth" Then
            SerialPortCom.PortName = "COM" & OdczytParam("Konfiguracja", "Numer portu Com dla 8400 Bluetooth", "5")
            SerialPortCom.BaudRate = OdczytParam("Konfiguracja", "Prędkość portu Com dla 8400 Bluetooth", "115200")
        Else
            SerialPortCom.PortName = "COM" & OdczytParam("Konfiguracja", "Numer portu Com dla 8400 VCOM", "7")
            SerialPortCom.BaudRate = OdczytParam("Konfiguracja", "Prędkość portu Com dla 8400 VCOM", "115200")
        End If
    End Sub

    ''' <summary>
    ''' Sends STATUS and collects text until OK-STATUS appears or 100 polls of 10 ms pass. The reply
    ''' is split into key:value lines ending in carriage returns and parsed into the form labels and
    ''' the fields that Dzialaj uses. Returns False and shows a message when there is no reply, no
    ''' program name, or a program outside the supported list.
    ''' </summary>
    Private Function StatusKolektora() As Boolean
        StatusKolektora = False

        Try
            If Not SerialPortCom.IsOpen Then
                UstawComa()
                SerialPortCom.Open()
            End If

            Dim Status As Byte() = Encoding.Default.GetBytes("STATUS" & vbCr)
            SerialPortCom.Write(Status, 0, Status.Length)
            Dim Linijka As String = ""
            Dim IleCzekano As Integer = 0
            While IleCzekano < 100
                While SerialPortCom.BytesToRead > 0
                    Linijka &= SerialPortCom.ReadExisting
                End While
                If Linijka.IndexOf("OK-STATUS") >= 0 Then
                    StatusKolektora = True
                    Exit While
                Else
                    Thread.Sleep(10)
                End If
                IleCzekano = IleCzekano + 1
            End While
            If Not StatusKolektora Then
                MessageBox.Show("Brak komunikacji z kolektorem", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                Dim Tablica As String() = Linijka.Split(vbCr)
                Dim WynikParsowania() As String
                Dim NumSeryj As String = "---"
                Dim ProgramNaKolektorze As String = ""
                Dim IleWTowarach As Integer = -1
                Dim IleWTransakc As Integer = -1
                Dim WolnaPamiec As Integer = -1
                Dim SysDataCzas As Date
                Dim DataSystem As String = ""
                Dim DataBazaStr As String = ""
                Dim CzasSystem As String = ""
                For Each Pozycja As String In Tablica
                    Try
                        ' The split happens at the first colon only, so values containing colons,
                        ' such as the system time, stay whole. Lines without a colon and
                        ' non-numeric counts are ignored by the empty handler, which leaves -1 and
                        ' shows "---".
                        WynikParsowania = Pozycja.Split(":".ToCharArray, 2)
                        If WynikParsowania(0) = "S/N" Then
                            NumSeryj = WynikParsowania(1)
                        ElseIf WynikParsowania(0) = "Program" Then
                            ProgramNaKolektorze = WynikParsowania(1)
                        ElseIf WynikParsowania(0) = "Records DB" Then
                            IleWTowarach = CInt(WynikParsowania(1))
                        ElseIf WynikParsowania(0) = "Transactions" Then
                            IleWTransakc = CInt(WynikParsowania(1))
                        ElseIf WynikParsowania(0) = "Free mem." Then
                            WolnaPamiec = CInt(WynikParsowania(1))
                        ElseIf WynikParsowania(0) = "Date DB" Then
                            DataBazaStr = WynikParsowania(1)
                        ElseIf WynikParsowania(0) = "System date" Then
                            DataSystem = WynikParsowania(1)
                        ElseIf WynikParsowania(0) = "System time" Then
                            CzasSystem = WynikParsowania(1)
                        End If
                    Catch ex As Exception

                    End Try
                Next
                ' A missing program name fails the status. A missing serial number keeps the "---"
                ' default in the label.
                If ProgramNaKolektorze = "" Then
                    MessageBox.Show("Nie rozponano wersji oprogramowania w kolektorze", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    StatusKolektora = False
                    Exit Function
                ElseIf NumSeryj <> "" Then
                    LblNumerSeryjny.Text = NumSeryj
                End If

                LblWersjaProgramu.Text = ProgramNaKolektorze

                ' Only program strings containing one of the three listed markers are accepted.
                ' Each marker contains "ver.", which the flag search below relies on.
                If ProgramNaKolektorze.IndexOf("PCM ver.2") = -1 And ProgramNaKolektorze.IndexOf("EtDruk ver.2") = -1 And ProgramNaKolektorze.IndexOf("EtDruk ver.3") = -1 Then
                    MessageBox.Show("Nieobsługiwana wersja oprogramowania w kolektorze", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    StatusKolektora = False
                    Exit Function
                End If

                Dim IdxVer As Integer
                Dim IdxProd As Integer
                Dim IdxJM2 As Integer
                ' Optional fields are announced by letters after "ver.": a P enables the producer
                ' field and a J the second unit. For a reply such as "EtDruk ver.3 PJ", ver. is at
                ' index 7, P at 13 and J at 14, so both flags are set, while "EtDruk ver.2" sets
                ' neither.
                IdxVer = ProgramNaKolektorze.IndexOf("ver.")
                IdxProd = ProgramNaKolektorze.IndexOf("P", IdxVer)
                ProducentWbazie = IdxProd > 2
                IdxJM2 = ProgramNaKolektorze.IndexOf("J", IdxVer)
                JM2Wbazie = IdxJM2 > 2

                ' Unparsable dates leave Date.MinValue. The labels below show it as "---", because
                ' only years after 2000 are displayed.
                DateTime.TryParse(DataBazaStr, DataBazyDanychKolekt)
                DateTime.TryParse(DataSystem & " " & CzasSystem, SysDataCzas)

                LblWolnaPamiec.Text = IIf(WolnaPamiec >= 0, WolnaPamiec, "---")
                LblIleTowarow.Text = IIf(IleWTowarach >= 0, IleWTowarach, "---")
                LblIleTransakcji.Text = IIf(IleWTransakc >= 0, IleWTransakc, "---")
                LblDataBazyDanychKolekt.Text = IIf(Year(DataBazyDanychKolekt) > 2000, DataBazyDanychKolekt.ToString("yyyy-MM-dd HH:mm:ss"), "---")
                LblDataSystKolektora.Text = IIf(Year(SysDataCzas) > 2000, SysDataCzas.ToString("yyyy-MM-dd HH:mm:ss"), "---")

                ' A collector clock that differs from this computer by more than two minutes
                ' either way, including an unparsed time, triggers an offer to set the date and
                ' then the time. The two commands are separated by one-second pauses, and their
                ' replies are not read.
                If SysDataCzas < Now.AddMinutes(-2) Or SysDataCzas > Now.AddMinutes(2) Then
                    If MessageBox.Show("Czas systemowy kolektora różni się od czasu w komputerze." & vbCrLf & "Czy zaktualizować czas w kolektorze?", "Uwaga", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                        ' aktualizuje datę
                        Dim arrData() As Byte = Encoding.Default.GetBytes("SYS-DATE:" & Now.ToString("yyyy-MM-dd") & vbCr)
                        SerialPortCom.Write(arrData, 0, arrData.Length)
                        Thread.Sleep(1000)
                        ' aktualizuje czas
                        Dim arrCzas() As Byte = Encoding.Default.GetBytes("SYS-TIME:" & Now.ToString("HH:mm:ss") & vbCr)
                        SerialPortCom.Write(arrCzas, 0, arrCzas.Length)
                        Thread.Sleep(1000)
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Błąd otwarcia portu" & vbCrLf & ex.Message, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Function

    ''' <summary>
    ''' Appends a timestamped line with the code and name to Inwent\Błędne_kody.txt in the
    ''' executable's folder. Any error, such as a missing folder, is swallowed, so logging does not
    ''' interrupt the send loop.
    ''' </summary>
    Public Sub ZaDlugiKod(ByVal Kod As String, ByVal Nazwa As String)
        Try
            Dim FileOut As System.IO.FileStream = IO.File.Open(Application.StartupPath & "\Inwent\Błędne_kody.txt", IO.FileMode.Append, IO.FileAccess.Write)
            Dim NowyRekord As Byte() = Encoding.Default.GetBytes(Now.ToString("yyyy-MM-dd HH:mm:ss") & " - Za długi kod: " & Kod & " (" & Nazwa & ")" & vbCrLf)
            FileOut.Write(NowyRekord, 0, NowyRekord.Length)
            FileOut.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when LiczbaTow exceeds CInt(16000000 / DlugRekorduDB). With the default widths
    ''' that is 16000000 / 194 ≈ 82474.2, rounded to 82474.
    ''' </summary>
    Private Function SprawdzIlosc(ByVal LiczbaTow As Integer) As Boolean
        SprawdzIlosc = False

        Try
            Dim MaxLiczbaRekord As Integer = CInt(16000000 / DlugRekorduDB)
            If LiczbaTow > MaxLiczbaRekord Then SprawdzIlosc = True
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Stops the fade timer, closes the port while ignoring errors, and ends the application.
    ''' </summary>
    Private Sub Pozamykaj()
        TimerUp.Enabled = False

        Try
            If SerialPortCom.IsOpen Then SerialPortCom.Close()
        Catch ex As Exception
        End Try
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Raises opacity by 0.05 per tick until it reaches 0.8, then stops and clears TopMost so the
    ''' window no longer stays above others.
    ''' </summary>
    Private Sub TimerUp_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerUp.Tick
        Me.Opacity = Me.Opacity + 0.05
        Application.DoEvents()
        If Me.Opacity >= 0.8 Then
            TimerUp.Stop()
            Me.TopMost = False
        End If
    End Sub

    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Zamknij = True
    End Sub

    ''' <summary>
    ''' The timer is disabled first so this handler runs only once; otherwise the DoEvents calls in
    ''' Dzialaj could deliver further ticks during the transfer. The port is then closed and, after
    ''' a 300 ms pause, reopened with the current settings.
    ''' </summary>
    Private Sub TimerStart_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerStart.Tick
        TimerStart.Enabled = False

        If SerialPortCom.IsOpen Then
            SerialPortCom.Close()
        End If
        System.Threading.Thread.Sleep(300)
        Try
            UstawComa()
            SerialPortCom.Open()
            Dzialaj()
        Catch ex As Exception
            ' If the port cannot be opened, the user is asked to put the collector into
            ' communication mode. Choosing OK runs Dzialaj, whose StatusKolektora call tries to
            ' open the port again.
            If MessageBox.Show("Wciśnij klawisz 6 w głównym menu kolektora" & vbCrLf & "i umieść kolektor w doku komunikacyjnym.", "Komunikacja z kolektorem", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then
                Dzialaj()
            End If
        End Try
    End Sub

End Class
