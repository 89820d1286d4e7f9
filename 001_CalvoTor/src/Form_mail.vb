Imports System.Net
Imports System.Windows.Forms.ComboBox
Imports System.IO
Imports System
Imports System.Security.Cryptography
Imports System.Data
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports System.Math

Imports Microsoft
Imports Microsoft.Win32
''' <summary>
''' Lets the user choose whether licences are checked through a server e-mail, saves that choice
''' under the current user's registry key, and on load decides which edition label to show. Loading
''' reads the saved choice, shows a drive serial and a code from ISSdllv17, then tries in order a
''' local licence read through LicencaHelper, the server check from prov_lic when enabled, and an
''' HTTP request for a file named after that code. The outcome goes to the shared fields VIPkorisnik
''' and brojac_puta. Showing the form centres it on the monitor whose device name is stored in the
''' registry.
''' </summary>
Public Class Form_mail

    ''' <summary>
    ''' The flag is 1 when checked and 0 otherwise, and the e-mail text is saved either way so it
    ''' reappears next time.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If CheckBox1.Checked = True Then
            POM_SERVER = 1
            POM_SERVER_EMAIL = TextBox3.Text
            Registry.SetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", POM_SERVER.ToString)
            Registry.SetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", POM_SERVER_EMAIL)

        Else
            POM_SERVER = 0
            POM_SERVER_EMAIL = TextBox3.Text
            Registry.SetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", POM_SERVER.ToString)
            Registry.SetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", POM_SERVER_EMAIL)

        End If


        Me.Close()

    End Sub

    Private Sub Form_mail_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Failing calls below are skipped instead of thrown, and later steps read Err.Number to
        ' tell whether the previous call worked, so it is reset before each checked call.
        On Error Resume Next

        TextBox4.Text = GetDriveSerialNumber
        ' A missing value means the option was never saved, so it defaults to off.
        If Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then

            POM_SERVER = 0

        Else

            POM_SERVER = CInt(Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing))
            POM_SERVER_EMAIL = Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)

        End If

        If POM_SERVER = "1" Then CheckBox1.Checked = True : TextBox3.Text = POM_SERVER_EMAIL


        Err.Number = 0

        Dim ss As String = ISSdllv17.racunanje_bc1
        Dim s As String
        s = ss
        TextBox1.Text = s

        Dim VIPfile As String

        Err.Number = 0

        VIPfile = "KoRiSnIki"
        ' The sentinel changes only when RunWriter succeeds and the temp file holds different
        ' text; otherwise control falls through to the online checks.
        If LicencaHelper.RunWriter() = True Then VIPfile = LicencaHelper.ReadTempFileAndDelete()
        If VIPfile <> "KoRiSnIki" Then

            TextBox2.Enabled = True
            TextBox2.Text = VIPfile
            Label3.Text = "Trenutno koristite Professional verziju!"
            brojac_puta = 0 : VIPkorisnik = "DA"
            ' Empty Mat_kan, Pro_kan and Tip_kan get defaults, while values that are already set
            ' are kept.
            If Mat_kan = "" Then Mat_kan = "PP"
            If Pro_kan = "" Then Pro_kan = "Vargon"
            If Tip_kan = "" Then Tip_kan = "Netlacna"


        Else
            Dim Adr As String
            Dim Request As System.Net.HttpWebRequest
            Dim Response As System.Net.HttpWebResponse

            TextBox2.Enabled = False
            Err.Number = 0

            If POM_SERVER = 1 Then
                Dim lic As String
                lic = prov_lic()
                ' An error from prov_lic is cleared and ignored, so control reaches the HTTP
                ' check.
                If Err.Number <> 0 Then
                    Err.Number = 0

                Else

                    ' "XXX" sends control to the HTTP check; any other result accepts the server
                    ' licence and ends the handler early.
                    If lic = "XXX" Then GoTo povratak
                    VIPkorisnik = "DA" : Err.Number = 0 : Label3.Text = "Trenutno koristite Online Premium verziju - PS!"
                    brojac_puta = 0
                    Exit Sub
                End If
            End If
povratak:
            Err.Number = 0

            Adr = "http://www.cad-licence.example/korisnik/" & s & ".txt"

            Request = System.Net.WebRequest.Create(Adr)
            Response = Request.GetResponse()

            ' GetResponse raises an error for a failed request, which becomes a nonzero
            ' Err.Number, so zero means the file for this code was found.
            If Err.Number = 0 Then
                VIPkorisnik = "DA"
                brojac_puta = 0
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"
                Label3.Text = "Trenutno koristite Online Premium verziju!"
            Else
                VIPkorisnik = "NE"
                If Mat_kan = "" Then Mat_kan = ""
                If Pro_kan = "" Then Pro_kan = ""
                If Tip_kan = "" Then Tip_kan = ""
                Label3.Text = "Trenutno koristite Online verziju!"
            End If
        End If

    End Sub

    Private Sub Form_mail_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        Dim i As Image = My.Resources.potvrdi
        Button1.Image = ResizeImageForButton(i, Button1, 30)
        Button1.ImageAlign = ContentAlignment.MiddleCenter
        Button1.TextImageRelation = TextImageRelation.ImageBeforeText

        Dim Screen_pom As Screen

        ' "0" is used when no monitor is stored, and the loop then only moves the form if a device
        ' name equals "0".
        Dim KeyValue_ = "0"
        If Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing) Is Nothing Then
        Else
            KeyValue_ = Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing)

        End If

        For Each Screen_pom In Screen.AllScreens
            If Screen_pom.DeviceName.ToString = KeyValue_ Then ' Izdvaja monitor na kojem se nalazi
                StartPosition = System.Windows.Forms.FormStartPosition.Manual
                ' Example: a 1080-high working area and a 400-high form give 540 − 200 = 340 below
                ' the area's top.
                Dim visina_forme = (Screen_pom.WorkingArea.Height / 2 - Me.Height / 2)
                Dim sirina_forme = (Screen_pom.WorkingArea.Width / 2 - Me.Width / 2)
                ' The offsets are added to the working area's own location, so centring also works
                ' on monitors that are not the primary one.
                Me.Location = Screen_pom.WorkingArea.Location + New Point(sirina_forme, visina_forme)
                Exit For
            End If
        Next

        ' Removing the control box takes away the title-bar close button.
        ControlBox = False

    End Sub


End Class
