Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Threading

''' <summary>Rules that the jobs rest on, checked on the forms' own functions in this process.</summary>
Public Class ZasadyTesty

    ''' <summary>A form without its window, for the functions that use none.</summary>
    Private Shared Function BezOkna(Of T)() As T
        Return FormatterServices.GetUninitializedObject(GetType(T))
    End Function

    <Theory>
    <InlineData("pl-PL")>
    <InlineData("en-US")>
    Public Sub CenaZPrzecinkiemLubKropka(ByVal Kultura As String)
        Thread.CurrentThread.CurrentCulture = New CultureInfo(Kultura)
        For Each Forma As Object In {BezOkna(Of EtDruk_Send.Form1)(), BezOkna(Of EtDruk_WyslijOdbierz.FormWeWy)()}
            Dim Num As MethodInfo = Forma.GetType.GetMethod("Num", BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(String)}, Nothing)
            Assert.Equal({5.99D, 5.99D, 0.5D}, {Num.Invoke(Forma, {"5,99"}), Num.Invoke(Forma, {"5.99"}), Num.Invoke(Forma, {",5"})})
        Next
    End Sub

    <Fact>
    Public Sub NazwaPlikuBezZnakowZabronionych()
        Assert.Equal("A-B;C#_'{}_", BezOkna(Of EtDruk_WyslijOdbierz.FormWeWy)().NazPliku("A/B:C*?""<>\"))
    End Sub

End Class
