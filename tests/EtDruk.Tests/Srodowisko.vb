Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One test's world: a folder with its own HOME (Mono's registry and the local app data), a files
''' folder, a transmission folder, and the collector stand-in on COM7, started through
''' stubs/start.sh and stopped at the end. Programs run through Pilot in their own process.
''' </summary>
Public Class Srodowisko
    Implements IDisposable

    Public Shared ReadOnly Repozytorium As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", ".."))
    Public Shared ReadOnly Programy As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Katalog As String = Path.Combine(Path.GetTempPath, "etdruk-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Dom As String = Path.Combine(Katalog, "dom")
    Public ReadOnly Pliki As String = Path.Combine(Katalog, "pliki")
    Public ReadOnly Terminal As String = Path.Combine(Katalog, "terminal")
    ''' <summary>The folder of the COM links, where the programs run.</summary>
    Public ReadOnly Porty As String = Path.Combine(Katalog, "porty")
    Public ReadOnly Konfiguracja As New List(Of String)
    Private ReadOnly Procesy As New List(Of Process)

    Public Sub New(Optional ByVal OpcjeKolektora As String = "")
        For Each Folder As String In {Dom, Pliki, Terminal, Kolektor()}
            Directory.CreateDirectory(Folder)
        Next
        Konfiguracja.AddRange({"Katalog Plików=" & Pliki, "Katalog transmisji z kolektorem danych=" & Terminal, "Transmisyjny=Tak"})
        If OpcjeKolektora IsNot Nothing Then UruchomKolektor("COM7", OpcjeKolektora)
    End Sub

    ''' <summary>The stand-in's memory for a port.</summary>
    Public Function Kolektor(Optional ByVal Port As String = "COM7") As String
        Return Path.Combine(Porty, "kolektor-" & Port)
    End Function

    Public Sub UruchomKolektor(ByVal Port As String, Optional ByVal Opcje As String = "")
        Dim Start As New ProcessStartInfo("bash", """" & Path.Combine(Repozytorium, "stubs", "start.sh") & """ " & Port) With {.UseShellExecute = False}
        Start.EnvironmentVariables("KOLEKTOR") = Porty
        Start.EnvironmentVariables("KOLEKTOR_OPCJE") = Opcje
        Using Skrypt As Process = Process.Start(Start)
            Skrypt.WaitForExit()
            Assert.Equal(0, Skrypt.ExitCode)
        End Using
    End Sub

    ''' <summary>Stops the stand-in but leaves its port open: nothing answers there.</summary>
    Public Sub ZatrzymajKolektor(Optional ByVal Port As String = "COM7")
        Process.GetProcessById(File.ReadAllText(Path.Combine(Porty, Port & ".pid")).Trim.Split(" "c)(1)).Kill()
        Thread.Sleep(300)
    End Sub

    ''' <summary>Another device on the port, given as socat's address of the line's other end: a
    ''' silent line ("pty,raw,echo=0"), one that echoes what it gets ("EXEC:cat"), or a command.</summary>
    Public Sub InneUrzadzenie(ByVal Port As String, ByVal Urzadzenie As String)
        Dim Link As String = "pty,raw,echo=0,link=" & Path.Combine(Porty, Port)
        Procesy.Add(Process.Start(New ProcessStartInfo("socat", Link & " """ & Urzadzenie & """") With {.UseShellExecute = False}))
        Do Until File.Exists(Path.Combine(Porty, Port))
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>
    ''' Runs a program (EtDruk_send.exe, EtDrukKonfig.exe or EtDruk_read.exe) with this world's
    ''' settings and returns the message boxes it showed. Odpowiedzi holds "part of the text=answer"
    ''' lines, each used once.
    ''' </summary>
    Public Function Uruchom(ByVal Program As String, Optional ByVal Scenariusz As Action = Nothing, Optional ByVal Odpowiedzi As String = "", Optional ByVal Argumenty As String = "") As List(Of String)
        Dim Start As New ProcessStartInfo("mono", """" & Path.Combine(Programy, "EtDruk.Tests.exe") & """ " & Argumenty) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .WorkingDirectory = Porty}
        Start.EnvironmentVariables("HOME") = Dom
        Start.EnvironmentVariables("LD_PRELOAD") = Path.Combine(Repozytorium, "stubs", "bin", "modem.so")
        Start.EnvironmentVariables("MONO_IOMAP") = "all"
        Start.EnvironmentVariables("ETDRUK_PROGRAM") = Program
        Start.EnvironmentVariables("ETDRUK_KONFIG") = String.Join(vbLf, Konfiguracja)
        Start.EnvironmentVariables("ETDRUK_ODPOWIEDZI") = Odpowiedzi.Replace("|", vbLf)
        If Scenariusz IsNot Nothing Then Start.EnvironmentVariables("ETDRUK_SCENARIUSZ") = Scenariusz.Method.DeclaringType.FullName & "." & Scenariusz.Method.Name
        Using Proces As Process = Process.Start(Start)
            Dim Bledy As Threading.Tasks.Task(Of String) = Proces.StandardError.ReadToEndAsync
            Dim Wyjscie As Threading.Tasks.Task(Of String) = Proces.StandardOutput.ReadToEndAsync
            If Not Proces.WaitForExit(60000) Then Proces.Kill()
            Proces.WaitForExit()
            Assert.True(Proces.ExitCode = 0, Program & " " & Argumenty & ":" & vbLf & Wyjscie.Result & Bledy.Result)
            Thread.Sleep(300)
            Return (From Linia In Wyjscie.Result.Split(vbLf) Where Linia.StartsWith("komunikat: ") Select Linia.Substring(11)).ToList
        End Using
    End Function

    ''' <summary>A product line: code, name, retail price, purchase price, stock, VAT, unit, CKU,
    ''' factor, flag, change date, producer, unit 2.</summary>
    Public Shared Function Towar(ByVal Kod As String, ByVal Nazwa As String, Optional ByVal Cena As String = "1.00", Optional ByVal Stan As String = "10") As String
        Return String.Join(vbTab, {Kod, Nazwa, Cena, "0.50", Stan, "23%", "szt", "C1", "1", "1", "2026-12-01 08:00:00", "Producent " & Nazwa, "op"})
    End Function

    Public Sub Produkty(ByVal ParamArray Linie As String())
        Produkty("EtDruk_send.txt", Linie)
    End Sub

    Public Sub Produkty(ByVal Nazwa As String, ByVal Linie As String())
        File.WriteAllLines(Path.Combine(Terminal, Nazwa), Linie)
    End Sub

    ''' <summary>The records that the stand-in's memory holds.</summary>
    Public Function Rekordy() As String()
        Return File.ReadAllLines(Path.Combine(Kolektor(), "baza.txt"))
    End Function

    ''' <summary>The program's local copy of the collector's database (Bazy/<serial>.txt).</summary>
    Public Function Kopia() As String
        Return Directory.GetFiles(Dom, "10000001.txt", SearchOption.AllDirectories).Single
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each Plik As String In Directory.GetFiles(Porty, "*.pid")
            For Each Numer As String In File.ReadAllText(Plik).Trim.Split(" "c)
                Try
                    Process.GetProcessById(Numer).Kill()
                Catch ex As Exception
                End Try
            Next
        Next
        For Each Proces As Process In Procesy
            Proces.Kill()
        Next
        Directory.Delete(Katalog, True)
    End Sub
End Class
