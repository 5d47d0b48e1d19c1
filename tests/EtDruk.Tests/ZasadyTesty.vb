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

End Class
