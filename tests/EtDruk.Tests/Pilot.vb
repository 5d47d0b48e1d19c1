Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs one of the programs as its own process does: "mono EtDruk.Tests.exe ARGUMENTS" starts
''' ETDRUK_PROGRAM (an .exe beside this one) in an application domain of its own with the same
''' command line, after writing the ETDRUK_KONFIG lines ("name=value") into its Konfiguracja key
''' ("section\name=value" through SaveSetting).
''' Meanwhile it answers every message box as a user would (ETDRUK_ODPOWIEDZI: "part of the
''' text=answer" lines, each used once, the answer Yes, No, OK or Cancel; otherwise OK, or Yes to a
''' question), prints each one as "komunikat: ...", and runs
''' the scenario ETDRUK_SCENARIUSZ ("Class.Method" of this assembly) on a thread of its own.
''' </summary>
Public Module Pilot
    Public Komunikaty As New List(Of String)
    Private Odpowiedzi As New List(Of String())
    Private Scenariusz As Thread

    Public Function Main(ByVal Argumenty As String()) As Integer
        Dim Program As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Environment.GetEnvironmentVariable("ETDRUK_PROGRAM"))
        Dim Domena As AppDomain = AppDomain.CreateDomain("program", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Domena.DoCallBack(AddressOf Przygotuj)
        Domena.ExecuteAssembly(Program, Argumenty)
        Domena.DoCallBack(AddressOf Zakoncz)
        Return 0
    End Function

    Private Sub Przygotuj()
        ' The display is opened here, before the threads below start: a signal that interrupts
        ' opening it makes the whole of Windows Forms fail in this domain.
        Dim Ekran As Drawing.Rectangle = Screen.PrimaryScreen.Bounds
        Dim Klucz As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE\\PELRIMEX\\EtDruk - KC-Firma\\Konfiguracja")
        For Each Linia As String In Linie("ETDRUK_KONFIG")
            Dim Para As String() = Linia.Split("=".ToCharArray, 2)
            If Para(0).Contains("\") Then
                SaveSetting("EtDruk - KC-Firma", Para(0).Split("\"c)(0), Para(0).Split("\"c)(1), Para(1))
            Else
                Klucz.SetValue(Para(0), Para(1))
            End If
        Next
        Klucz.Close()
        For Each Linia As String In Linie("ETDRUK_ODPOWIEDZI")
            Odpowiedzi.Add(Linia.Split("=".ToCharArray, 2))
        Next
        Dim Watek As New Thread(AddressOf Odpowiadaj) With {.IsBackground = True}
        Watek.Start()
        Dim Nazwa As String = Environment.GetEnvironmentVariable("ETDRUK_SCENARIUSZ")
        If Nazwa <> "" Then
            Dim Metoda As MethodInfo = GetType(Pilot).Assembly.GetType(Nazwa.Substring(0, Nazwa.LastIndexOf("."))).GetMethod(Nazwa.Substring(Nazwa.LastIndexOf(".") + 1))
            Scenariusz = New Thread(Sub()
                                        Try
                                            Metoda.Invoke(Nothing, Nothing)
                                        Catch ex As TargetInvocationException
                                            Console.WriteLine("scenariusz: " & ex.InnerException.ToString)
                                            Console.Out.Flush()
                                            Environment.Exit(1)
                                        End Try
                                    End Sub) With {.IsBackground = True}
            Scenariusz.Start()
        End If
    End Sub

    Private Sub Zakoncz()
        If Scenariusz IsNot Nothing Then Scenariusz.Join()
    End Sub

    Private Function Linie(ByVal Zmienna As String) As String()
        Return (If(Environment.GetEnvironmentVariable(Zmienna), "")).Split(New Char() {ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Private Sub Odpowiadaj()
        Dim Odpowiedziane As New HashSet(Of Form)
        Dim Typ As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm")
        Do
            Thread.Sleep(50)
            Dim Formy As Form()
            Try
                Formy = Application.OpenForms.Cast(Of Form).ToArray
            Catch ex As InvalidOperationException
                Continue Do
            End Try
            For Each Okno As Form In Formy
                If Okno.GetType Is Typ AndAlso Okno.Visible AndAlso Odpowiedziane.Add(Okno) Then
                    Dim Tekst As String = Typ.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Okno)
                    Dim Przyciski As MessageBoxButtons = Typ.GetField("msgbox_buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Okno)
                    Dim Wynik As DialogResult = If(Przyciski = MessageBoxButtons.YesNo, DialogResult.Yes, DialogResult.OK)
                    Dim Regula As String() = Odpowiedzi.Find(Function(R) Tekst.Contains(R(0)))
                    If Regula IsNot Nothing Then
                        Wynik = [Enum].Parse(GetType(DialogResult), Regula(1))
                        Odpowiedzi.Remove(Regula)
                    End If
                    SyncLock Komunikaty
                        Komunikaty.Add(Tekst)
                    End SyncLock
                    Console.WriteLine("komunikat: " & Tekst.Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbCr, " ") & " -> " & Wynik.ToString)
                    Okno.BeginInvoke(New MethodInvoker(Sub() Okno.DialogResult = Wynik))
                End If
            Next
        Loop
    End Sub

    ''' <summary>Waits until the program has loaded and shown its window of type T.</summary>
    Public Function Okno(Of T As Form)() As T
        For Proba As Integer = 1 To 400
            Try
                For Each Forma As Form In Application.OpenForms
                    If TypeOf Forma Is T AndAlso GetType(Form).GetField("shown_raised", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Forma) Then
                        Na(Forma, Function() True)
                        Return Forma
                    End If
                Next
            Catch ex As InvalidOperationException
            End Try
            Thread.Sleep(50)
        Next
        Throw New TimeoutException("nie pokazano okna " & GetType(T).Name)
    End Function

    ''' <summary>Waits until Ile message boxes have been shown and answered.</summary>
    Public Sub CzekajNaKomunikaty(ByVal Ile As Integer)
        For Proba As Integer = 1 To 400
            If Komunikaty.Count >= Ile AndAlso Not Application.OpenForms.Cast(Of Form).Any(Function(F) F.GetType.Name.EndsWith("Form") AndAlso F.Modal) Then Exit For
            Thread.Sleep(50)
        Next
        Thread.Sleep(200)
    End Sub

    ''' <summary>Runs Dzialanie on the window's thread and waits until it ends, message boxes included.</summary>
    Public Function Na(Of T)(ByVal Forma As Form, ByVal Dzialanie As Func(Of T)) As T
        Return Forma.Invoke(Dzialanie)
    End Function

    ''' <summary>A folder of the test's world (Srodowisko), which holds the program's HOME.</summary>
    Public Function Swiat(ByVal Nazwa As String) As String
        Return Path.Combine(Path.GetDirectoryName(Environment.GetEnvironmentVariable("HOME")), Nazwa)
    End Function

    Public Function Kontrolka(ByVal Forma As Form, ByVal Nazwa As String) As Control
        Return Forma.Controls.Find(Nazwa, True)(0)
    End Function

    ''' <summary>Sets a check box, radio button, number or text box as a user would.</summary>
    Public Sub Ustaw(ByVal Forma As Form, ByVal Nazwa As String, ByVal Wartosc As Object)
        Forma.Invoke(New MethodInvoker(Sub()
                                           Dim Element As Control = Kontrolka(Forma, Nazwa)
                                           CallByName(Element, If(TypeOf Element Is NumericUpDown, "Value", If(TypeOf Element Is TextBox, "Text", "Checked")), CallType.Let, Wartosc)
                                       End Sub))
    End Sub

    ''' <summary>Clicks a "browse" button and picks Folder in the folder dialog that it opens.</summary>
    Public Sub WskazFolder(ByVal Forma As Form, ByVal Przycisk As String, ByVal Folder As String)
        Forma.BeginInvoke(New MethodInvoker(Sub() CType(Kontrolka(Forma, Przycisk), Button).PerformClick()))
        Dim Dialog As Form = Nothing
        For Proba As Integer = 1 To 400
            Dialog = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(F) F.GetType.Name = "DialogForm" AndAlso F.Visible)
            If Dialog IsNot Nothing Then Exit For
            Thread.Sleep(50)
        Next
        Dim Wybor As FolderBrowserDialog = Dialog.GetType.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Dialog)
        Dialog.Invoke(New MethodInvoker(Sub()
                                            Wybor.SelectedPath = Folder
                                            CType(GetType(FolderBrowserDialog).GetField("okButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Wybor), Button).PerformClick()
                                        End Sub))
        CzekajNaKomunikaty(0)
        Na(Forma, Function() True)
    End Sub

    ''' <summary>Clicks the named button as a user would: a disabled or hidden one does nothing.</summary>
    Public Sub Klik(ByVal Forma As Form, ByVal Nazwa As String)
        Forma.Invoke(New MethodInvoker(Sub() CType(Kontrolka(Forma, Nazwa), Button).PerformClick()))
    End Sub

    Public Function Tekst(ByVal Forma As Form, ByVal Nazwa As String) As String
        Return Na(Forma, Function() Kontrolka(Forma, Nazwa).Text)
    End Function

    Public Sub Zamknij(ByVal Forma As Form)
        Forma.BeginInvoke(New MethodInvoker(Sub() Forma.Close()))
    End Sub
End Module
