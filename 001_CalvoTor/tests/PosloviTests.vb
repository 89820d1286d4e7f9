Imports AcadStandIn
Imports Autodesk.AutoCAD.ApplicationServices
Imports Microsoft.Win32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each command's job, begun behind its licence preamble: a test calls what the command calls after
''' it, in the state the preamble leaves an unpaid user, and answers the prompts and dialogs as a
''' user would. Web requests go to a closed local port, so no licence server is reached.
''' </summary>
Public Class PosloviTests

    ''' <summary>
    ''' Full-hive registry path in the form Registry.GetValue and Registry.SetValue take; the
    ''' registration and ISSPROLL tests read and write their values under it.
    ''' </summary>
    Const ESSmonitor As String = "HKEY_CURRENT_USER\Software\ESSmonitor"

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from a new drawing, the
    ''' globals of an unpaid user and the layers set by lejer.
    ''' </summary>
    Sub New()
        ' Nothing listens on port 9 of the loopback address, so any request through the default
        ' proxy fails locally and no outside server is reached.
        System.Net.WebRequest.DefaultWebProxy = New System.Net.WebProxy("http://127.0.0.1:9")
        Host.NewDrawing()
        ' "NE" marks a user without VIP status; the three blank choices stop one test's saved
        ' choice from leaking into the next.
        VIPkorisnik = "NE" : Mat_kan = "" : Pro_kan = "" : Tip_kan = ""
        lejer()
    End Sub

    ''' <summary>Form1: a fitting button, point R, the 90° direction, a size on Form2, a click.</summary>
    Private Sub Objekt(gumb As String, velicina As String, tocka As String)
        ' Inputs starting with "!" name a control to click or select, and the rest answer prompts
        ' as typed; they are queued first because ShowModalDialog blocks until the dialog closes.
        Host.Input("!" & gumb, "!RadioButton1", "!PictureBox3", "!" & velicina, tocka)
        Application.ShowModalDialog(frm)
    End Sub

    <Fact>
    Public Sub ISSobjekti_koljeno_45_iz_Form1_pada_u_model_space_s_XData()
        ' Button2 in the size slot gives DN 50 here, where the Objekt helper's Button4 gives DN
        ' 110.
        Host.Input("!Button1", "!RadioButton2", "!PictureBox3", "!Button2", "10,20")
        Application.ShowModalDialog(frm)
        ' A rotation of 1.5708 rad is π/2, the 90° direction PictureBox3 picks; the XData must
        ' carry both the DN 50 size and the L45 type.
        Assert.Matches("BlockReference .* rotation=1.5708 .*block=ISSOe45_REAL0_50 xdata=ISSObjekt\|.*\|DN 50\|.*\|L45\|", Host.Listing())
        Assert.DoesNotContain("position=(10,20,0)", Host.Listing())
        ' The turn read from a vertical line is a whole step, so the elbow keeps its 90° direction.
        Host.Input("0,0", "0,10")
        linija()
        ' Button28 reads the direction from the line at 0,5; Enter ends that pick before the same
        ' elbow choices are made again.
        Host.Input("!Button1", "!Button28", "0,5", "", "!RadioButton2", "!PictureBox3", "!Button2", "10,-20")
        Application.ShowModalDialog(frm)
        Assert.Equal("Kut zaokreta: 0", frm.GroupBox2.Text)
        ' A rotation of 2.3562 rad is 3π/4, 90° plus 45°, which would mean the line's turn had
        ' been added to the chosen direction.
        Assert.DoesNotContain("rotation=2.3562", Host.Listing())
    End Sub

    <Fact>
    Public Sub Besplatni_korisnik_prelazi_granicu_tek_s_51_objektom()
        ' kf and sirinaDN are set directly because Elbow45 is called here without going through
        ' Form1.
        kf = 0.6 : sirinaDN = 1.5625
        For i = 1 To 51
            Host.Input(i * 100 & ",0")
            Elbow45("DN 50", 2.8125D, 0, "R", strLejer)
            ' For i up to 50 both sides are False, and at 51 both are True, so the count passes 50
            ' exactly with the 51st elbow.
            Assert.Equal(i > 50, broj_objekta_ISS() > 50)
        Next
    End Sub

    <Fact>
    Public Sub CIJEVI_cijev_izmedu_dvije_tocke_broji_se_u_metrima()
        ' "ALL" and Enter answer the counter's selection prompt, then Button2 and 0,-500 place the
        ' counter table.
        Host.Input("!Button2", "0,0", "300,0", "ALL", "", "!Button2", "0,-500")
        Application.ShowModalDialog(frm_c)
        brojac()
        Assert.Matches("position=\(150,0,0\) .*block=MELREMEXTube\S* xdata=ISSObjekt\|.*\|DN 50\|.*\|Cijev\|", Host.Listing())
        ' The 300-unit pipe must appear as 3 on the fifth line after its "Cijev" text.
        Assert.Matches("text=""Cijev""\n(.*\n){4}.*text=""3""", Host.Listing())
    End Sub

    <Fact>
    Public Sub CIJEVI_prekinut_unos_ne_crta_nista()
        ' "*Cancel*" answers the first point prompt, so the dialog draws nothing.
        Host.Input("!Button2", "*Cancel*")
        Application.ShowModalDialog(frm_c)
        Assert.Equal("", Host.Listing())
    End Sub

    <Fact>
    Public Sub PODGRAK_1_odabrani_odvod_upisan_u_XData()
        Objekt("Button3", "Button4", "10,10")
        Host.Input("10,10", "!RadioButton1", "!Button2")
        grupa1()
        Assert.Contains("|L90|ISSOe90_|0|WC skoljka|IssObjekt", Host.Listing())
    End Sub

    <Fact>
    Public Sub PODGRAK_2_vertikalna_grupa_upisana_u_XData()
        Objekt("Button10", "Button4", "10,10")
        ' "=n" selects item n in a list, and the bare name that follows activates it before
        ' Button3 adds it to the group.
        Host.Input("10,10", "!ListView1=0", "!ListView1", "!Button3", "!ListView2=8", "!ListView2", "!Button3", "!Button1")
        grupa2()
        Assert.Contains("|ISSOdiz_|0|IssObjekt|Luk 90;DN 110; ;Redukcija;DN 40/32; ", Host.Listing())
        ' A reduction with the end cap on top but without the required fitting is refused.
        Objekt("Button10", "Button4", "100,100")
        Host.Input("100,100", "!ListView2=8", "!ListView2", "!Button3", "!ListView2=25", "!ListView2", "!Button3", "!Button1")
        grupa2()
        ' Without the fitting the rule requires, the second group is refused, so its end cap never
        ' reaches the drawing.
        Assert.DoesNotContain("Z_kapa", Host.Listing())
    End Sub

    <Fact>
    Public Sub SVOJSTVA_ELEMENATA_Form8_upisuje_promjene_i_zatvara()
        Objekt("Button3", "Button4", "10,10")
        Host.Input("10,10", "!ComboBox2=PVC", "!Button1")
        text()
        Assert.Contains("|DN 110|Netlacna|PVC|Alpro-Att|L90|", Host.Listing())
        ' Button1 must both write the PVC change and hide the form.
        Assert.False(frm_P.Visible)
    End Sub

    <Fact>
    Public Sub PA_MA_Form9_sprema_odabrano()
        Host.Input("!ComboBox1=Wavin", "!ComboBox2=PP", "!ComboBox3=Tlacna", "!Button1")
        Application.ShowModalDialog(New Form9)
        ' The dialog's choices are read back through ISSdllv17 to show they were saved, not only
        ' shown.
        Assert.Equal({"Wavin", "PP", "Tlacna"}, {ISSdllv17.ocitaj_pro_kan(), ISSdllv17.ocitaj_materijal(), ISSdllv17.ocitaj_tip_kan()})
    End Sub

    <Fact>
    Public Sub BROJAC_Form10_b_crta_popis_kao_tablicu()
        Objekt("Button3", "Button4", "10,10")
        Host.Input("ALL", "", "!Button2", "500,500")
        brojac()
        Assert.Contains("text=""MATERIJAL""", Host.Listing())
        Assert.Contains("text=""DN 110""", Host.Listing())
        ' A row typed into the grid by hand keeps Nothing in the cells left empty.
        frm10_b.DataGridView1.Rows.Add("Cep", "DN 110")
        Host.Input("!Button2", "500,-500")
        Application.ShowModalDialog(frm10_b)
        Assert.Contains("text=""Cep""", Host.Listing())
    End Sub

    <Fact>
    Public Sub BROJACS_Form11_b_broji_sanitarije()
        Objekt("Button3", "Button4", "10,10")
        Host.Input("10,10", "!RadioButton1", "!Button2", "ALL", "")
        grupa1()
        brojac_san()
        Assert.Equal({"WC skoljka", "1"}, {frm11_b.DataGridView1.Rows(0).Cells(0).Value, frm11_b.DataGridView1.Rows(0).Cells(1).Value})
    End Sub

    <Fact>
    Public Sub ODABIR_bira_ISS_objekte_i_ne_mijenja_crtez()
        Objekt("Button3", "Button4", "10,10")
        Dim prije As String = Host.Listing()
        Host.Input("ALL", "")
        odabir()
        Assert.Contains("1 found", Host.Output)
        ' The listing taken before the selection must match the one after, so selecting adds and
        ' changes nothing.
        Assert.Equal(prije, Host.Listing())
    End Sub

    <Fact>
    Public Sub LINIJA_crta_liniju_izmedu_dvije_tocke()
        Host.Input("0,0", "10,5")
        linija()
        Assert.Contains("Line layer=0 color=256 start=(0,0,0) end=(10,5,0)", Host.Listing())
        ' Enter at the second point ends the command; no line goes to the origin.
        Host.Input("20,5", "")
        linija()
        ' After Enter at the second point, no line may start from 20,5.
        Assert.DoesNotContain("start=(20,5,0)", Host.Listing())
    End Sub

    <Fact>
    Public Sub REGISTRACIJA_Form_mail_pokazuje_broj_i_sprema_postavku()
        Host.Input("!TextBox3=ured@primjer.hr", "!Button1")
        Dim forma As New Form_mail
        Application.ShowModalDialog(forma)
        Assert.Equal(ISSdllv17.racunanje_bc1(), forma.TextBox1.Text)
        Assert.Equal("ured@primjer.hr", Registry.GetValue(ESSmonitor, "POMemail_ISS", Nothing))
        ' Saving the address also stores "0" under POMserver_ISS.
        Assert.Equal("0", Registry.GetValue(ESSmonitor, "POMserver_ISS", Nothing))
    End Sub

    <Fact>
    Public Sub ISSPROLL_s_postavkom_1_ili_bez_nje_ispisuje_podatke_bloka()
        Objekt("Button3", "Button4", "10,10")
        ' Loading the assembly that holds Class1 lets Host.Command run its ISSPROLL command.
        Host.Load(GetType(Class1).Assembly.Location)
        Registry.SetValue(ESSmonitor, "ROLLOVER_ISS", "0")
        Host.Command("ISSPROLL")
        Host.Command("10,10")
        Assert.DoesNotContain("Tooltip:", Host.Output)
        ' With ROLLOVER_ISS deleted, the tooltip appears just as it would with the setting at 1.
        Registry.CurrentUser.OpenSubKey("Software\ESSmonitor", True).DeleteValue("ROLLOVER_ISS")
        Host.Command("ISSPROLL")
        Host.Command("10,10")
        Assert.Contains("Tooltip: /ISScad podaci/", Host.Output)
    End Sub

End Class
