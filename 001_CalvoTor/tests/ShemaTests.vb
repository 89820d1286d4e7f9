Imports System.Text.RegularExpressions
Imports AcadStandIn
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' ISS_O_PROVODNICI behind its licence preamble: the fittings and pipes are drawn with the
''' program's own routines, then the test does what the command does after the preamble.
''' </summary>
Public Class ShemaTests

    Sub New()
        System.Net.WebRequest.DefaultWebProxy = New System.Net.WebProxy("http://127.0.0.1:9")
        Host.NewDrawing()
        VIPkorisnik = "NE" : Mat_kan = "" : Pro_kan = "" : Tip_kan = ""
        lejer()
    End Sub

    ''' <summary>Form1: a fitting button, point R, a direction, a size on Form2, a click.</summary>
    Private Sub Objekt(gumb As String, smjer As String, velicina As String, tocka As String)
        Host.Input("!" & gumb, "!RadioButton1", "!" & smjer, "!" & velicina, tocka)
        Application.ShowModalDialog(frm)
    End Sub

    ''' <summary>Class1.ISScadSHEMAO after its preamble: ISS_SHEMA current, ISshema, after an error ISshema1.</summary>
    Private Sub Shema(ParamArray unos As String())
        GL_LEJER = strLejer
        kreiraj_lejer("ISS_SHEMA", 6)
        provjera_SP_lejera("ISS_SHEMA")
        postavi_lejer("ISS_SHEMA")
        Host.Input(unos)
        Try
            ISshema()
        Catch
            ISshema1()
        End Try
        postavi_lejer(GL_LEJER)
    End Sub

    <Fact>
    Public Sub PROVODNICI_shema_spojenih_koljena_na_sloju_ISS_SHEMA()
        Objekt("Button3", "PictureBox3", "Button4", "200,200")
        Objekt("Button3", "PictureBox1", "Button4", "300,200")
        Objekt("Button3", "PictureBox7", "Button4", "300,100")
        Shema("200,200", "ALL", "", "500,500")
        Assert.Matches("BlockReference layer=ISS_SHEMA .* position=\(600,500,0\) .*block=sISSOe90_REAL0_110 ", Host.Listing())
        Assert.Matches("BlockReference layer=ISS_SHEMA .*block=sISSOe90_REAL270_110 ", Host.Listing())
        ' Two drops in a line; the second holds Spustanje over a DN 110/75 reduction and a DN 110
        ' revision. Below the reduction the stack goes on by its DN 110 side.
        Host.NewDrawing()
        Objekt("Button9", "PictureBox3", "Button4", "200,200")
        Objekt("Button9", "PictureBox3", "Button4", "200,300")
        Host.Input("200,300", "!ListView2=20", "!ListView2", "!Button3", "!ListView2=12", "!ListView2", "!Button3", "!ListView1=0", "!ListView1", "!Button3", "!Button1")
        grupa2()
        Shema("200,200", "ALL", "", "500,500")
        Assert.Contains("position=(586.6025,507.3625,0) rotation=0 scale=(1,1,1) block=sISSvRevizijaDN 110 ", Host.Listing())
        ' Two 90° branches in a line, drawn at 30° in the schematic: the cap on the forward leg
        ' turns with that leg, so each cap ends as far from the branch point on either side.
        Host.NewDrawing()
        Objekt("Button25", "PictureBox3", "Button4", "200,200")
        Objekt("Button25", "PictureBox3", "Button4", "200,300")
        Shema("200,200", "ALL", "", "500,500")
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using tr = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            For Each id As ObjectId In CType(tr.GetObject(bt("sISSOb902_REAL90_110110"), OpenMode.ForRead), BlockTableRecord)
                Dim kapa = TryCast(tr.GetObject(id, OpenMode.ForRead), Arc)
                If kapa IsNot Nothing Then Assert.Equal(Math.Sqrt(kapa.StartPoint.X ^ 2 + kapa.StartPoint.Y ^ 2), Math.Sqrt(kapa.EndPoint.X ^ 2 + kapa.EndPoint.Y ^ 2), 4)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub PROVODNICI_cijevi_u_odabiru_crtaju_se_u_shemi()
        Objekt("Button3", "PictureBox3", "Button4", "200,200")
        Host.Input("!Button2", "400,200", "300,200")
        Application.ShowModalDialog(frm_c)
        Host.Input("!Button2", "600,200", "500,200")
        Application.ShowModalDialog(frm_c)
        Shema("200,200", "ALL", "", "500,500")
        Assert.Equal(2, Regex.Matches(Host.Listing(), "BlockReference layer=ISS_SHEMA .*block=sISScijev_100 ").Count)
    End Sub

End Class
