' Loads and saves this program's settings as string values in the current user's registry, under a
' key built from NazwaApl and a group name, through OdczytParam and ZapiszParam. On load, every
' setting is read into the form's controls, and a failure falls back to defaults. Saving writes
' all controls back, then checks that the transmission folder holds EtDruk_read.exe and
' EtDruk_send.exe matching this program's major.minor version, copies them from the startup folder
' when needed, and closes the form. A test button opens the serial port of the selected device,
' sends STATUS and waits about two seconds for OK-STATUS.
Imports Microsoft.Win32
Imports System.IO
Imports System.IO.Ports

Public Class FormKonfig
    ''' <summary>
    ''' Part of every registry path used by OdczytParam and ZapiszParam, so changing it makes
    ''' settings saved under the old name invisible.
    ''' </summary>
    Private NazwaApl As String = "EtDruk - KC-Firma"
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
    ''' <summary>
    ''' Instance field initializers run in declaration order, so every Dlug field above is already
    ''' set when this sum is taken. Moved above them, they would read as 0. With the values shown,
    ''' the result is 17+13+80+8+8+10+4+10+8+8+8+1+19 = 194. DlugProducent is not part of the sum.
    ''' </summary>
    Private DlugRekorduDB As Integer = (17 + DlugKod + DlugNazwa + DlugCenaDet + DlugCenaZak + DlugStan + DlugVAT + DlugJM + DlugCKU + _
                                        DlugCenaPrzel + DlugPrzelicznik + DlugWysylacUrz + DlugDataZmiany)
    ''' <summary>
    ''' Set to True at the end of Load whether loading succeeded or fell back to defaults.
    ''' </summary>
    Private Zaladowane As Boolean = False


    ''' <summary>
    ''' Each setting falls back to its default when the registry key or value is missing. Any other
    ''' error drops to the outer Catch, which resets only part of the form.
    ''' </summary>
    Private Sub FormKonfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'odczytanie katalogu plików
            TextKatalogDlaPlikow.Text = OdczytParam("Konfiguracja", "Katalog Plików", "")
            TextKatalogTransmisjiZKolektorem.Text = OdczytParam("Konfiguracja", "Katalog transmisji z kolektorem danych", "C:\KC-Firma\Terminal")

            'odczyt opcji communikacji
            '-- porty
            Try
                ' The stored string is converted implicitly into the NumericUpDown value. A
                ' non-numeric or out-of-range entry throws, and this inner Catch puts back this
                ' port's default without disturbing the other ports.
                NumerCom8300RS.Value = OdczytParam("Konfiguracja", "Numer portu Com dla 8300 RS-232", 1)
            Catch ex As Exception
                NumerCom8300RS.Value = 1
            End Try
            Try
                NumerCom8300Dok.Value = OdczytParam("Konfiguracja", "Numer portu Com dla 8300 DOK-IR", 3)
            Catch ex As Exception
                NumerCom8300Dok.Value = 3
            End Try
            Try
                NumerCom8400Bt.Value = OdczytParam("Konfiguracja", "Numer portu Com dla 8400 Bluetooth", 5)
            Catch ex As Exception
                NumerCom8400Bt.Value = 5
            End Try
            Try
                NumerCom8400VCom.Value = OdczytParam("Konfiguracja", "Numer portu Com dla 8400 VCOM", 7)
            Catch ex As Exception
                NumerCom8400VCom.Value = 7
            End Try
            '-- domyslne urzadzenie
            If OdczytParam("Konfiguracja", "Domyślne urządzenie/port", "") = "8300 RS-232" Then
                RadioCom8300RS.Checked = True
            ElseIf OdczytParam("Konfiguracja", "Domyślne urządzenie/port", "") = "8300 DOK-IR" Then
                RadioCom8300Dok.Checked = True
            ElseIf OdczytParam("Konfiguracja", "Domyślne urządzenie/port", "") = "8400 Bluetooth" Then
                RadioCom8400Bt.Checked = True
            Else
                RadioCom8400VCom.Checked = True
            End If

            'kasuj pliki bez pytania
            If OdczytParam("Konfiguracja", "Kasuj bez pytania", "Tak") = "Tak" Then
                CheckKasujBezPytania.Checked = True
            Else
                CheckKasujBezPytania.Checked = False
            End If

            'rodzaj transmisji
            If OdczytParam("Konfiguracja", "Domyślny rodzaj transmisji", "Transmisja różnicowa") = "Transmisja różnicowa" Then
                RadioTransmisjaRoznicowa.Checked = True
            Else
                RadioTransmisjaPełna.Checked = True
            End If

            'komputer transmisyjny
            If OdczytParam("Konfiguracja", "Transmisyjny", "Tak") = "Tak" Then
                CheckKompTransmis.Checked = True
            Else
                CheckKompTransmis.Checked = False
                GroupCom.Enabled = False
                GroupOpcje.Enabled = False
                ButTestCom.Enabled = False
            End If

        Catch ex As Exception
            'na wypadek jakiegos bledu ustawiam wartosci domyslne
            CheckKompTransmis.Checked = True
            ' Folder texts, the default-device radio buttons and the transmission type are not
            ' reset here, so they keep whatever was loaded before the error.
            GroupCom.Enabled = True
            GroupOpcje.Enabled = True
            ButTestCom.Enabled = True
            NumerCom8300RS.Value = 1
            NumerCom8300Dok.Value = 3
            NumerCom8400Bt.Value = 5
            NumerCom8400VCom.Value = 7
            CheckKasujBezPytania.Checked = True

            MessageBox.Show("Bład przy ładowawaniu konfiguracji" & vbNewLine & _
                        "Załadowana konfiguracja domyślna", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        ' Set even after the fallback, so loading is treated as finished either way.
        Zaladowane = True
    End Sub

    ''' <summary>
    ''' Registry writes come first. If any of them throws, the outer Catch reports it, values
    ''' already written stay in the registry, and the form remains open. Failures in the later
    ''' program-copy step are caught locally, so the form still closes.
    ''' </summary>
    Private Sub ButZapisz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButZapisz.Click
        Try
            'zapis sieciowego katalogu plików
            ZapiszParam("Konfiguracja", "Katalog Plików", TextKatalogDlaPlikow.Text.Trim)
            ZapiszParam("Konfiguracja", "Katalog transmisji z kolektorem danych", TextKatalogTransmisjiZKolektorem.Text)

            'zapis info czy ustawiamy kompa transmisyjnego
            If CheckKompTransmis.Checked Then
                ZapiszParam("Konfiguracja", "Transmisyjny", "Tak")
            Else
                ZapiszParam("Konfiguracja", "Transmisyjny", "Nie")
            End If
            'zapis opcji communikacji
            '-- porty
            ZapiszParam("Konfiguracja", "Numer portu Com dla 8300 RS-232", NumerCom8300RS.Value)
            ZapiszParam("Konfiguracja", "Numer portu Com dla 8300 DOK-IR", NumerCom8300Dok.Value)
            ZapiszParam("Konfiguracja", "Numer portu Com dla 8400 Bluetooth", NumerCom8400Bt.Value)
            ZapiszParam("Konfiguracja", "Numer portu Com dla 8400 VCOM", NumerCom8400VCom.Value)
            '-- domyslne urzadzenie
            If RadioCom8300RS.Checked Then
                ZapiszParam("Konfiguracja", "Domyślne urządzenie/port", "8300 RS-232")
            ElseIf RadioCom8300Dok.Checked Then
                ZapiszParam("Konfiguracja", "Domyślne urządzenie/port", "8300 DOK-IR")
            ElseIf RadioCom8400Bt.Checked Then
                ZapiszParam("Konfiguracja", "Domyślne urządzenie/port", "8400 Bluetooth")
            Else
                ZapiszParam("Konfiguracja", "Domyślne urządzenie/port", "8400 VCOM")
            End If

            'kasuj pliki bez pytania
            If CheckKasujBezPytania.Checked Then
                ZapiszParam("Konfiguracja", "Kasuj bez pytania", "Tak")
            Else
                ZapiszParam("Konfiguracja", "Kasuj bez pytania", "Nie")
            End If

            'rodzaj transmisji
            If RadioTransmisjaRoznicowa.Checked Then
                ZapiszParam("Konfiguracja", "Domyślny rodzaj transmisji", "Transmisja różnicowa")
            Else
                ZapiszParam("Konfiguracja", "Domyślny rodzaj transmisji", "Transmisja pełna")
            End If

            'podmieniam programy komunikacyjne na właściwe w folderze komunikacji z kolektorem
            Try
                ' Each of the two programs is handled the same way. If it is missing, it is
                ' copied. If its InternalName differs, the user is asked first. If the name
                ' matches, it is recopied only when the major.minor version differs from this
                ' program's.
                If Directory.Exists(TextKatalogTransmisjiZKolektorem.Text) Then
                    Try
                        If File.Exists(TextKatalogTransmisjiZKolektorem.Text & "\EtDruk_read.exe") Then
                            ' Compared case-insensitively. A mismatch means a different program
                            ' sits under this file name. Answering No runs Exit Try, which leaves
                            ' the inner Try, so EtDruk_send.exe is not checked either.
                            If FileVersionInfo.GetVersionInfo(TextKatalogTransmisjiZKolektorem.Text & "\EtDruk_read.exe").InternalName _
                                .ToLower <> "EtDruk_read.exe".ToLower Then
                                If MessageBox.Show("W Twoim programie zainstalowane są inne programy komunikacyjne EtDruk." & vbNewLine & _
                                    "Czy chcesz zainstalować właściwe?", "Uwaga", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Try
                                KopiujProgramKomunikacyjny("EtDruk_read.exe", TextKatalogTransmisjiZKolektorem.Text)
                            Else
                                'sprawdzamy wersję
                                'wersja plików
                                Dim WersjaPliku As String() = _
                                     FileVersionInfo.GetVersionInfo(TextKatalogTransmisjiZKolektorem.Text & "\EtDruk_read.exe").FileVersion.Split(CChar("."))
                                Dim WersjaGlowna As String() = Application.ProductVersion.Split(CChar("."))
                                If WersjaPliku(0) & "." & WersjaPliku(1) <> _
                                    WersjaGlowna(0) & "." & WersjaGlowna(1) Then
                                    'wersja plików różna od głównej to aktualizujemy (zgranie z min. .net)
                                    KopiujProgramKomunikacyjny("EtDruk_read.exe", TextKatalogTransmisjiZKolektorem.Text)
                                End If
                            End If
                        Else
                            'kopiujemy programy komunikacyjne do katalogu transmisji
                            KopiujProgramKomunikacyjny("EtDruk_read.exe", TextKatalogTransmisjiZKolektorem.Text)
                        End If

                        ' Same checks as for EtDruk_read.exe, reached only if that step did not
                        ' exit the Try.
                        If File.Exists(TextKatalogTransmisjiZKolektorem.Text & "\EtDruk_send.exe") Then
                            If FileVersionInfo.GetVersionInfo(TextKatalogTransmisjiZKolektorem.Text & "\EtDruk_send.exe").InternalName _
                                .ToLower <> "EtDruk_send.exe".ToLower Then
                                If MessageBox.Show("W Twoim programie zainstalowane są inne programy komunikacyjne EtDruk." & vbNewLine & _
                                    "Czy chcesz zainstalować właściwe?", "Uwaga", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Try
                                KopiujProgramKomunikacyjny("EtDruk_send.exe", TextKatalogTransmisjiZKolektorem.Text)
                            Else
                                'sprawdzamy wersję
                                'wersja plików
                                Dim WersjaPliku As String() = _
                                    FileVersionInfo.GetVersionInfo(TextKatalogTransmisjiZKolektorem.Text & "\EtDruk_send.exe").FileVersion.Split(CChar("."))
                                Dim WersjaGlowna As String() = Application.ProductVersion.Split(CChar("."))
                                If WersjaPliku(0) & "." & WersjaPliku(1) <> _
                                    WersjaGlowna(0) & "." & WersjaGlowna(1) Then
                                    'wersja plików różna od głównej to aktualizujemy (zgranie z min. .net)
                                    KopiujProgramKomunikacyjny("EtDruk_send.exe", TextKatalogTransmisjiZKolektorem.Text)
                                End If
                            End If
                        Else
                            'kopiujemy programy komunikacyjne do katalogu transmisji
                            KopiujProgramKomunikacyjny("EtDruk_send.exe", TextKatalogTransmisjiZKolektorem.Text)
                        End If
                    Catch ex As Exception
                        ' Errors from either program stop the remaining checks, but saving still
                        ' ends with Close.
                        MessageBox.Show("Wystąpił błąd przy sprawdzaniu/kopiowaniu programu komunikacyjnego do folderu transmisji z kolektorem danych." & _
                                        vbNewLine & "(" & ex.Message & ")", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                Else
                    ' A missing folder only produces a warning. The settings are already saved and
                    ' the form still closes.
                    MessageBox.Show("Katalog:" & vbNewLine & _
                                    "     " & TextKatalogTransmisjiZKolektorem.Text & vbNewLine & _
                                    "nie istnieje. Sprawdź lokalizację folderu transmisji w swoim programie.", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

            Catch ex As Exception
                MessageBox.Show("Wystąpił błąd przy weryfikacji folderu transmisji z kolektorem danych." & _
                                vbNewLine & "(" & ex.Message & ")", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            ' Reached after any outcome of the copy step, so the form closes unless a registry
            ' write failed.
            Close()
        Catch ex As Exception
            MessageBox.Show("Wystąpił błąd przy zapisie konfiguracji" & vbNewLine & "(" & ex.Message & ")", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the named file from the application's startup folder into the folder typed in
    ''' TextKatalogTransmisjiZKolektorem, keeping its name and overwriting any existing copy. Both a
    ''' missing source and a copy error are shown to the user and not rethrown, so the caller always
    ''' continues.
    ''' </summary>
    Public Sub KopiujProgramKomunikacyjny(ByVal NazwaPliku As String, ByVal FolderTransm As String)
        Try
            If File.Exists(Application.StartupPath & "\" & NazwaPliku) Then
                File.Copy(Application.StartupPath & "\" & NazwaPliku, _
                          TextKatalogTransmisjiZKolektorem.Text & "\" & NazwaPliku, True)
            Else
                MessageBox.Show("Brak programu komunikacyjnego " & NazwaPliku & " w folderze instalacyjnym." & vbNewLine & _
                                "Zainstaluj pakiet EtDruk ponownie.", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MessageBox.Show("Wystąpił błąd przy aktualizacji programu komunikacyjnego " & NazwaPliku & " w folderze transmisji z kolektorem danych." & _
                            vbNewLine & "(" & ex.Message & ")", "Uwaga", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Changes the transmission-folder text only when the dialog returns OK; cancelling keeps the
    ''' previous path.
    ''' </summary>
    Private Sub WskazKatalogTerminala()
        Dim fb As New FolderBrowserDialog
        fb.ShowNewFolderButton = True
        fb.Description = "Wskaż folder transmisji z kolektorem danych"
        If fb.ShowDialog = Windows.Forms.DialogResult.OK Then
            TextKatalogTransmisjiZKolektorem.Text = fb.SelectedPath
        End If
    End Sub

    Private Sub ButAnuluj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButAnuluj.Click
        Close()
    End Sub

    ''' <summary>
    ''' Keeps the port group, the options group and the test button enabled exactly when this
    ''' computer is marked as the transmitting one.
    ''' </summary>
    Private Sub CheckKompTransmis_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckKompTransmis.CheckedChanged
        GroupCom.Enabled = CheckKompTransmis.Checked
        GroupOpcje.Enabled = CheckKompTransmis.Checked
        ButTestCom.Enabled = CheckKompTransmis.Checked
    End Sub

    Private Sub ButWskazKatalogPlikow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButWskazKatalogPlikow.Click
        Dim fb As New FolderBrowserDialog
        fb.ShowNewFolderButton = True
        fb.Description = "Wybierz katalog dla plików inwentaryzatora" & vbNewLine & _
                         "W nim powstaną katalogi:" & vbNewLine & _
                         " - nowe - katalog na pliki odczytane z inwentaryzatora" & vbNewLine & _
                         " - stare - katalog na pliki już załądowane do programu (jako kopia)" & vbNewLine & _
                         "Powienien to byc wspólny dla wszystkich komputerów z KC-Firma"
        If fb.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Counts only files directly in the chosen folder, not subfolders. Any file there
            ' triggers a confirmation, and answering No keeps the previous path.
            Dim ilePlikow As Integer = Directory.GetFiles(fb.SelectedPath & "\").Length
            If ilePlikow > 0 Then
                If MessageBox.Show("Wskazany katalog zawiera jakieś pliki." & vbNewLine & _
                               "Czy napewno ustawić ten katalog?", "Uwaga", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    TextKatalogDlaPlikow.Text = fb.SelectedPath
                End If
            Else
                TextKatalogDlaPlikow.Text = fb.SelectedPath
            End If
        End If
    End Sub

    Private Sub ButWskazKatalogTransmisjiZKolektorem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButWskazKatalogTransmisjiZKolektorem.Click
        Dim fb As New FolderBrowserDialog
        fb.ShowNewFolderButton = True
        fb.Description = "Wskaż katalog transmisji z kolektorem danych (Terminal)"
        If fb.ShowDialog = Windows.Forms.DialogResult.OK Then
            TextKatalogTransmisjiZKolektorem.Text = fb.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' CreateSubKey opens the key under HKEY_CURRENT_USER, or creates it if it is missing, before
    ''' the value is set. The value is always stored as a string, and any error is passed on to the
    ''' caller.
    ''' </summary>
    Friend Sub ZapiszParam(ByVal Grupa As String, ByVal NazwaParam As String, ByVal WartoscParam As String)
        Try
            Dim k As RegistryKey
            k = Registry.CurrentUser.CreateSubKey("SOFTWARE\\PELRIMEX\\" & NazwaApl & "\\" & Grupa, RegistryKeyPermissionCheck.ReadWriteSubTree)
            k.SetValue(NazwaParam, WartoscParam)
            k.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' If the key is missing, the default is returned at once. Otherwise GetValue supplies the
    ''' default for a missing value, and the Object it returns is converted to String through the
    ''' function-name assignment. Errors are passed on to the caller, which is why Load wraps its
    ''' calls in Try.
    ''' </summary>
    Friend Function OdczytParam(ByVal Grupa As String, ByVal NazwaParam As String, ByVal WartoscDomyslna As String) As String
        Try
            Dim r As RegistryKey
            r = Registry.CurrentUser.OpenSubKey("SOFTWARE\\PELRIMEX\\" & NazwaApl & "\\" & Grupa, False)
            If r Is Nothing Then 'Jezeli nie utworzono klucza to bierze wartosc domyslna
                Return WartoscDomyslna
            Else
                ' The key is closed only on this path; the early Return above happens before any
                ' key is opened.
                OdczytParam = r.GetValue(NazwaParam, WartoscDomyslna)
                r.Close()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    'test portu COM
    Private Sub ButTestCom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButTestCom.Click
        'ustawiam port
        Try
            ' Baud rates are read from the registry with built-in defaults and cannot be edited in
            ' this form. A non-numeric stored rate throws and is reported as a port-opening error.
            If RadioCom8300RS.Checked Then
                SerialPortCom.PortName = "COM" & NumerCom8300RS.Value
                SerialPortCom.BaudRate = CInt(OdczytParam("Konfiguracja", "Prędkość portu Com dla 8300 RS-232", "115200"))
            ElseIf RadioCom8300Dok.Checked Then
                SerialPortCom.PortName = "COM" & NumerCom8300Dok.Value
                SerialPortCom.BaudRate = CInt(OdczytParam("Konfiguracja", "Prędkość portu Com dla 8300 DOK-IR", "38400"))
            ElseIf RadioCom8400Bt.Checked Then
                SerialPortCom.PortName = "COM" & NumerCom8400Bt.Value
                SerialPortCom.BaudRate = CInt(OdczytParam("Konfiguracja", "Prędkość portu Com dla 8400 Bluetooth", "115200"))
            Else
                SerialPortCom.PortName = "COM" & NumerCom8400VCom.Value
                SerialPortCom.BaudRate = CInt(OdczytParam("Konfiguracja", "Prędkość portu Com dla 8400 VCOM", "115200"))
            End If
            'próbuje otworzyć
            SerialPortCom.Open()

            'otwarcie sie udało. Sprawdzam, czy cos sie odbiera
            Try
                ' Close below comes after this inner Try, so the port is closed even when the
                ' exchange fails. If Open itself throws, the outer Catch runs and the port was
                ' never opened.
                Dim buf As String = ""
                Dim ok As Boolean = False
                Dim timeout As Integer = 0

                ' STATUS ends with a carriage return. The loop then polls up to 20 times with a
                ' 100 ms pause, so it waits roughly two seconds at most.
                SerialPortCom.Write("STATUS" & vbCr)
                While timeout < 20
                    ' Drains everything received so far into buf, so the reply can arrive in
                    ' several pieces across polls.
                    While SerialPortCom.BytesToRead > 0
                        buf += SerialPortCom.ReadExisting()
                    End While
                    ' The reply is accepted if OK-STATUS appears anywhere in the accumulated text,
                    ' even with other data before it.
                    If buf.IndexOf("OK-STATUS") >= 0 Then
                        ok = True
                        Exit While
                    End If
                    Threading.Thread.Sleep(100)
                    timeout += 1
                End While

                ' There are three outcomes. A recognised reply shows the full text received. No
                ' bytes at all means no communication. Any other text means an unrecognised
                ' device.
                If ok Then
                    MessageBox.Show(buf, "Test", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf buf = "" Then
                    MessageBox.Show("Brak komunikacji z kolektorem", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    MessageBox.Show("Nie rozpoznane urządzenie", "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Catch ex As Exception
                MessageBox.Show("Błąd komunikacji z kolektorem" & vbNewLine & ex.Message, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            'zamykam port
            SerialPortCom.Close()

        Catch ex As Exception
            MessageBox.Show("Błąd otwarcia portu" & vbNewLine & ex.Message, "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

End Class
