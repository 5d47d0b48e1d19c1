Imports System.Globalization
Imports System.Reflection
Imports System.Threading

''' <summary>Rules that the jobs rest on, checked on the forms themselves in this process.</summary>
Public Class ZasadyTesty

    <Theory>
    <InlineData("pl-PL")>
    <InlineData("en-US")>
    Public Sub CenaZPrzecinkiemLubKropka(ByVal Kultura As String)
        Thread.CurrentThread.CurrentCulture = New CultureInfo(Kultura)
        For Each Forma As Form In {New EtDruk_Send.Form1, New EtDruk_WyslijOdbierz.FormWeWy}
            Dim Num As MethodInfo = Forma.GetType.GetMethod("Num", BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(String)}, Nothing)
            Assert.Equal({5.99D, 5.99D, 0.5D}, {Num.Invoke(Forma, {"5,99"}), Num.Invoke(Forma, {"5.99"}), Num.Invoke(Forma, {",5"})})
            Forma.Dispose()
        Next
    End Sub

    <Theory>
    <InlineData("1:DOK|PZ|a|b" & vbCr & "3:POZ|5901234123457|1")>
    <InlineData("1:DOK|PZ|a|b" & vbCr & "X:POZ|5901234123457|1")>
    Public Sub OdczytZPrzerwanaNumeracjaOdrzucony(ByVal Tresc As String)
        Dim Katalog As String = Path.Combine(Path.GetTempPath, "etdruk-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Katalog)
        Using Forma As New EtDruk_WyslijOdbierz.FormWeWy
            Forma.GetType.GetField("KatalogPlikow", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Forma, Katalog & "/")
            Assert.False(Forma.PrzetworzOdczyt(Tresc & vbCr & "OK-SEND-TRA" & vbCr))
        End Using
        Assert.Empty(Directory.GetFileSystemEntries(Katalog))
        Directory.Delete(Katalog)
    End Sub

    <Fact>
    Public Sub NazwaPlikuBezZnakowZabronionych()
        Using Forma As New EtDruk_WyslijOdbierz.FormWeWy
            Assert.Equal("A-B;C#_'{}_", Forma.NazPliku("A/B:C*?""<>\"))
        End Using
    End Sub

End Class
