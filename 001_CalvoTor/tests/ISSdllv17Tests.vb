Imports Microsoft.Win32

''' <summary>
''' The settings that 002 reads through ISSdllv17, and one of the dimension formulas.
''' </summary>
Public Class ISSdllv17Tests

    <Fact>
    Public Sub Materijal_se_sprema_i_cita_a_prazan_vraca_PVC()
        ISSdllv17.spremi_materijal("PP")
        Assert.Equal("PP", ISSdllv17.ocitaj_materijal())

        ISSdllv17.spremi_materijal("")
        Assert.Equal("PVC", ISSdllv17.ocitaj_materijal())
        Dim kljuc = Registry.CurrentUser.OpenSubKey("Software\TalreRen\Korisnik")
        Assert.Equal("PVC", CStr(kljuc.GetValue("materijal")))
    End Sub

    <Fact>
    Public Sub Koljeno45_S_racuna_dva_prikljucka()
        ' DN 100, kf 2: F1 = 4.4*100*2 + 1.0627*100 = 986.27, F2 = 2.4*100*2 + 0.4*100 = 520
        Dim f1 As Double = 986.27, f2 As Double = 520
        Assert.Equal("ISSObjekt/" & f1 & ";" & f2 & "/0;0/" & f1 & ";" & f2 & "/0;0/0;0/0;0",
                     ISSdllv17.racunanje_elbow45_S(100, 2, 100))
    End Sub

End Class
