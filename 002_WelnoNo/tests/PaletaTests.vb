' Drives the palette and its storey dialog through the test host: each test starts with Otvori,
' then queues button clicks, field values and points that the palette, frm_nivo and the point
' prompts consume in order. Results are checked in two places, the palette's ListView1 and the
' ISScad_INFO XData seen in the host's drawing listing. The forms are shared instances and the
' host holds one drawing, so the assembly attribute runs the tests one at a time.
Imports AcadStandIn
Imports Microsoft.Win32
Imports WelnoNo

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The palette of the ISScad command and its floor list, driven as a user would: dialog lines click
''' the palette's and Form_n1's buttons, prompts take the queued points. The plug-in is not
''' NETLOADed, so a command that a button sends is only named by the host ("Unknown command") and
''' none reaches CalvoTor's licence preamble.
''' </summary>
Public Class PaletaTests

    Private Shared Sub Otvori()
        ' Putanja is set to the folder of the assembly holding Class1, with a trailing "/", before
        ' ISScad opens the palette.
        Registry.SetValue("HKEY_CURRENT_USER\Software\CADProgrami", "Putanja", IO.Path.GetDirectoryName(GetType(Class1).Assembly.Location) & "/")
        Host.NewDrawing()
        frm_nivo.Hide()
        Class1.ISScad()
    End Sub

    ''' <summary>
    ''' p1 and p2 are the two corner points of the storey and fiksna its fixed point, each taken by
    ''' the prompt that follows the button click before it.
    ''' </summary>
    Private Shared Sub DodajEtazu(naziv As String, p1 As String, p2 As String, fiksna As String)
        Host.Command("!Button1")
        Host.Command("!TextBox1=" & naziv)
        Host.Input(p1, p2)
        Host.Command("!Button1")
        Host.Input(fiksna)
        Host.Command("!Button4")
        Host.Command("!Button3")
    End Sub

    Private Shared Function Etaze() As String
        ' Column 1 of each row is the storey name, and the names are joined in list order, so a
        ' reorder shows up directly in the result.
        Return String.Join(";", mypalleteWD.ListView1.Items.Cast(Of ListViewItem).Select(Function(r) r.SubItems(1).Text))
    End Function

    <Fact>
    Public Sub Paleta_se_otvara_s_Nivo0_i_pregledom()
        Otvori()
        Assert.True(mypalleteWD.Visible)
        Assert.Equal("Nivo0", Etaze())
        Assert.NotNull(mypalleteWD.PictureBox1.Image)
    End Sub

    <Fact>
    Public Sub Dodaje_etaze()
        Otvori()
        DodajEtazu("Kat1", "0,0", "100,80", "50,40")
        DodajEtazu("Kat2", "0,0", "100,80", "60,40")
        Assert.Equal("Kat1;Kat2", Etaze())
        Assert.Contains("xdata=ISScad_INFO|Kat1;Kat2|", Host.Listing())
        ' The record holds one field per coordinate, each listing all storeys: x1, y1, x2, y2,
        ' then the fixed point x and y. With fixed points 50,40 and 60,40 this gives 50;60 and
        ' 40;40.
        Assert.Contains("|0;0|0;0|100;100|80;80|50;60|40;40|", Host.Listing())
        ' A new drawing has its own storeys: the one added there is stored in it.
        Host.NewDrawing()
        DodajEtazu("Kat3", "0,0", "100,80", "50,40")
        Assert.Contains("xdata=ISScad_INFO|Kat3|", Host.Listing())
    End Sub

    <Fact>
    Public Sub Mijenja_odabranu_etazu()
        Otvori()
        DodajEtazu("Kat1", "0,0", "100,80", "50,40")
        Host.Command("!ListView1=0")
        Host.Command("!Button2")
        ' Both values come from the stored storey: 100 is the x of the second corner and 50 is the
        ' x of the fixed point.
        Assert.Equal("100", frm_nivo.TextBox5.Text)
        Assert.Equal("50", frm_nivo.TextBox8.Text)
        Host.Command("!TextBox1=Prizemlje")
        ' Only one point is queued. The stored fields then read 0|0|100|80|10|20, so the new point
        ' replaces the fixed point and the corners stay.
        Host.Input("10,20")
        Host.Command("!Button4")
        Host.Command("!Button3")
        Assert.Equal("Prizemlje", Etaze())
        Assert.Contains("xdata=ISScad_INFO|Prizemlje|", Host.Listing())
        Assert.Contains("|0|0|100|80|10|20|", Host.Listing())
    End Sub

    <Fact>
    Public Sub Pomice_etazu_gore_i_dolje()
        Otvori()
        DodajEtazu("Kat1", "0,0", "100,80", "50,40")
        DodajEtazu("Kat2", "0,0", "100,80", "60,40")
        Host.Command("!ListView1=1")
        Host.Command("!Button3")
        Assert.Equal("Kat2;Kat1", Etaze())
        Assert.Contains("xdata=ISScad_INFO|Kat2;Kat1|", Host.Listing())
        ' The selection stays on the moved storey, so Button4 moves Kat2 back down.
        Host.Command("!Button4")
        Assert.Equal("Kat1;Kat2", Etaze())
        Assert.Contains("xdata=ISScad_INFO|Kat1;Kat2|", Host.Listing())
    End Sub

    <Fact>
    Public Sub Brise_etazu_a_zadnja_vraca_Nivo0()
        Otvori()
        DodajEtazu("Kat1", "0,0", "100,80", "50,40")
        DodajEtazu("Kat2", "0,0", "100,80", "60,40")
        Host.Command("!ListView1=0")
        Host.Command("!Button5")
        Assert.Equal("Kat2", Etaze())
        Assert.Contains("xdata=ISScad_INFO|Kat2|2", Host.Listing())
        Host.Command("!ListView1=0")
        Host.Command("!Button5")
        Assert.Equal("Nivo0", Etaze())
        ' Deleting the last storey removes the ISScad_INFO record, and the list falls back to
        ' Nivo0.
        Assert.DoesNotContain("ISScad_INFO|", Host.Listing())
    End Sub

    <Fact>
    Public Sub Osvjezava_popis_iz_crteza()
        Otvori()
        DodajEtazu("Kat1", "0,0", "100,80", "50,40")
        mypalleteWD.ListView1.Items.Clear()
        ' The list was emptied by hand, so Kat1 can come back only from the record stored in the
        ' drawing.
        Host.Command("!Button6")
        Assert.Equal("Kat1", Etaze())
    End Sub

    <Theory>
    <InlineData("Button7", "ISSREGO")>
    <InlineData("Button8", "ISSMATERIJALO")>
    <InlineData("Button9", "ISSLINIJAO")>
    <InlineData("Button10", "ISSCIJEVO")>
    <InlineData("Button19", "ISSCADCOM14")>
    <InlineData("Button20", "ISSCADCOM15")>
    <InlineData("Button23", "ISSCADCOM17")>
    <InlineData("Button24", "ISSCADCOM18")>
    <InlineData("Button21", "ISSCADCOM19")>
    <InlineData("Button22", "ISSCADCOM20")>
    Public Sub Gumb_salje_svoju_naredbu(gumb As String, naredba As String)
        Otvori()
        Host.Command("!" & gumb)
        ' The plug-in is not loaded, so the host only echoes the command name. That echo is enough
        ' to show which command the button sent.
        Assert.Contains("Command: " & naredba & vbLf, Host.Output)
    End Sub

End Class
