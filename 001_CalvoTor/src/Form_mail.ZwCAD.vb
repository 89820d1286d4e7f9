Imports Microsoft.Win32
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Runtime
Imports System.Net
Imports Newtonsoft.Json


Public Class Form_mail
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' With On Error Resume Next, a failing registry write or rollover call does not stop the
        ' handler, so the form still closes and focus still returns to the CAD window.
        On Error Resume Next
        SetFocus(Application.MainWindow.Handle)
        ' The rollover choice is stored as "1" or "0" under ROLLOVER_ISS and applied at once by
        ' UKLJUCI_ROLLOVER or GASI_ROLLOVER, and Form_mail_Load reads the same value back.
        If CheckBox2.Checked = True Then
            ROLLOVER_ = "1"
            Registry.SetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ROLLOVER_ISS", ROLLOVER_)
            UKLJUCI_ROLLOVER()
        Else
            ROLLOVER_ = "0"
            Registry.SetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ROLLOVER_ISS", ROLLOVER_)
            GASI_ROLLOVER()
        End If

        ' Both branches save the e-mail text. Only the flag written to POMserver_ISS differs, and
        ' Load fills TextBox3 from the saved address only when that flag is "1".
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
        SetFocus(Application.MainWindow.Handle)
    End Sub

    Private Sub Form_mail_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Errors are skipped here too, so later steps test Err.Number to tell whether the license
        ' check and the web request succeeded.
        On Error Resume Next
        TextBox4.Text = GetDriveSerialNumber()
        ' A missing ROLLOVER_ISS value counts as "1", so rollover starts checked when nothing has
        ' been saved yet.
        If Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ROLLOVER_ISS", Nothing) Is Nothing Then
            ROLLOVER_ = "1"
        Else
            ROLLOVER_ = Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ROLLOVER_ISS", Nothing)
        End If
        If ROLLOVER_ = "1" Then
            CheckBox2.Checked = True
        Else
            CheckBox2.Checked = False
        End If

        ' When POMserver_ISS is missing, POM_SERVER_EMAIL is not read and keeps whatever value it
        ' already held.
        If Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
            POM_SERVER = 0
        Else
            POM_SERVER = Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing)
            POM_SERVER_EMAIL = Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
        End If
        If POM_SERVER = "1" Then
            CheckBox1.Checked = True
            TextBox3.Text = POM_SERVER_EMAIL
        End If
        ' Err is cleared before each step so that a later check sees only errors raised after this
        ' point.
        Err.Number = 0
        Dim WriteCADserbr As String = ISSdllv17.racunanje_bc1()
        Dim serbr As String = WriteCADserbr
        TextBox1.Text = serbr
        Err.Number = 0
        ' prol_verE keeps this sentinel unless LicencaHelper.RunWriter returns True and the temp
        ' file supplies other text. Any other value selects the Professional branch.
        Dim prol_verE As String = "KoRiSnIki"
        If LicencaHelper.RunWriter() = True Then
            prol_verE = LicencaHelper.ReadTempFileAndDelete()
        End If


        If prol_verE <> "KoRiSnIki" Then
            TextBox2.Enabled = True
            TextBox2.Text = prol_verE
            Label3.Text = "Trenutno koristite Professional verziju!"
            VIPkorisnik = "DA"

            brojac_puta = 0
            ' Empty material, maker and type settings get defaults only on this path and on the
            ' successful web check below.
            If Mat_kan = "" Then Mat_kan = "PP"
            If Pro_kan = "" Then Pro_kan = "Vargon"
            If Tip_kan = "" Then Tip_kan = "Netlacna"
        Else
            TextBox2.Enabled = False
            Err.Number = 0

            ' When POM_SERVER is 1 and prov_lic returns anything but "XXX" without error, the
            ' handler exits early and skips the web check.
            If POM_SERVER = 1 Then 'dokazivanje licence
                Dim VrsLic As String
                VrsLic = prov_lic()
                If Err.Number <> 0 Then
                    Err.Number = 0
                Else
                    If VrsLic = "XXX" Then
                    Else
                        VIPkorisnik = "DA"
                        Err.Number = 0
                        Label3.Text = "Trenutno koristite Online Premium verziju - PS!"

                        brojac_puta = 0
                        Exit Sub
                    End If
                End If
            End If
            Err.Number = 0
            Dim ver_user_http As HttpWebRequest
            ' The serial number from racunanje_bc1 names the requested file. Any error while
            ' creating the request or getting the response, such as a not-found reply, leaves
            ' Err.Number nonzero, and the user is marked "NE".
            Dim query As String = "http://www.licence-server.example/korisnik/" & serbr & ".txt"
            ver_user_http = DirectCast(WebRequest.Create(query), HttpWebRequest)
            Dim HttpWResp As HttpWebResponse = DirectCast(ver_user_http.GetResponse(), HttpWebResponse)
            If Err.Number = 0 Then
                VIPkorisnik = "DA"

                brojac_puta = 0

                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"

                Label3.Text = "Trenutno koristite Online Premium verziju!"
            Else
                VIPkorisnik = "NE"


                ' These assignments leave empty values empty, so no defaults are set on this path.
                If Mat_kan = "" Then Mat_kan = ""
                If Pro_kan = "" Then Pro_kan = ""
                If Tip_kan = "" Then Tip_kan = ""

                Label3.Text = "Trenutno koristite Online verziju!"
            End If
        End If
    End Sub

    Private Sub Form_mail_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim orig0 As Image = My.Resources.potvrdi
        Button1.Image = ResizeImageForButton(orig0, Button1, 30)
        Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Button1.TextImageRelation = TextImageRelation.ImageBeforeText

        Dim scr As Screen
        Dim PrikazStr As String = "0"
        ' If the ESSmonitor value is absent, PrikazStr stays "0", no screen device name matches
        ' it, and the form keeps its current position.
        If Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing) Is Nothing Then
        Else
            PrikazStr = Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing)
        End If
        For Each scr In Screen.AllScreens
            If scr.DeviceName.ToString = PrikazStr Then
                Me.StartPosition = FormStartPosition.Manual
                ' The division yields a Double, which is rounded when assigned to Integer. For
                ' example, a working width of 1920 and a form width of 500 give ss = 710.
                Dim sh As Integer = (scr.WorkingArea.Height / 2) - (Me.Height / 2)
                Dim ss As Integer = (scr.WorkingArea.Width / 2) - (Me.Width / 2)
                Me.Location = scr.WorkingArea.Location + New Point(ss, sh)
                Exit For
            End If
        Next
    End Sub
End Class
