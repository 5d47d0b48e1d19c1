''' <summary>Jobs S1-S7 of EtDruk_send (Form1): one transmission, then the program exits.</summary>
Public Class WysylkaTesty

    <Fact>
    Public Sub S1_WysylkaRoznicowaWysylaTylkoZmienioneTowary()
        Using S As New Srodowisko
            Dim Towary As String() = {Srodowisko.Towar("5901234123457", "Mleko", "3.49"), Srodowisko.Towar("12345", "Cukier"), Srodowisko.Towar("12?34", "Sól")}
            S.Produkty(Towary)
            Assert.Contains("Liczba towarów dodanych: 3", S.Uruchom("EtDruk_send.exe").Last)
            Towary(0) = Srodowisko.Towar("5901234123457", "Mleko", "3.59")
            S.Produkty(Towary)
            Dim Komunikaty As List(Of String) = S.Uruchom("EtDruk_send.exe")
            Assert.Contains("Liczba towarów dodanych: 0 Liczba towarów zaktualizowanych: 1", Komunikaty.Last)
            Assert.Equal(3, S.Rekordy.Length)
            Assert.Contains("3.59", S.Rekordy()(0))
            Dim Kopia As String() = File.ReadAllLines(Directory.GetFiles(S.Dom, "10000001.txt", SearchOption.AllDirectories).Single)
            Assert.Equal(File.ReadAllLines(Path.Combine(S.Kolektor, "stan.txt"))(0), Kopia(0))
            Assert.Equal(S.Rekordy, Kopia.Skip(1))
        End Using
    End Sub

End Class
