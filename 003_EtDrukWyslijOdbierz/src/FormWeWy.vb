' Runs a Windows Forms window that exchanges data with a handheld data collector over
' SerialPortCom: it sends a tab-separated product file as fixed-width records, pulls transaction
' documents into text files, clears the collector's products or documents and sets its clock. Each
' button handler disables the controls and calls StatusKolektora, which closes and reopens the
' port, sends STATUS and refreshes the labels and the optional-field flags. The handler then
' issues its own CR-terminated command and polls for an OK reply before closing the port and
' re-enabling the controls. Several labels double as shared state: LblIleTowarow, LblIleTransakcji
' and LblNumerSeryjny are read back to choose the record prefix, to skip empty receives and to
' name the local copy of the collector's product list. Differential sends compare each record
' against that copy, kept in a per-serial-number file whose header date must match the collector's
' database date, or else the list is fetched again with SEND-DB.
Imports System.IO
Imports System.IO.Ports
Imports System.Threading
Imports Microsoft.Win32


''' <summary>
''' The form owns one SerialPortCom that every command method opens on demand through UstawComa; a
''' handler that leaves it open is expected to close it, or Pozamykaj does so at the end of a send.
''' </summary>
Public Class FormWeWy
    ''' <summary>
    ''' Set to True by closing the form and by the collector's error replies during a send; once
    ''' True, the send loop only advances its counter for the remaining lines, and the closing
    ''' DATE-DB, PROGRAM, BACKLIGHT and BEEP commands are skipped. Wyslij clears it before its loop
    ''' starts.
    ''' </summary>
    Private Przerwij As Boolean = False
    Private KatalogPlikow As String
    Private KatalogTransmisjiZKolektorem As String
    ''' <summary>
    ''' Used both as the registry subkey name for ZapiszParam and OdczytParam and as the application
    ''' name for SaveSetting and GetSetting, so changing it orphans all saved settings and window
    ''' positions.
    ''' </summary>
    Private NazwaApl As String = "EtDruk - KC-Firma"
    ''' <summary>
    ''' Filled by StatusKolektora from the collector's "Date DB" line; an unparsable value leaves
    ''' DateTime.MinValue. PobierzBazeZPliku compares the first line of the local copy with this
    ''' value formatted as yyyy-MM-dd HH:mm:ss.
    ''' </summary>
    Private DataBazyDanychKolekt As DateTime = Nothing
    Private KasujBezPytania As Boolean = True
    Private TransmisjaRoznicowa As Boolean = False
    ''' <summary>
    ''' Field widths of one product record sent with ADO-DB or ADD-DB. Every consumer that slices
    ''' records (Substring(7, DlugKod), Substring(0, DlugKod)) depends on DlugKod, so the code field
    ''' width must match what the collector returns from SEND-DB.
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
    ''' With the widths above this evaluates to 17 + 177 = 194; it counts DlugCenaPrzel, which the
    ''' record built in Wyslij does not write.
    ''' </summary>
    Private DlugRekorduDB As Integer = 17 + DlugKod + DlugNazwa + DlugCenaDet + DlugCenaZak + DlugStan + DlugVAT + DlugJM + DlugCKU + DlugCenaPrzel + DlugPrzelicznik + DlugWysylacUrz + DlugDataZmiany
    ''' <summary>
    ''' 194 + 25 + 8 = 227 with the current widths, the base length plus both optional fields.
    ''' </summary>
    Private DlugRekorduDBMax As Integer = DlugRekorduDB + DlugProducent + DlugJM2
    Private Zaladowane As Boolean = False
    ''' <summary>
    ''' Both flags are recomputed by every successful StatusKolektora call from the collector's
    ''' program string, so the record layout follows the collector that answered last.
    ''' </summary>
    Private ProducentWbazie As Boolean = False
    Private JM2Wbazie As Boolean = False

    ''' <summary>
    ''' On any configuration problem the controls are disabled and the method returns before
    ''' Zaladowane is set and before the saved window position is restored.
    ''' </summary>
    Private Sub FormWeWy_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PanelWysuwany.BackColor = Color.White
        LblRodzajTransm.Text = ""
        Try
            KatalogPlikow = OdczytParam("Konfiguracja", "Katalog Plików", "")
            KatalogTransmisjiZKolektorem = OdczytParam("Konfiguracja", "Katalog transmisji z kolektorem danych", "")
            ' Both directories are required: KatalogPlikow receives the documents and
            ' KatalogTransmisjiZKolektorem holds the product file to send; an empty registry value
            ' for either one disables the form.
            If KatalogPlikow = "" Or KatalogTransmisjiZKolektorem = "" Then
                MessageBox.Show("Program do ubsługi kolektora danych EtDruk nie jest skonfigurowany" & vbCrLf & "Uruchom program konfiguracyjny EtDruk", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                BlokujBut()
                Exit Sub
            End If
            ' A trailing backslash is ensured here because later paths are built by plain
            ' concatenation, for example KatalogPlikow & "nowe".
            If Not KatalogPlikow.EndsWith("\") Then
                KatalogPlikow = KatalogPlikow & "\"
            End If
            If Not KatalogTransmisjiZKolektorem.EndsWith("\") Then
                KatalogTransmisjiZKolektorem = KatalogTransmisjiZKolektorem & "\"
            End If
            ' Only a computer whose registry says "Tak" for this setting may talk to the
            ' collector; a missing value reads as "" and also disables the form.
            If OdczytParam("Konfiguracja", "Transmisyjny", "") <> "Tak" Then
                MessageBox.Show("Ten komputer nie jest skonfigurowany jako transmisyjny do kolektora.", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Information)
                BlokujBut()
                Exit Sub
            End If
            ' The radio buttons chosen here are what UstawComa later reads to pick the port number
            ' and speed; an unknown or missing value selects the fourth option.
            If OdczytParam("Konfiguracja", "Domyślne urządzenie/port", "") = "8300 RS-232" Then
                RadioCom8300RS.Checked = True
            ElseIf OdczytParam("Konfiguracja", "Domyślne urządzenie/port", "") = "8300 DOK-IR" Then
                RadioCom8300Dok.Checked = True
            ElseIf OdczytParam("Konfiguracja", "Domyślne urządzenie/port", "") = "8400 Bluetooth" Then
                RadioCom8400Bt.Checked = True
            Else
                RadioCom8400VCom.Checked = True
            End If
            ' A missing value defaults to "Nie", so received documents are kept on the collector
            ' until the user confirms deletion.
            If OdczytParam("Konfiguracja", "Kasuj bez pytania", "Nie") = "Tak" Then
                KasujBezPytania = True
            Else
                KasujBezPytania = False
            End If
            ' A missing value defaults to differential mode, which ButSynchronizuj reads through
            ' TransmisjaRoznicowa.
            If OdczytParam("Konfiguracja", "Domyślny rodzaj transmisji", "Transmisja różnicowa") = "Transmisja różnicowa" Then
                TransmisjaRoznicowa = True
            Else
                TransmisjaRoznicowa = False
            End If
        Catch ex As Exception
            MessageBox.Show("Wystąpił błąd podczas odczytu konfiguracji" & vbCrLf & "(" & ex.Message & ")", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            BlokujBut()
            Exit Sub
        End Try

        Zaladowane = True

        ' Runs only after configuration loaded; FormWeWy_Closing saves the position in every case.
        OdczytajPoz(Me)
    End Sub

    ''' <summary>
    ''' Setting Przerwij lets a send that is still pumping messages through Application.DoEvents
    ''' stop processing records at its next line.
    ''' </summary>
    Private Sub FormWeWy_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ZapiszPoz(Me)
        Przerwij = True
    End Sub

    ''' <summary>
    ''' Writes a string value under the current user's registry key for this application and group,
    ''' creating the key if needed; errors are rethrown to the caller.
    ''' </summary>
    Private Sub ZapiszParam(ByVal Grupa As String, ByVal NazwaParam As String, ByVal WartoscParam As String)
        Try
            Dim Klucz As RegistryKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\\PELRIMEX\\" & NazwaApl & "\\" & Grupa, RegistryKeyPermissionCheck.ReadWriteSubTree)
            Klucz.SetValue(NazwaParam, WartoscParam)
            Klucz.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns WartoscDomyslna when the group key does not exist or when the value is missing;
    ''' other errors are rethrown, which FormWeWy_Load turns into a disabled form.
    ''' </summary>
    Private Function OdczytParam(ByVal Grupa As String, ByVal NazwaParam As String, ByVal WartoscDomyslna As String) As String
        Try
            Dim Klucz As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\PELRIMEX\\" & NazwaApl & "\\" & Grupa, False)
            If Klucz Is Nothing Then Return WartoscDomyslna
            ' The registry Object is converted to String on assignment to the function result, and
            ' the key is closed afterwards.
            OdczytParam = Klucz.GetValue(NazwaParam, WartoscDomyslna)
            Klucz.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Bounds are stored only in the normal state so that a maximized or minimized window does not
    ''' overwrite the restore bounds; the window state is always stored, as its numeric value.
    ''' </summary>
    Public Sub ZapiszPoz(ByRef Formul As System.Windows.Forms.Form)
        'zapisywanie pozycji i rozmiaru okna
        If Formul.WindowState = FormWindowState.Normal Then
            ' SaveSetting stores each value as a string under NazwaApl and the form's Name, which
            ' OdczytajPoz reads back with the same keys.
            SaveSetting(NazwaApl, Formul.Name, "Left", Formul.Left)
            SaveSetting(NazwaApl, Formul.Name, "Top", Formul.Top)
            SaveSetting(NazwaApl, Formul.Name, "Width", Formul.Width)
            SaveSetting(NazwaApl, Formul.Name, "Height", Formul.Height)
        End If
        SaveSetting(NazwaApl, Formul.Name, "WindowState", Formul.WindowState)
    End Sub

    ''' <summary>
    ''' The form's current bounds serve as defaults, so a missing Left, Top, Width or Height keeps
    ''' the designer value.
    ''' </summary>
    Public Sub OdczytajPoz(ByRef Formul As System.Windows.Forms.Form)
        'odczytywanie pozycji i rozmiaru okna
        Dim NLeft As Integer = Formul.Left
        ' On a first run the WindowState setting is "", its conversion to FormWindowState fails,
        ' and the Catch puts back all four bounds and forces the normal state.
        Dim NTop As Integer = Formul.Top
        Dim NWidth As Integer = Formul.Width
        Dim NHeight As Integer = Formul.Height
        Try
            Formul.Left = GetSetting(NazwaApl, Formul.Name, "Left", NLeft)
            Formul.Top = GetSetting(NazwaApl, Formul.Name, "Top", NTop)
            Formul.Width = GetSetting(NazwaApl, Formul.Name, "Width", NWidth)
            Formul.Height = GetSetting(NazwaApl, Formul.Name, "Height", NHeight)
            Formul.WindowState = GetSetting(NazwaApl, Formul.Name, "WindowState", "")
        Catch ex As System.Exception  'blad wystepuje gdy wartosc jest pusta
            Formul.Left = NLeft
            Formul.Top = NTop
            Formul.Width = NWidth
            Formul.Height = NHeight
            Formul.WindowState = FormWindowState.Normal
        End Try
    End Sub

    ''' <summary>
    ''' Collapses the sliding panel first so it does not stay open over disabled controls;
    ''' OdBlokujBut re-enables the same three controls but does not slide the panel out again.
    ''' </summary>
    Private Sub BlokujBut()
        Schowaj()
        PanelWew.Enabled = False
        ButStatus.Enabled = False
        ButSynchronizuj.Enabled = False
    End Sub

    Private Sub OdBlokujBut()
        PanelWew.Enabled = True
        ButStatus.Enabled = True
        ButSynchronizuj.Enabled = True
    End Sub

    ''' <summary>
    ''' Parses a decimal written with either a comma or a dot by switching it to the current
    ''' culture's separator. Example with a comma culture: "12.50" becomes "12,50", which gives
    ''' 12.5; ".5" first becomes "0.5" and then 0.5. An empty or non-numeric field makes CDec throw,
    ''' which ends the whole send in Wyslij's outer Catch.
    ''' </summary>
    Private Function Num(ByVal Liczba As String) As Decimal
        If Liczba.StartsWith(",") Or Liczba.StartsWith(".") Then Liczba = "0" & Liczba
        If Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "." Then
            Return CDec(Liczba.Replace(",", Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator))
        Else
            Return CDec(Liczba.Replace(".", Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator))
        End If
    End Function

    ''' <summary>
    ''' Always formats with a dot and two decimals regardless of culture; 12.5 gives "12.50" whether
    ''' the culture wrote "12,50" or "12.50".
    ''' </summary>
    Private Function Num(ByVal Liczba As Decimal) As String
        Return Liczba.ToString("0.00").Replace(",", ".")
    End Function

    Private Function Num3(ByVal Liczba As Decimal) As String
        Return Liczba.ToString("0.000").Replace(",", ".")
    End Function

    ''' <summary>
    ''' Formats with two decimals and a dot, then pads with spaces and cuts to exactly Dlugosc
    ''' characters. Width 8: 1234.5 gives "1234.50 "; 123456789 gives "123456789.00", cut to
    ''' "12345678", so the integer part is silently truncated.
    ''' </summary>
    Private Function Num(ByVal Liczba As Decimal, ByVal Dlugosc As Integer) As String
        Return Mid(Liczba.ToString("0.00").Replace(",", ".").Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace("  ", " ").Replace("  ", " ").Trim & StrDup(Dlugosc, " "), 1, Dlugosc)
    End Function

    ''' <summary>
    ''' Same as the two-decimal version but with three decimals; width 8 turns 1.5 into "1.500   ".
    ''' </summary>
    Private Function Num3(ByVal Liczba As Decimal, ByVal Dlugosc As Integer) As String
        Return Mid(Liczba.ToString("0.000").Replace(",", ".").Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace("  ", " ").Replace("  ", " ").Trim & StrDup(Dlugosc, " "), 1, Dlugosc)
    End Function

    ''' <summary>
    ''' Turns tabs, CR and LF into spaces so no field can carry the CR that ends a record, folds
    ''' runs of up to four spaces into one (two passes), trims, and then pads or cuts to exactly
    ''' Dlugosc characters. Txt("AB", 5) gives "AB   "; a 90-character name in an 80-character field
    ''' loses its last 10 characters.
    ''' </summary>
    Private Function Txt(ByVal Tresc As String, ByVal Dlugosc As Integer) As String
        Return Mid(Tresc.Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace("  ", " ").Replace("  ", " ").Trim & StrDup(Dlugosc, " "), 1, Dlugosc)
    End Function

    ''' <summary>
    ''' Sends the product file to the collector, either every line (Wszystko) or only lines whose
    ''' record differs from the local copy of the collector's list (Zmiany), then saves the new copy
    ''' and finishes with date, program, backlight and beep commands. Every exit after the status
    ''' check passes through Pozamykaj at Konczymy, which closes the port and re-enables the
    ''' controls.
    ''' </summary>
    Private Sub Wyslij(ByVal TypTransm As TypTransmisji)
        BlokujBut()
        ' The file name comes from the registry with a default and is always looked up in the
        ' collector transfer directory.
        Dim NazwaPliku As String = KatalogTransmisjiZKolektorem & OdczytParam("Konfiguracja", "Ostatni wysłany plik", "EtDruk_send.txt")

        Try 'sprawdzanie pliku z bazą danych
            LblRodzajTransm.Text = "Sprawdzanie pliku"
            ProgressBar1.Style = ProgressBarStyle.Marquee
            Application.DoEvents()
            ' These early exits restore the controls themselves because they leave before the port
            ' has been touched and before Konczymy is reached.
            If Not File.Exists(NazwaPliku) Then
                MessageBox.Show("Brak pliku z bazą danych:" & vbCrLf & NazwaPliku, "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                OdBlokujBut()
                LblRodzajTransm.Text = ""
                ProgressBar1.Style = ProgressBarStyle.Blocks
                Exit Sub
            Else
                Dim DataBazy As DateTime = File.GetLastWriteTime(NazwaPliku)
                ' Shows the file's last write time so the user can refuse a stale file; the
                ' question text depends on whether a differential or full send was chosen.
                If MessageBox.Show("Czas ostatniej aktualizacji pliku bazy danych to:" & vbCrLf & DataBazy.ToString("yyyy-MM-dd HH:mm:ss") & vbCrLf & "Czy chcesz " & IIf(TypTransm = TypTransmisji.Zmiany, "zaktualizować nim kolektor?", "wysłać go do kolektora?").ToString(), "Uwaga", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    OdBlokujBut()
                    LblRodzajTransm.Text = ""
                    ProgressBar1.Style = ProgressBarStyle.Blocks
                    Exit Sub
                End If
            End If
            LblRodzajTransm.Text = ""
            ProgressBar1.Style = ProgressBarStyle.Blocks
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Error)
            OdBlokujBut()
            Exit Sub
        End Try
        Application.DoEvents()
        ' This call reconnects the port and refreshes LblIleTowarow, LblNumerSeryjny,
        ' ProducentWbazie and JM2Wbazie, all of which the record building below reads; if it fails
        ' nothing is sent and control falls through to Konczymy.
        If StatusKolektora() Then
            LblRodzajTransm.Text = "Przygotowanie danych do wysłania"
            ProgressBar1.Style = ProgressBarStyle.Marquee
            Application.DoEvents()
            ' KasujBaze calls StatusKolektora after a successful clear, so LblIleTowarow becomes
            ' "0" and the records below are then sent with the ADO-DB prefix.
            If TypTransm = TypTransmisji.Wszystko And LblIleTowarow.Text <> "0" Then
                If MessageBox.Show("Wybrano wysłanie wszystkich towarów, a w kolektorze znajdują się już jakieś towary." & vbCrLf & "Czy chcesz usunąć z kolektora dotychczasowe towary, aby transmisja była szybsza?", "Uwaga", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    KasujBaze(False)
                End If
            End If
            Dim Linie As String()

            Dim CenaDetZCentami As Decimal
            Dim CenaZakZCentami As Decimal
            Dim Stan As Decimal
            Dim StanTxt As String
            ' The date sent as DATE-DB and written into the copy header is the product file's write
            ' time, not the date read by STATUS.
            Dim DataBazy As DateTime
            Dim VAT As String
            Dim JednostkaMiary As String
            Dim TrescPelna As String
            Dim DataZmiany As String
            Dim CKU As String
            Dim WysylacUrz As String
            Dim NazwaTowaru As String
            Dim Producent As String
            Dim JednostkaMiary2 As String
            Dim Przelicznik As Decimal

            Dim TablicaKopiiBazy As DataTable
            Dim Wys As Integer
            Dim EAN As String
            Dim Wstaw As Boolean

            Dim DataRekord As DataRow = Nothing
            Dim Message As String
            Dim ex As Exception
            Try
                ' DataBazy is taken from the file again here; if that fails, Now is used so that a
                ' date is still sent with DATE-DB and written into the copy header.
                ProgressBar1.Value = 0
                DataBazy = Now()
                Try
                    DataBazy = File.GetLastWriteTime(NazwaPliku)
                Catch ex
                    DataBazy = Now()
                End Try
                ' Lines are decoded with the system's default ANSI code page, the same encoding
                ' used to put records on the wire.
                Linie = File.ReadAllLines(NazwaPliku, System.Text.Encoding.Default)

                Dim LiczbaLinii As Integer = Linie.Length
                ' An empty product file ends the send immediately; Pozamykaj has already closed
                ' the port and re-enabled the controls.
                If LiczbaLinii = 0 Then
                    MessageBox.Show("Brak danych do wysłania", "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Pozamykaj()
                    Exit Sub
                End If
                Application.DoEvents()

                '-------------------------- przygotownie tabeli kopii bazy danych ------------------------------------------------

                TablicaKopiiBazy = New DataTable
                ' The table holds the collector's current list, keyed by the padded code column so
                ' that Rows.Find can look up one record per code; adding the same key twice raises
                ' a constraint exception, which reaches the outer Catch or PobierzBazeZPliku's
                ' Catch.
                TablicaKopiiBazy.Columns.Add("EAN", GetType(String))
                TablicaKopiiBazy.Columns.Add("Rekord", GetType(String))
                TablicaKopiiBazy.PrimaryKey = New DataColumn() {TablicaKopiiBazy.Columns(0)}


                If TypTransm = TypTransmisji.Zmiany Then
                    '-------------------------- pobieranie kolektorowej bazy danych --------------------

                    If LblIleTowarow.Text = "0" Then
                        ' With no products on the collector there is nothing to compare against,
                        ' so a differential send is switched to a full one and the table stays
                        ' empty, which makes every line count as new.
                        TypTransm = TypTransmisji.Wszystko
                    Else
                        LblRodzajTransm.Text = "Sprawdzenie kopii bazy kolektora"
                        ProgressBar1.Style = ProgressBarStyle.Marquee
                        Application.DoEvents()


                        'sprawdzanie nazwy katalodu
                        Dim KatalogBazy As String = Directory.GetParent(Application.LocalUserAppDataPath).FullName & "\Bazy\"

                        'sastawianie katalogu z plikami
                        If Not Directory.Exists(KatalogBazy) Then
                            ' The copy directory is "Bazy" under the parent of the per-user
                            ' application data path, shared with ZapiszBazeDoPliku and
                            ' PobierzBazeZPliku.
                            Directory.CreateDirectory(KatalogBazy)
                        End If
                        ' The copy file is named after the serial number shown by StatusKolektora,
                        ' passed through NazPliku; when it is missing the list is downloaded with
                        ' SEND-DB, and PobierzBazeZPliku itself falls back to the download when
                        ' the copy's date does not match.
                        If File.Exists(KatalogBazy & NazPliku(LblNumerSeryjny.Text) & ".txt") Then
                            'wczytywanie bazy danych pliku
                            PobierzBazeZPliku(TablicaKopiiBazy)
                        Else
                            'wczytywanie bazy danych kolektora
                            PobierzBazeZKolektora(TablicaKopiiBazy)
                        End If
                    End If

                    '-----------------------------------------------------------------
                End If
                LblRodzajTransm.Text = "Wysyłanie danych"
                ProgressBar1.Style = ProgressBarStyle.Blocks
                ' The bar counts every line of the file, including lines that are skipped as
                ' short, too long or unchanged.
                ProgressBar1.Maximum = LiczbaLinii
                Application.DoEvents()

                Dim LicznikDod As Integer
                Dim LicznikUpd As Integer
                LicznikDod = 0
                LicznikUpd = 0
                ' Cleared here so that an earlier stop does not block a new send; an error reply
                ' during this send sets it again.
                Przerwij = False
                ' A failure to open only shows a warning; the loop then continues and the first
                ' write on the closed port throws, which the outer Catch reports.
                Try
                    If Not SerialPortCom.IsOpen Then
                        UstawComa()
                        SerialPortCom.Open()
                    End If
                Catch ex
                    MessageBox.Show("Błąd otwarcia portu" & vbCrLf & ex.Message, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try

                ' Wys counts processed lines; Wyslano turns True after the first write and means
                ' that a reply is pending, which the next write waits for first, so at most one
                ' record is ever unacknowledged.
                Wys = 0
                Dim Wyslano As Boolean = False
                For Each LiniaBazy As String In Linie
                    ' Lines with fewer than 13 tab-separated fields are skipped without notice but
                    ' still advance the progress counter.
                    Dim LiniaBazyTab As String() = LiniaBazy.Split(vbTab)
                    If LiniaBazyTab.Length >= 13 And Not Przerwij Then


                        ' Fields are taken by position: 0 code, 1 name, 2 retail price, 3 purchase
                        ' price, 4 stock, 5 VAT, 6 unit, 7 CKU, 8 conversion factor, 9 send flag,
                        ' 10 change date, 11 producer, 12 second unit.
                        EAN = Trim(LiniaBazyTab(0) & " ")
                        NazwaTowaru = LiniaBazyTab(1)
                        CenaDetZCentami = Num(LiniaBazyTab(2))
                        CenaZakZCentami = Num(LiniaBazyTab(3))
                        Stan = Num(LiniaBazyTab(4))
                        StanTxt = Num3(Stan)
                        ' Stock is written with three decimals; if that text exceeds 10 characters
                        ' it is replaced by " ---". Example: 123456.000 has 10 characters and is
                        ' kept, 1234567.000 has 11 and is sent as " ---".
                        If StanTxt.Length > DlugStan Then StanTxt = " ---"
                        VAT = LiniaBazyTab(5)
                        JednostkaMiary = LiniaBazyTab(6)
                        CKU = LiniaBazyTab(7)
                        Przelicznik = Num(LiniaBazyTab(8))
                        WysylacUrz = LiniaBazyTab(9)
                        DataZmiany = LiniaBazyTab(10)
                        Producent = LiniaBazyTab(11)
                        JednostkaMiary2 = LiniaBazyTab(12)

                        ' The length test uses the code before "?" characters are removed below,
                        ' so a 14-character code containing a "?" is still logged and skipped.
                        If EAN.Length > DlugKod Then 'jęsli kod kreskowy jest za długi
                            ZaDlugiKod(EAN, NazwaTowaru)
                        Else
                            ' Every record starts with a 7-character prefix: ADO-DB: when the
                            ' collector reported no products, ADD-DB: otherwise. Substring(7)
                            ' strips the prefix, so the stored copy compares the same under either
                            ' one. The DlugKod characters after the prefix are the code, which
                            ' PobierzBazeZKolektora (Substring(7, DlugKod)) and PobierzBazeZPliku
                            ' (Substring(0, DlugKod)) rely on. Field widths come from the Dlug*
                            ' values in the order written: 169 characters, plus 25 and 8 when the
                            ' optional fields are on.
                            TrescPelna = IIf(LblIleTowarow.Text = 0, "ADO-DB:", "ADD-DB:").ToString _
                                    & Txt(EAN.Replace("?", ""), DlugKod) _
                                    & Txt(NazwaTowaru, DlugNazwa) _
                                    & Num(CenaDetZCentami, DlugCenaDet) _
                                    & Num(CenaZakZCentami, DlugCenaZak) _
                                    & Txt(StanTxt, DlugStan) _
                                    & Txt(VAT, DlugVAT) _
                                    & Txt(JednostkaMiary.Trim, DlugJM) _
                                    & Txt(CKU.Trim, DlugCKU) _
                                    & Num3(Przelicznik, DlugPrzelicznik) _
                                    & Txt(WysylacUrz.Trim, DlugWysylacUrz) _
                                    & Txt(DataZmiany.Trim, DlugDataZmiany)
                            ' The optional producer and second-unit fields are appended only when
                            ' the last STATUS reply announced them, giving 194 or 202 characters
                            ' with the prefix, or 227 with both.
                            If ProducentWbazie Then TrescPelna = TrescPelna & Txt(Producent, DlugProducent)
                            If JM2Wbazie Then TrescPelna = TrescPelna & Txt(JednostkaMiary2, DlugJM2)
                            Wstaw = True
                            ' Three outcomes: an unknown code is added and sent; a code whose
                            ' stored record is identical is skipped; a code whose record differs
                            ' has its stored record replaced and is sent. In a full send the table
                            ' starts empty, so only a repeated code later in the same file can be
                            ' skipped.
                            DataRekord = TablicaKopiiBazy.Rows.Find(TrescPelna.Substring(7, DlugKod))
                            If DataRekord Is Nothing Then
                                TablicaKopiiBazy.Rows.Add(TrescPelna.Substring(7, DlugKod), TrescPelna.Substring(7))
                            Else
                                ' The comparison is on the record without its prefix, so a switch
                                ' between ADO-DB and ADD-DB alone never forces a resend.
                                If DataRekord(1) = TrescPelna.Substring(7) Then
                                    Wstaw = False
                                Else
                                    TablicaKopiiBazy.Rows(TablicaKopiiBazy.Rows.IndexOf(DataRekord))(1) = TrescPelna.Substring(7)
                                End If
                            End If
                            ' The CR terminator is added only after the table was updated, so the
                            ' stored copy holds bare records and ZapiszBazeDoPliku adds its own
                            ' line ends.
                            TrescPelna = TrescPelna & vbCr


                            If Wstaw Then
                                ' The record is converted with the default ANSI encoding, the same
                                ' one PobierzBazeZKolektora sets on the port for reading the list
                                ' back.
                                Dim Bufor As Byte() = System.Text.Encoding.Default.GetBytes(TrescPelna)

                                Dim Odczytane As String = ""
                                Dim Dodane As Boolean = False
                                Dim LicznikWysylania As Integer = 0
                                ' Before the next record is written, the reply to the previous one
                                ' is awaited: up to 400 polls with a 1 ms sleep between them,
                                ' accumulating text in Odczytane and testing it for each known
                                ' answer.
                                If Wyslano Then
                                    Do While Wys > 0 AndAlso LicznikWysylania < 400
                                        Do While SerialPortCom.BytesToRead > 0
                                            Odczytane = Odczytane & SerialPortCom.ReadExisting()
                                        Loop
                                        ' OK-ADD-DB and OK-UPD-DB are counted separately for the
                                        ' final summary; one reply is counted per record because
                                        ' the loop exits on the first match.
                                        If Odczytane.IndexOf("OK-ADD-DB") >= 0 Then
                                            Dodane = True
                                            LicznikDod = LicznikDod + 1
                                            Exit Do
                                        End If
                                        If Odczytane.IndexOf("OK-UPD-DB") >= 0 Then
                                            Dodane = True
                                            LicznikUpd = LicznikUpd + 1
                                            Exit Do
                                        End If
                                        ' An error reply sets Przerwij, so the remaining lines are
                                        ' only counted and the closing commands are skipped; the
                                        ' copy of the table is still saved after the loop,
                                        ' including the record that was rejected.
                                        If Odczytane.IndexOf("ERR-UPD-DB") >= 0 Then
                                            Dodane = True
                                            MessageBox.Show("Bład zapisu danych w pamięci kolektora" _
                                                            & vbCrLf & "Może to być związane z przepełnieniem pamięci lub uszkodzeniem bazy danych w kolektorze" _
                                                            , "Błąd", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                                            Przerwij = True
                                            Exit Do
                                        End If
                                        If Odczytane.IndexOf("BAD-ADD-DB") >= 0 Then
                                            Dodane = True
                                            MessageBox.Show("Nieprawidłowy format bazy danych." _
                                                            , "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                            Przerwij = True
                                            Exit Do
                                        End If
                                        Threading.Thread.Sleep(1)
                                        LicznikWysylania = LicznikWysylania + 1
                                    Loop
                                    ' Answering No skips the copy save and the closing commands, as
                                    ' after the loop.
                                    If Wys > 0 Then
                                        If Not Dodane Then
                                            If MessageBox.Show("Utracono połączenie z kolektorem" _
                                                               & vbCrLf & "Czy kontynuować wysyłanie towarów", "Błąd", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) _
                                                                      = Windows.Forms.DialogResult.No Then
                                                GoTo Konczymy
                                            End If
                                        End If
                                    End If
                                End If

                                ' The write does not wait for the reply here; it is awaited before
                                ' the next record or after the loop.
                                SerialPortCom.Write(Bufor, 0, Bufor.Length)
                                Wyslano = True
                            End If

                        End If
                    End If
                    Wys = Wys + 1
                    ProgressBar1.Value = Wys
                    ' Shows processed lines against the total, for example "Wysyłanie danych 150 /
                    ' 2000".
                    LblRodzajTransm.Text = IIf(TypTransm = TypTransmisji.Zmiany, "Sprawdzenie zmian i wysyłanie danych ", "Wysyłanie danych ").ToString & Wys & " / " & LiczbaLinii
                    Application.DoEvents()
                Next

                ' Collects the reply to the last record written, using the same 400-poll wait and
                ' the same outcomes as inside the loop.
                If Wyslano Then

                    Dim LicznikWysylania As Integer = 0
                    Dim Odczytane As String = ""
                    Dim Dodane As Boolean = False
                    Do While Wys > 0 AndAlso LicznikWysylania < 400
                        Do While SerialPortCom.BytesToRead > 0
                            Odczytane = Odczytane & SerialPortCom.ReadExisting()
                        Loop

                        If Odczytane.IndexOf("OK-ADD-DB") >= 0 Then
                            Dodane = True
                            LicznikDod = LicznikDod + 1
                            Exit Do
                        End If
                        If Odczytane.IndexOf("OK-UPD-DB") >= 0 Then
                            Dodane = True
                            LicznikUpd = LicznikUpd + 1
                            Exit Do
                        End If
                        If Odczytane.IndexOf("ERR-UPD-DB") >= 0 Then
                            Dodane = True
                            MessageBox.Show("Bład zapisu danych w pamięci kolektora" _
                                            & vbCrLf & "Może to być związane z przepełnieniem pamięci lub uszkodzeniem bazy danych w kolektorze" _
                                            , "Błąd", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                            Przerwij = True
                            Exit Do
                        End If
                        If Odczytane.IndexOf("BAD-ADD-DB") >= 0 Then
                            Dodane = True
                            MessageBox.Show("Nieprawidłowy format bazy danych." _
                                            , "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Przerwij = True
                            Exit Do
                        End If
                        Threading.Thread.Sleep(1)
                        LicznikWysylania = LicznikWysylania + 1
                    Loop

                    If Wys > 0 Then
                        If Not Dodane Then
                            If MessageBox.Show("Utracono połączenie z kolektorem" _
                                               & vbCrLf & "Czy kontynuować wysyłanie towarów", "Błąd", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) _
                                                      = Windows.Forms.DialogResult.No Then
                                ' Answering No here jumps past saving the copy, so the local copy
                                ' file keeps its previous contents.
                                GoTo Konczymy
                            End If
                        End If
                    End If
                End If

                ' The copy is saved with DataBazy as its header. The DATE-DB command below sets
                ' the collector's date to the same value, so PobierzBazeZPliku later accepts this
                ' copy only if that date was acknowledged. A failed save shows a message and the
                ' send continues.
                ZapiszBazeDoPliku(TablicaKopiiBazy, DataBazy)
                Me.BringToFront()
                Activate()

                LblRodzajTransm.Text = "Wysyłanie danych - zakończone"
                Application.DoEvents()

                ' Skipped after an error reply or a form close, so a stopped send reports nothing
                ' further.
                If Not Przerwij Then  'bo ewentualny reset nastapi
                    Message = "."
                    Dim OdczytaneData As String = ""
                    Dim WysData As Integer = 0
                    ' DataBazy was set above from the file time or Now, so it differs from Nothing
                    ' (DateTime.MinValue) and the date is sent; Message starts with the
                    ' not-confirmed wording and is replaced only on OK-DATE-DB within 100 polls of
                    ' 10 ms.
                    If DataBazy <> Nothing Then
                        Message = ", ale nie potwierdzono aktualizacji daty bazy danych w kolektorze."
                        Dim Bufor As Byte() = System.Text.Encoding.Default.GetBytes("DATE-DB:" & DataBazy.ToString("yyyy-MM-dd HH:mm:ss") & vbCr)
                        SerialPortCom.Write(Bufor, 0, Bufor.Length)
                        Do While WysData < 100
                            Do While SerialPortCom.BytesToRead > 0
                                OdczytaneData = OdczytaneData & SerialPortCom.ReadExisting()
                            Loop
                            If OdczytaneData.IndexOf("OK-DATE-DB") >= 0 Then
                                Message = ", data bazy danych w kolektorze zaktualizowana."
                                Exit Do
                            End If
                            Threading.Thread.Sleep(10)
                            WysData = WysData + 1
                        Loop
                    End If

                    OdczytaneData = ""
                    WysData = 0
                    Dim ProgramPrawid As Boolean = False
                    ' Sends the PROGRAM command and waits up to 100 polls of 10 ms for OK-PROGRAM;
                    ' a missing reply only adds a line to the final message.
                    Dim Bufor1 As Byte() = System.Text.Encoding.Default.GetBytes("PROGRAM:KC-Firma" & vbCr)
                    SerialPortCom.Write(Bufor1, 0, Bufor1.Length)
                    Do While WysData < 100
                        Do While SerialPortCom.BytesToRead > 0
                            OdczytaneData = OdczytaneData & SerialPortCom.ReadExisting()
                        Loop
                        If OdczytaneData.IndexOf("OK-PROGRAM") >= 0 Then
                            ProgramPrawid = True
                            Exit Do
                        End If
                        Threading.Thread.Sleep(10)
                        WysData = WysData + 1
                    Loop
                    If Not ProgramPrawid Then
                        Message = Message & vbCrLf & "Brak potwierdzenia aktualizacji rodzaju programu magazynowego"
                    End If

                    ' Refreshes the counts and database date on the form; StatusKolektora closes
                    ' and reopens the port, so the commands below go out on the new connection.
                    StatusKolektora()

                    'światła
                    Dim Bufor2 As Byte() = System.Text.Encoding.Default.GetBytes("BACKLIGHT" & vbCr)
                    ' BACKLIGHT is sent and OK-BACKLIGHT awaited, but a missing reply changes
                    ' nothing.
                    OdczytaneData = ""
                    WysData = 0

                    SerialPortCom.Write(Bufor2, 0, Bufor2.Length)
                    Do While WysData < 100
                        Do While SerialPortCom.BytesToRead > 0
                            OdczytaneData = OdczytaneData & SerialPortCom.ReadExisting()
                        Loop
                        If OdczytaneData.IndexOf("OK-BACKLIGHT") >= 0 Then
                            Exit Do
                        End If
                        Threading.Thread.Sleep(10)
                        WysData = WysData + 1
                    Loop

                    'beep
                    Dim BeepPrawid As Boolean = False
                    ' The beep with parameters is tried first; if no OK-BEEP arrives, whether
                    ' because of ERR-UNKNOWN or a timeout, a plain BEEP is sent instead.
                    Dim Bufor3 As Byte() = System.Text.Encoding.Default.GetBytes("BEEP:201052088405" & vbCr)
                    OdczytaneData = ""
                    WysData = 0
                    SerialPortCom.Write(Bufor3, 0, Bufor3.Length)
                    Do While WysData < 100
                        Do While SerialPortCom.BytesToRead > 0
                            OdczytaneData = OdczytaneData & SerialPortCom.ReadExisting()
                        Loop
                        If OdczytaneData.IndexOf("OK-BEEP") >= 0 Then
                            BeepPrawid = True
                            Exit Do
                        End If

                        If OdczytaneData.IndexOf("ERR-UNKNOWN") >= 0 Then
                            BeepPrawid = False
                            Exit Do
                        End If
                        Threading.Thread.Sleep(10)
                        WysData = WysData + 1
                    Loop

                    If Not BeepPrawid Then
                        Dim Bufor4 As Byte() = System.Text.Encoding.Default.GetBytes("BEEP" & vbCr)
                        OdczytaneData = ""
                        WysData = 0
                        SerialPortCom.Write(Bufor4, 0, Bufor4.Length)
                        Do While WysData < 100
                            Do While SerialPortCom.BytesToRead > 0
                                OdczytaneData = OdczytaneData & SerialPortCom.ReadExisting()
                            Loop
                            If OdczytaneData.IndexOf("OK-BEEP") >= 0 Then
                                Exit Do
                            End If
                            Threading.Thread.Sleep(10)
                            WysData = WysData + 1
                        Loop
                    End If

                    ' The summary counts come from the OK replies only, so unchanged lines skipped
                    ' by the comparison appear in neither count.
                    MessageBox.Show("Transmisja zakończona pomyślnie" & Message & vbCrLf & "Liczba towarów dodanych: " & LicznikDod & vbCrLf & "Liczba towarów zaktualizowanych: " & LicznikUpd, "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ProgressBar1.Value = 0
                LblRodzajTransm.Text = ""

            Catch ex
                ' Any exception from reading the file, parsing a number, downloading the list or
                ' writing to the port ends the send here; the copy file is not saved in that case.
                MessageBox.Show("Wystąpił błąd podczas wysyłania danych z bazy do kolektora" & vbCrLf & "(" & ex.Message & ")", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
' Every path after the status check ends here, so the port is closed and the controls are
' re-enabled.
Konczymy:
        Pozamykaj()
    End Sub

    ''' <summary>
    ''' Downloads the collector's product list with SEND-DB into TabelaKopiiBazy, one row per
    ''' CR-terminated line, keyed by the DlugKod characters after the 7-character prefix; OK-SEND-DB
    ''' ends the list. Errors are passed to Wyslij's outer Catch.
    ''' </summary>
    Private Sub PobierzBazeZKolektora(ByRef TabelaKopiiBazy As DataTable)
        Try
            LblRodzajTransm.Text = "Pobieranie bazy danych z kolektora"
            ProgressBar1.Style = ProgressBarStyle.Marquee
            Application.DoEvents()

            Dim LicznikLinii As Integer = 0
            Dim IlToWszystkich As Integer = 0
            Try
                ' LblIleTowarow may hold "---"; the failed conversion leaves 0 and the bar stays
                ' in marquee mode.
                IlToWszystkich = CInt(LblIleTowarow.Text)
            Catch ex As Exception
            End Try
            If IlToWszystkich > 0 Then
                ProgressBar1.Maximum = IlToWszystkich
                ProgressBar1.Style = ProgressBarStyle.Blocks
            End If

            Dim Bufor As Byte() = System.Text.Encoding.Default.GetBytes("SEND-DB" & vbCr)
            SerialPortCom.Write(Bufor, 0, Bufor.Length)
            ' NewLine and Encoding are set before any reply is read, so ReadLine splits on CR and
            ' decodes records the same way Wyslij encodes them.
            SerialPortCom.NewLine = vbCr
            SerialPortCom.Encoding = System.Text.Encoding.Default

            Dim Odczytane As String
            Dim Czytane As Boolean

            Odczytane = ""
            Czytane = False
            Dim IleCzekano As Integer = 0
            ' IleCzekano is reset after every record, so the 400-poll limit (1 ms sleeps) measures
            ' only silence; a long list keeps downloading as long as lines keep arriving.
            Do While Not Czytane And IleCzekano < 400
                Do While SerialPortCom.BytesToRead > 0
                    Odczytane = SerialPortCom.ReadLine()
                    If Odczytane.StartsWith("OK-SEND-DB") Then
                        Czytane = True
                    Else
                        ' A line shorter than 20 characters throws on Substring, and a code that
                        ' repeats throws on the primary key; both errors are rethrown.
                        TabelaKopiiBazy.Rows.Add(Odczytane.Substring(7, DlugKod), Odczytane.Substring(7))
                        IleCzekano = 0
                    End If
                    ProgressBar1.Value = LicznikLinii
                    LblRodzajTransm.Text = "Pobieranie bazy danych z kolektora " & LicznikLinii & " / " & IlToWszystkich
                    Application.DoEvents()
                    LicznikLinii = LicznikLinii + 1
                Loop
                Threading.Thread.Sleep(1)
                IleCzekano = IleCzekano + 1
            Loop
            ProgressBar1.Value = IlToWszystkich
            LblRodzajTransm.Text = "Pobieranie bazy danych z kolektora " & IlToWszystkich & " / " & IlToWszystkich
            Application.DoEvents()
            ' If no line arrived at all the method returns quietly with an empty table, so every
            ' record is then sent as new; only a list that started and never reached OK-SEND-DB is
            ' treated as a lost connection.
            If LicznikLinii > 0 Then
                If Not Czytane Then
                    Throw New Exception("Utracono połączenie z kolektorem")
                End If
            End If
        Catch ex As Exception
            ' The bare Throw passes the original exception on to Wyslij unchanged.
            Throw
        End Try
    End Sub

    Private Sub ZapiszBazeDoPliku(ByRef TabelaKopiiBazy As DataTable, ByVal DataBazy As DateTime)
        'otwieranie pliku
        Dim Plik As FileStream = Nothing
        ' FileMode.Create truncates an existing copy, so the file always holds exactly the current
        ' table.
        Try
            'sprawdzanie nazwy katalodu
            Dim KatalogBazy As String = Directory.GetParent(Application.LocalUserAppDataPath).FullName & "\Bazy\"

            'sastawianie katalogu z plikami
            If Not Directory.Exists(KatalogBazy) Then
                Directory.CreateDirectory(KatalogBazy)
            End If
            Plik = File.Open(KatalogBazy & NazPliku(LblNumerSeryjny.Text) & ".txt", FileMode.Create, FileAccess.Write, FileShare.Read)
        Catch ex As Exception
            MessageBox.Show("Nie udało się utworzyć pliku z kopią bazy danych kolektora" & vbCrLf & ex.Message, "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try

        Try
            Dim Licznik As Integer = 0
            Dim LiczbaR As Integer = TabelaKopiiBazy.Rows.Count
            ProgressBar1.Maximum = LiczbaR
            ProgressBar1.Style = ProgressBarStyle.Blocks


            ' Line one is the database date in the same format that PobierzBazeZPliku compares
            ' with the collector's Date DB; each following line is one stored record without
            ' prefix, written as UTF-8 with CRLF.
            Dim Bufor2 As Byte() = System.Text.Encoding.UTF8.GetBytes(DataBazy.ToString("yyyy-MM-dd HH:mm:ss") & vbCrLf)
            Plik.Write(Bufor2, 0, Bufor2.Length)

            'zapis danych
            For Each Rekord As DataRow In TabelaKopiiBazy.Rows
                Dim Bufor As Byte() = System.Text.Encoding.UTF8.GetBytes(Rekord(1).ToString & vbCrLf)
                Plik.Write(Bufor, 0, Bufor.Length)
                Licznik = Licznik + 1
                ' The label and bar are updated every 10 rows only; the final values are set after
                ' the loop.
                If Licznik Mod 10 = 0 Then
                    ProgressBar1.Value = Licznik
                    LblRodzajTransm.Text = "Zapis kopii bazy danych z kolektora na dysk " & Licznik & " / " & LiczbaR
                    Application.DoEvents()
                End If
            Next

            ProgressBar1.Value = ProgressBar1.Maximum
            LblRodzajTransm.Text = "Zapis kopii bazy danych z kolektora na dysk " & LiczbaR & " / " & LiczbaR
            Application.DoEvents()
            Plik.Close()
        Catch ex As Exception
            Try
                Plik.Close()
            Catch ex2 As Exception
            End Try
            MessageBox.Show("Wystąpił błąd podczas zapisu pliku z kopią bazy danych kolektora" & vbCrLf & ex.Message, "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try
    End Sub

    Private Sub PobierzBazeZPliku(ByRef TabelaKopiiBazy As DataTable)
        'otwieranie pliku
        Dim Plik As StreamReader = Nothing
        ' File.OpenText reads UTF-8, matching the encoding ZapiszBazeDoPliku writes.
        Try
            'sprawdzanie nazwy katalodu
            Dim KatalogBazy As String = Directory.GetParent(Application.LocalUserAppDataPath).FullName & "\Bazy\"

            'sastawianie katalogu z plikami
            If Not Directory.Exists(KatalogBazy) Then
                Directory.CreateDirectory(KatalogBazy)
            End If
            Plik = File.OpenText(KatalogBazy & NazPliku(LblNumerSeryjny.Text) & ".txt")
        Catch ex As Exception
            MessageBox.Show("Nie udało się otworzyć pliku z kopią bazy danych kolektora" & vbCrLf & ex.Message, "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try
        Try
            Dim JakaLinia As String = ""
            ProgressBar1.Style = ProgressBarStyle.Marquee
            Dim licznik As Integer = 0
            ' If the header date differs from the date the collector reported, the copy is stale
            ' and the list is downloaded instead. An empty file skips this check and the loop,
            ' leaving the table empty so every record is sent.
            If Not Plik.EndOfStream Then
                If Plik.ReadLine.Trim <> DataBazyDanychKolekt.ToString("yyyy-MM-dd HH:mm:ss") Then
                    Plik.Close()
                    PobierzBazeZKolektora(TabelaKopiiBazy)
                    Exit Sub
                End If
            End If

            Do While Not Plik.EndOfStream
                JakaLinia = Plik.ReadLine
                ' Lines in the copy carry no prefix, so the code is taken from position 0 rather
                ' than 7 as in PobierzBazeZKolektora.
                TabelaKopiiBazy.Rows.Add(JakaLinia.Substring(0, DlugKod), JakaLinia)
                licznik = licznik + 1
                If licznik Mod 10 = 0 Then
                    LblRodzajTransm.Text = "Odczyt kopii bazy danych kolektora " & licznik
                    Application.DoEvents()
                End If
            Loop
            Plik.Close()
            LblRodzajTransm.Text = "Odczyt kopii bazy danych kolektora zakończony"
            ProgressBar1.Style = ProgressBarStyle.Blocks
            ProgressBar1.Value = ProgressBar1.Maximum
            Application.DoEvents()

        Catch ex As Exception
            Try
                Plik.Close()
            Catch ex2 As Exception
            End Try
            MessageBox.Show("Wystąpił błąd podczas odczytu pliku z kopią bazy danych kolektora" & vbCrLf & ex.Message, "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Resets the progress display, closes the port if it is open and re-enables the controls; it
    ''' is the common ending of Wyslij.
    ''' </summary>
    Private Sub Pozamykaj()
        ProgressBar1.Value = 0
        LblRodzajTransm.Text = ""
        If SerialPortCom.IsOpen Then SerialPortCom.Close()
        OdBlokujBut()
    End Sub

    ''' <summary>
    ''' Appends one timestamped line per rejected code to a log under the program's Inwent folder;
    ''' any error, such as a missing folder, is ignored so a logging failure never stops a send.
    ''' </summary>
    Private Sub ZaDlugiKod(ByVal Kod As String, ByVal Nazwa As String)
        Try
            Dim Plik As FileStream = File.Open(Application.StartupPath & "\Inwent\Błędne_kody.txt", FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
            Dim Bufor As Byte() = System.Text.Encoding.Default.GetBytes(Now.ToString("yyyy-MM-dd HH:mm:ss") & " - Za długi kod: " & Kod & " (" & Nazwa & ")" & vbCrLf)
            Plik.Write(Bufor, 0, Bufor.Length)
            Plik.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ButWyslijZmiany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButWyslijZmiany.Click
        Wyslij(TypTransmisji.Zmiany)
    End Sub

    Private Sub ButWyslijWszystko_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButWyslijWszystko.Click
        Wyslij(TypTransmisji.Wszystko)
    End Sub

    ''' <summary>
    ''' PolaczComISprawdz and StatusKolektora both reopen the port; the confirmation shows the
    ''' product count from the fresh status.
    ''' </summary>
    Private Sub ButKasujBaze_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButKasujBaze.Click
        BlokujBut()
        PolaczComISprawdz()
        If StatusKolektora() Then
            If MessageBox.Show("Czy na pewno chcesz skasować bazę danych w pamięci kolektora?" & vbCrLf & "Liczba towarów: " & LblIleTowarow.Text, "Uwaga", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                KasujBaze(True)
            End If
        End If
        If SerialPortCom.IsOpen Then
            SerialPortCom.Close()
        End If
        OdBlokujBut()
    End Sub

    ''' <summary>
    ''' Sends CLEAR-DB and then resets the collector's database date with DATE-DB; success needs
    ''' both acknowledgements, each awaited for up to 100 polls of 10 ms. A date whose year is not
    ''' above 2000 is shown as "---" by StatusKolektora and will not match any copy header, so the
    ''' next differential send downloads the list or, with no products, sends everything.
    ''' </summary>
    Private Sub KasujBaze(ByVal WyswietlKomunikat As Boolean)
        Try
            If Not SerialPortCom.IsOpen Then
                UstawComa()
                SerialPortCom.Open()
            End If

            Dim Odczytane As String = ""
            Dim IleCzekano As Integer = 0
            Dim PolecenieKasuj As Integer = 0

            'kasowanie towarów
            Dim BuforWyslij As Byte() = System.Text.Encoding.Default.GetBytes("CLEAR-DB" & vbCr)
            SerialPortCom.Write(BuforWyslij, 0, BuforWyslij.Length)
            Do While IleCzekano < 100
                Do While SerialPortCom.BytesToRead > 0
                    Odczytane = Odczytane & SerialPortCom.ReadExisting()
                Loop
                If Odczytane.IndexOf("OK-CLEAR-DB") >= 0 Then
                    PolecenieKasuj = PolecenieKasuj + 1
                    Exit Do
                End If
                Threading.Thread.Sleep(10)
                IleCzekano = IleCzekano + 1
            Loop

            'kasowanie daty bazy towarów
            Odczytane = ""
            IleCzekano = 0
            Dim BuforWyslijData As Byte() = System.Text.Encoding.Default.GetBytes("DATE-DB:2000-01-01 00:00:00" & vbCr)
            SerialPortCom.Write(BuforWyslijData, 0, BuforWyslijData.Length)
            Do While IleCzekano < 100
                Do While SerialPortCom.BytesToRead > 0
                    Odczytane = Odczytane & SerialPortCom.ReadExisting()
                Loop
                If Odczytane.IndexOf("OK-DATE-DB") >= 0 Then
                    PolecenieKasuj = PolecenieKasuj + 1
                    Exit Do
                End If
                Threading.Thread.Sleep(10)
                IleCzekano = IleCzekano + 1
            Loop
            ' Example: OK-CLEAR-DB arrives but OK-DATE-DB does not, giving a count of 1, so the
            ' no-communication message is shown even when WyswietlKomunikat is False.
            If PolecenieKasuj = 2 Then
                StatusKolektora()
                If WyswietlKomunikat Then
                    MessageBox.Show("Kasowanie zakończone powodzeniem", "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Brak komunikacji z kolektorem", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            MessageBox.Show("Błąd otwarcia portu" & vbCrLf & ex.Message, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' The confirmation shows the transaction count, which includes both documents and their lines.
    ''' </summary>
    Private Sub ButKasujDokumenty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButKasujDokumenty.Click
        BlokujBut()
        PolaczComISprawdz()
        If StatusKolektora() Then
            If MessageBox.Show("Czy na pewno chcesz skasować dokumenty w pamięci kolektora?" & vbCrLf & "Liczba transakcji (dokumentów i ich pozycji): " & LblIleTransakcji.Text, "Uwaga", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                KasujDokumenty(True)
            End If
        End If
        If SerialPortCom.IsOpen Then
            SerialPortCom.Close()
        End If
        OdBlokujBut()
    End Sub

    ''' <summary>
    ''' Sends CLEAR-TRA and waits up to 100 polls of 10 ms for OK-CLEAR-TRA; on success the status
    ''' is refreshed so LblIleTransakcji shows the new count. The failure message appears whatever
    ''' WyswietlajKomunikaty says.
    ''' </summary>
    Private Sub KasujDokumenty(ByVal WyswietlajKomunikaty As Boolean)
        Try
            If Not SerialPortCom.IsOpen Then
                UstawComa()
                SerialPortCom.Open()
            End If
            Dim Bufor As Byte() = System.Text.Encoding.Default.GetBytes("CLEAR-TRA" & vbCr)
            SerialPortCom.Write(Bufor, 0, Bufor.Length)
            Dim Odczytane As String = ""
            Dim IleCzekano As Integer = 0
            Dim KasujPrawid As Boolean = False
            Do While IleCzekano < 100
                Do While SerialPortCom.BytesToRead > 0
                    Odczytane = Odczytane & SerialPortCom.ReadExisting()
                Loop
                If Odczytane.IndexOf("OK-CLEAR-TRA") >= 0 Then
                    KasujPrawid = True
                    Exit Do
                End If
                Threading.Thread.Sleep(10)
                IleCzekano = IleCzekano + 1
            Loop
            If KasujPrawid Then
                StatusKolektora()
                If WyswietlajKomunikaty Then
                    MessageBox.Show("Kasowanie zakończone powodzeniem", "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Brak komunikacji z kolektorem", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            MessageBox.Show("Błąd otwarcia portu" & vbCrLf & ex.Message, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Only refreshes the status labels and then releases the port for other programs.
    ''' </summary>
    Private Sub ButStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButStatus.Click
        BlokujBut()
        StatusKolektora()
        If SerialPortCom.IsOpen Then
            SerialPortCom.Close()
        End If
        OdBlokujBut()
    End Sub

    ''' <summary>
    ''' Closing, pausing 300 ms and reopening gives each operation a fresh connection; an open
    ''' failure shows an instruction for the user instead of throwing, and the caller's own open
    ''' attempt then decides.
    ''' </summary>
    Private Sub PolaczComISprawdz()
        If SerialPortCom.IsOpen Then SerialPortCom.Close()
        Threading.Thread.Sleep(300)
        Try
            UstawComa()
            SerialPortCom.Open()
        Catch ex As Exception
            MessageBox.Show("Wciśnij klawisz 6 w głównym menu kolektora" _
                             & vbCrLf & "i umieść kolektor w doku komunikacyjnym.", "Komunikacja z kolektorem", _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Port name is "COM" plus the configured number and the speed comes from the registry, with
    ''' defaults per device option; a non-numeric speed makes CInt throw, which the caller's Catch
    ''' reports.
    ''' </summary>
    Private Sub UstawComa()
        If RadioCom8300RS.Checked Then
            SerialPortCom.PortName = "COM" & OdczytParam("Konfiguracja", "Numer portu Com dla 8300 RS-232", "1")
            SerialPortCom.BaudRate = CInt(OdczytParam("Konfiguracja", "Prędkość portu Com dla 8300 RS-232", "115200"))
        Else
            If RadioCom8300Dok.Checked Then
                SerialPortCom.PortName = "COM" & OdczytParam("Konfiguracja", "Numer portu Com dla 8300 DOK-IR", "3")
                SerialPortCom.BaudRate = CInt(OdczytParam("Konfiguracja", "Prędkość portu Com dla 8300 DOK-IR", "38400"))
            ElseIf RadioCom8400Bt.Checked Then
                SerialPortCom.PortName = "COM" & OdczytParam("Konfiguracja", "Numer portu Com dla 8400 Bluetooth", "5")
                SerialPortCom.BaudRate = CInt(OdczytParam("Konfiguracja", "Prędkość portu Com dla 8400 Bluetooth", "115200"))
            Else
                SerialPortCom.PortName = "COM" & OdczytParam("Konfiguracja", "Numer portu Com dla 8400 VCOM", "7")
                SerialPortCom.BaudRate = CInt(OdczytParam("Konfiguracja", "Prędkość portu Com dla 8400 VCOM", "115200"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when OK-STATUS arrives within 100 polls of 10 ms and the program string
    ''' names a supported version. On the way it fills the status labels, the serial number used for
    ''' the copy file name, DataBazyDanychKolekt and the two optional-field flags, and may set the
    ''' collector's clock.
    ''' </summary>
    Private Function StatusKolektora() As Boolean
        PolaczComISprawdz()
        StatusKolektora = False
        Try
            If Not SerialPortCom.IsOpen Then
                UstawComa()
                SerialPortCom.Open()
            End If
            Dim Bufor As Byte() = System.Text.Encoding.Default.GetBytes("STATUS" & vbCr)
            SerialPortCom.Write(Bufor, 0, Bufor.Length)
            Dim Odczytane As String = ""
            Dim IleCzekano As Integer = 0
            Do While IleCzekano < 100
                Do While SerialPortCom.BytesToRead > 0
                    Odczytane = Odczytane & SerialPortCom.ReadExisting()
                Loop
                If Odczytane.IndexOf("OK-STATUS") >= 0 Then
                    StatusKolektora = True
                    Exit Do
                End If
                Threading.Thread.Sleep(10)
                IleCzekano = IleCzekano + 1
            Loop
            If Not StatusKolektora Then
                MessageBox.Show("Brak komunikacji z kolektorem", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            Else
                ' The reply is split into CR-terminated "key:value" lines; lines with unknown keys
                ' are ignored.
                Dim Tablica As String() = Odczytane.Split(vbCr)
                Dim ProgramNaKolektorze As String = ""
                Dim NumerSeryjny As String = "---"
                Dim RecordDB = -1
                Dim TransDB = -1
                Dim FreeMem = -1
                Dim DateDB = ""
                Dim SysDate = ""
                Dim SysTime = ""

                Dim TablicaLinia As String()
                Dim Separator(0 To 0) As Char
                Separator(0) = ":"
                Dim Linia As String
                For Each Linia In Tablica
                    Try
                        ' Splitting into at most two parts keeps colons inside the value: "System
                        ' time:12:30:00" gives key "System time" and value "12:30:00".
                        TablicaLinia = Linia.Split(Separator, 2)
                        If TablicaLinia(0) = "S/N" Then
                            NumerSeryjny = TablicaLinia(1)
                        ElseIf TablicaLinia(0) = "Program" Then
                            ProgramNaKolektorze = TablicaLinia(1)
                        ElseIf TablicaLinia(0) = "Records DB" Then
                            ' A non-numeric count is swallowed by the per-line Catch and leaves
                            ' -1, which is later shown as "---".
                            RecordDB = CInt(TablicaLinia(1))
                        ElseIf TablicaLinia(0) = "Transactions" Then
                            TransDB = CInt(TablicaLinia(1))
                        ElseIf TablicaLinia(0) = "Free mem." Then
                            FreeMem = CInt(TablicaLinia(1))
                        ElseIf TablicaLinia(0) = "Date DB" Then
                            DateDB = TablicaLinia(1)
                        ElseIf TablicaLinia(0) = "System date" Then
                            SysDate = TablicaLinia(1)
                        ElseIf TablicaLinia(0) = "System time" Then
                            SysTime = TablicaLinia(1)
                        End If
                    Catch ex As Exception
                    End Try
                Next
                ' A reply without a Program line counts as a failed status even though OK-STATUS
                ' arrived.
                If ProgramNaKolektorze = "" Then
                    MessageBox.Show("Nie rozponano wersji oprogramowania w kolektorze", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    StatusKolektora = False
                    Exit Function
                End If

                ' The label keeps "---" when no S/N line came, and that text then names the copy
                ' file; an empty S/N value leaves the previous label.
                If NumerSeryjny <> "" Then
                    LblNumerSeryjny.Text = NumerSeryjny
                End If

                LblWersjaProgramu.Text = ProgramNaKolektorze

                ' The version check runs after the labels were updated, so an unsupported
                ' collector still shows its serial number and program text.
                If ProgramNaKolektorze.IndexOf("PCM ver.2") = -1 And _
                    ProgramNaKolektorze.IndexOf("EtDruk ver.2") = -1 And _
                    ProgramNaKolektorze.IndexOf("EtDruk ver.3") = -1 Then
                    MessageBox.Show("Nieobsługiwana wersja oprogramowania w kolektorze", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    StatusKolektora = False
                    Exit Function
                End If

                ' Each accepted marker contains "ver.", so IdxVer is at least 0 here. A "P" after
                ' "ver." enables the producer field and a "J" the second unit; with "ver." at
                ' index 4 and a "P" at index 10, IdxProd is 10 > 2, while an absent letter gives
                ' -1.
                Dim IdxVer As Integer = ProgramNaKolektorze.IndexOf("ver.")
                Dim IdxProd As Integer = ProgramNaKolektorze.IndexOf("P", IdxVer)
                ProducentWbazie = IdxProd > 2
                Dim IdxJM2 As Integer = ProgramNaKolektorze.IndexOf("J", IdxVer)
                JM2Wbazie = IdxJM2 > 2


                ' A failed parse leaves DateTime.MinValue in DataBazyDanychKolekt, which then
                ' matches no copy header.
                DateTime.TryParse(DateDB, DataBazyDanychKolekt)
                Dim SysDataCzas As DateTime
                DateTime.TryParse(SysDate & " " & SysTime, SysDataCzas)

                ' Negative counts mean the line was missing or unparsable and are shown as "---";
                ' LblIleTowarow and LblIleTransakcji are compared with "0" elsewhere.
                LblWolnaPamiec.Text = IIf(FreeMem >= 0, FreeMem, "---")
                LblIleTowarow.Text = IIf(RecordDB >= 0, RecordDB, "---")
                LblIleTransakcji.Text = IIf(TransDB >= 0, TransDB, "---")
                LblDataBazyDanychKolekt.Text = IIf(Year(DataBazyDanychKolekt) > 2000, DataBazyDanychKolekt.ToString("yyyy-MM-dd HH:mm:ss"), "---")
                LblDataSystKolektora.Text = IIf(Year(SysDataCzas) > 2000, SysDataCzas.ToString("yyyy-MM-dd HH:mm:ss"), "---")

                '----------------- Ustawienie czasu -----------------------------------------------
                If SysDataCzas < Date.Now.AddMinutes(-2) Or SysDataCzas > Date.Now.AddMinutes(2) Then
                    ' A clock more than two minutes away from the PC's, including an unparsable
                    ' one, triggers the question; the date and time are sent as separate commands
                    ' and no reply is read.
                    If MessageBox.Show("Czas systemowy kolektora różni się od czasu w komputerze." & vbCrLf & "Czy zaktualizować czas w kolektorze?", "Uwaga", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                        Dim Bufor11 As Byte() = System.Text.Encoding.Default.GetBytes("SYS-DATE:" & Now.ToString("yyyy-MM-dd") & vbCr)
                        SerialPortCom.Write(Bufor11, 0, Bufor11.Length)
                        Threading.Thread.Sleep(1000) 'bez tego kolektor sie zawiesza wyswietlajac date
                        Dim Bufor12 As Byte() = System.Text.Encoding.Default.GetBytes("SYS-TIME:" & Now.ToString("HH:mm:ss") & vbCr)
                        SerialPortCom.Write(Bufor12, 0, Bufor12.Length)
                        Threading.Thread.Sleep(1000)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Błąd otwarcia portu" & vbCrLf & ex.Message, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Function

    ''' <summary>
    ''' Always receives documents silently first; then sends either differentially or, in full mode,
    ''' after clearing the collector's products so that Wyslij finds zero products and asks no
    ''' question about them.
    ''' </summary>
    Private Sub ButSynchronizuj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSynchronizuj.Click
        Odbierz(False)
        If TransmisjaRoznicowa Then
            Wyslij(TypTransmisji.Zmiany)
        Else
            KasujBaze(False)
            Wyslij(TypTransmisji.Wszystko)
        End If
    End Sub

    ''' <summary>
    ''' Receives with all messages shown, then releases the port, because Odbierz itself leaves it
    ''' open.
    ''' </summary>
    Private Sub ButOdbierz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOdbierz.Click
        Schowaj()
        Odbierz(True)
        If SerialPortCom.IsOpen Then
            SerialPortCom.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads all transactions with SEND-TRA, checks and writes them as document files under
    ''' KatalogPlikow\nowe, and then deletes them from the collector either automatically or after
    ''' confirmation. The "nowe" and "stare" folders are created if needed before the port is
    ''' touched.
    ''' </summary>
    Private Sub Odbierz(ByVal WyswietlajKomunikaty As Boolean)
        If Not Directory.Exists(KatalogPlikow) Then
            MessageBox.Show("Katalog dla plików z inwentaryzatora nie istnieje:" & vbCrLf & KatalogPlikow, "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If Not Directory.Exists(KatalogPlikow & "nowe") Then
            Try
                Directory.CreateDirectory(KatalogPlikow & "nowe")
            Catch ex As Exception
                MessageBox.Show("Błąd przy tworzeniu katalogu " & KatalogPlikow & "nowe", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try
        End If
        If Not Directory.Exists(KatalogPlikow & "stare") Then
            Try
                Directory.CreateDirectory(KatalogPlikow & "stare")
            Catch ex As Exception
                MessageBox.Show("Błąd przy tworzeniu katalogu " & KatalogPlikow & "stare", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try
        End If

        BlokujBut()
        PolaczComISprawdz()
        If StatusKolektora() Then
            ' Nothing is requested when the status reported zero transactions; a "---" count does
            ' not match "0", so the read is attempted.
            If LblIleTransakcji.Text = "0" Then
                If WyswietlajKomunikaty Then
                    MessageBox.Show("Brak dokumentów do odczytu w pamięci kolektora.", "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                Try
                    If Not SerialPortCom.IsOpen Then
                        UstawComa()
                        SerialPortCom.Open()
                    End If

                    LblRodzajTransm.Text = "Odbieranie danych - transmisja w toku"
                    Application.DoEvents()
                    ProgressBar1.Style = ProgressBarStyle.Marquee

                    SerialPortCom.Encoding = System.Text.Encoding.Default
                    Dim Bufor As Byte() = System.Text.Encoding.Default.GetBytes("SEND-TRA" & vbCr)
                    SerialPortCom.Write(Bufor, 0, Bufor.Length)
                    Dim Odczytane As String = ""
                    Dim IleCzekano As Integer = 0
                    Dim OdczytPrawid As Boolean = False
                    ' IleCzekano is reset whenever data arrives, so the 100-poll limit (10 ms
                    ' sleeps) counts only silence and the whole reply is collected in memory
                    ' before it is processed.
                    Do While IleCzekano < 100
                        Do While SerialPortCom.BytesToRead > 0
                            Odczytane = Odczytane & SerialPortCom.ReadExisting()
                            IleCzekano = 0
                        Loop
                        If Odczytane.IndexOf("OK-SEND-TRA") >= 0 Then
                            OdczytPrawid = True
                            Exit Do
                        End If
                        Threading.Thread.Sleep(10)
                        IleCzekano = IleCzekano + 1
                    Loop
                    If OdczytPrawid Then
                        ' Documents are deleted from the collector only after PrzetworzOdczyt has
                        ' verified and written them; a failed check leaves them on the collector
                        ' for another read.
                        If PrzetworzOdczyt(Odczytane) Then
                            Me.BringToFront()
                            Activate()

                            LblRodzajTransm.Text = ""
                            If KasujBezPytania Then
                                LblRodzajTransm.Text = "Kasowanie danych"
                                Application.DoEvents()
                                KasujDokumenty(False)
                            Else
                                If MessageBox.Show("Dane zostały odczytane z kolektora i zapisane na dysku." _
                                                   & vbCrLf & "Czy usunąć te dane z pamięci kolektora?", "Uwaga", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                    LblRodzajTransm.Text = "Kasowanie danych"
                                    Application.DoEvents()
                                    KasujDokumenty(False)
                                End If
                            End If
                            StatusKolektora()

                            LblRodzajTransm.Text = ""
                            If WyswietlajKomunikaty Then
                                MessageBox.Show("Odczyt zakończony powodzeniem", "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Else
                            MessageBox.Show("W odczytanych danych występują błędy. Proszę ponowić odczyt.", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Else
                        MessageBox.Show("Brak komunikacji z kolektorem", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Catch ex As Exception
                    MessageBox.Show("Błąd otwarcia portu" & vbCrLf & ex.Message, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            End If
        End If
        OdBlokujBut()
        LblRodzajTransm.Text = ""
        ProgressBar1.Style = ProgressBarStyle.Blocks
    End Sub

    ''' <summary>
    ''' Makes two passes over the reply. The first checks that every non-empty line except the
    ''' terminator starts with a running number 1, 2, 3 before its colon. Only then does the second
    ''' pass write the documents. Lines "1:…", "2:…", "4:…" fail at the third line and nothing is
    ''' written.
    ''' </summary>
    Public Function PrzetworzOdczyt(ByVal Tresc As String) As Boolean
        'sprawdzianie poprawnosci odczytu
        PrzetworzOdczyt = True
        ' Split on CR only; the terminator line and empty lines are skipped in both passes.
        Dim Linie As String() = Tresc.Split(vbCr)
        Dim JakaLinia As String
        Dim DzielonaLinia As String()
        Dim Separator(0 To 0) As Char
        Try
            LblRodzajTransm.Text = "Odbieranie danych - weryfikacja"
            Application.DoEvents()
            Dim JakiNumer As Integer = 0
            Separator(0) = ":"
            For Each JakaLinia In Linie
                If JakaLinia <> "OK-SEND-TRA" And JakaLinia <> "" Then
                    DzielonaLinia = JakaLinia.Split(Separator, 2)
                    JakiNumer = JakiNumer + 1
                    If JakiNumer <> CInt(DzielonaLinia(0)) Then
                        PrzetworzOdczyt = False
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            PrzetworzOdczyt = False
        End Try

        If PrzetworzOdczyt Then
            LblRodzajTransm.Text = "Odbieranie danych - zapis dokumentów"
            Application.DoEvents()
            Dim Plik As FileStream = Nothing
            Dim JestPlik As Boolean = False
            Dim LicznikPlikow As Integer = 0
            Dim LicznikPozycji As Integer = 0
            Dim PolaLinii As String()
            Dim LiniaTrans As String()
            Dim SeparatorPol(0 To 0) As Char
            SeparatorPol(0) = "|"
            Dim NazwaPliku As String
            Try
                For Each JakaLinia In Linie
                    If JakaLinia <> "OK-SEND-TRA" And JakaLinia <> "" Then
                        LiniaTrans = JakaLinia.Split(Separator, 2)
                        PolaLinii = LiniaTrans(1).Split(SeparatorPol)
                        ' A DOK line needs at least four "|" fields: marker, document kind and two
                        ' name parts. Each DOK closes the previous document file before opening
                        ' the next.
                        If PolaLinii.Length > 3 AndAlso PolaLinii(0) = "DOK" Then
                            If JestPlik Then
                                JestPlik = False
                                Plik.Close()
                            End If
                            LicznikPlikow = LicznikPlikow + 1
                            ' The kind chooses the name prefix; for "DOK|PZ|X|Y" the file is
                            ' KatalogPlikow & "nowe\PZ X Y.txt". An unknown kind opens no file,
                            ' and JestPlik is already False, so its POZ lines are dropped.
                            Select Case PolaLinii(1)
                                Case "Inwentaryzacja", "Inwent.", "Inwent"
                                    NazwaPliku = KatalogPlikow & "nowe\Inw. " & NazPliku(PolaLinii(2).Trim) & " " & NazPliku(PolaLinii(3)) & ".txt"
                                    SprawdzNazwePliku(NazwaPliku)
                                    Plik = File.Open(NazwaPliku, FileMode.Create, FileAccess.Write, FileShare.Read)
                                    JestPlik = True
                                Case "PZ"
                                    NazwaPliku = KatalogPlikow & "nowe\PZ " & NazPliku(PolaLinii(2).Trim) & " " & NazPliku(PolaLinii(3)) & ".txt"
                                    SprawdzNazwePliku(NazwaPliku)
                                    Plik = File.Open(NazwaPliku, FileMode.Create, FileAccess.Write, FileShare.Read)
                                    JestPlik = True
                                Case "Własny dok.", "Własny", "Wlasny"
                                    NazwaPliku = KatalogPlikow & "nowe\" & NazPliku(PolaLinii(2).Trim) & " " & NazPliku(PolaLinii(3)) & ".txt"
                                    SprawdzNazwePliku(NazwaPliku)
                                    Plik = File.Open(NazwaPliku, FileMode.Create, FileAccess.Write, FileShare.Read)
                                    JestPlik = True
                            End Select
                        ElseIf PolaLinii.Length > 2 AndAlso PolaLinii(0) = "POZ" Then
                            ' Each POZ line writes its first two fields as "field1,field2" plus
                            ' CRLF into the open document file; positions outside any document are
                            ' counted but not written.
                            LicznikPozycji = LicznikPozycji + 1
                            If JestPlik Then
                                'od wersji EtDruk_ver2 już nie ma ilości
                                Dim Bufor As Byte() = System.Text.Encoding.Default.GetBytes(PolaLinii(1) & "," & PolaLinii(2) & vbCrLf)
                                Plik.Write(Bufor, 0, Bufor.Length)
                            End If
                        End If
                    End If
                    LblRodzajTransm.Text = "Odbieranie danych - zapis dokumentów " & LicznikPlikow & " / " & LicznikPozycji
                    Application.DoEvents()
                Next
            Catch ex As Exception
                PrzetworzOdczyt = False
            End Try
            If JestPlik Then
                JestPlik = False
                Plik.Close()
            End If

        End If
    End Function

    ''' <summary>
    ''' Replaces characters that Windows forbids in file names; "A/B:C" becomes "A-B;C" and "x?y"
    ''' becomes "x_y".
    ''' </summary>
    Public Function NazPliku(ByVal Nazwa As String) As String
        Return Nazwa.Replace("\", "_").Replace("/", "-").Replace(":", ";").Replace("*", "#").Replace("?", "_").Replace("""", "'").Replace("<", "{").Replace(">", "}")
    End Function

    ''' <summary>
    ''' When the name is taken, " - kopia N" is appended before the extension, counting up from 1
    ''' until a free name is found. Example: with "PZ X Y.txt" and "PZ X Y - kopia 1.txt" present,
    ''' the result is "PZ X Y - kopia 2.txt". Numer is a String, and VB's late conversion turns "1"
    ''' + 1 into 2 and back to text.
    ''' </summary>
    Private Sub SprawdzNazwePliku(ByRef NazwaPliku As String)
        If File.Exists(NazwaPliku) Then
            Dim Numer As String = 1
            Do While File.Exists(System.IO.Path.GetDirectoryName(NazwaPliku) & "\" & System.IO.Path.GetFileNameWithoutExtension(NazwaPliku) & " - kopia " & Numer & System.IO.Path.GetExtension(NazwaPliku))
                Numer = Numer + 1
            Loop
            NazwaPliku = System.IO.Path.GetDirectoryName(NazwaPliku) & "\" & System.IO.Path.GetFileNameWithoutExtension(NazwaPliku) & " - kopia " & Numer & System.IO.Path.GetExtension(NazwaPliku)
        End If
    End Sub

    ''' <summary>
    ''' The button shows "&gt;" while the panel is slid out, so this only slides it back in and
    ''' leaves a collapsed panel alone.
    ''' </summary>
    Private Sub Schowaj()
        If ButWysun.Text = ">" Then WysunSchowaj()
    End Sub

    ''' <summary>
    ''' "&lt;" means collapsed: clicking moves the panel left by the computed distance and shows
    ''' "&gt;", and the other branch moves it back by the same distance, so the two states always
    ''' mirror each other.
    ''' </summary>
    Private Sub WysunSchowaj()
        If ButWysun.Text = "<" Then
            PanelWysuwany.BackColor = Color.Silver
            ButWysun.Text = ">"
            ' With the designer sizes, the panel slides out by 297 - 5 - 15 = 277 px; sliding it
            ' back leaves only the toggle button visible.
            PanelWysuwany.Left = PanelWysuwany.Left - (PanelWysuwany.Width - ButWysun.Left - ButWysun.Width)
        Else
            PanelWysuwany.BackColor = Color.White
            ButWysun.Text = "<"
            PanelWysuwany.Left = PanelWysuwany.Left + (PanelWysuwany.Width - ButWysun.Left - ButWysun.Width)
        End If
        Application.DoEvents()
    End Sub

    Private Sub ButWysun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButWysun.Click
        WysunSchowaj()
    End Sub

    ''' <summary>
    ''' The escaped slashes stay literal whatever the culture's date separator, and the # characters
    ''' are copied as text, giving a month/day/two-digit-year value wrapped in #.
    ''' </summary>
    Public Function DoDb(ByRef DataCzas As DateTimePicker) As String
        Return DataCzas.Value.ToString("#MM\/dd\/yy#")
    End Function

    ''' <summary>
    ''' Zmiany compares each record with the copy of the collector's list and sends only changes;
    ''' Wszystko sends every valid line.
    ''' </summary>
    Public Enum TypTransmisji
        Zmiany = 0
        Wszystko = 1
    End Enum
End Class
