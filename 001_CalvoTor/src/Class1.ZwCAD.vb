Imports System
Imports System.Net
Imports System.IO

Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports Newtonsoft.Json.Linq
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime

''' <summary>
''' Holds the command entry points for ZwCAD, registered through CommandMethod attributes. Every
''' command except ISScadregO opens with the same copied licence check, so any change to that check
''' has to be repeated in all eleven copies. The check's outcome lives in shared values
''' (brojac_puta, VIPkorisnik, POM_SERVER, POM_SERVER_EMAIL, Mat_kan, Pro_kan, Tip_kan) that outlast
''' a single command. Whichever command triggers a check therefore sets the state every other
''' command sees until the next recheck.
''' </summary>
Public Class Class1
    ''' <summary>
    ''' Runs the licence check when it is due, then enables or disables eight buttons on the shared
    ''' form frm according to VIPkorisnik. For "NE" it also applies the object limit, then probes
    ''' lejer and shows frm modally. brojac_puta is incremented only after the dialog closes, so an
    ''' early exit does not count toward the next recheck.
    ''' </summary>
    <CommandMethod("ISSobjektO")>
    Public Shared Sub CalvoTorBJEKTO()
        ' Resume Next stops any exception from leaving the sub. Each failure is found afterwards
        ' by reading Err.Number, which is why Err.Number is set to 0 before every call whose
        ' outcome is tested.
        On Error Resume Next
        SetFocus(Application.MainWindow.Handle)

        ' The check runs on the first command of the session (counter 0) or once the counter has
        ' reached 35. Trace: the check sets the counter to 1 and each completed command adds 1, so
        ' the first command ends at 2 and the 34th completed command ends at 35. The 35th command
        ' then rechecks.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            ' lic_opis starts as the sentinel "KoRiSnIki" and changes only when
            ' LicencaHelper.RunWriter returns True, in which case ReadTempFileAndDelete supplies
            ' the text that is compared below.
            Dim lic_opis As String = "KoRiSnIki"
            If LicencaHelper.RunWriter = True Then
                lic_opis = LicencaHelper.ReadTempFileAndDelete()
            End If

            ' Any text other than the sentinel sets VIPkorisnik to "DA". That skips the registry,
            ' prov_lic and every network request, and control falls through to prelaz.
            If lic_opis <> "KoRiSnIki" Then

                VIPkorisnik = "DA"
                Err.Number = 0
                ' The three defaults are applied only to empty values, so values that already hold
                ' something keep them across a recheck.
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"

            Else
                ' Registry.GetValue returns Nothing when the per-user key or the POMserver_ISS
                ' value is absent, and POM_SERVER is then 0. Otherwise the stored value is
                ' converted implicitly into POM_SERVER, and POMemail_ISS is read into
                ' POM_SERVER_EMAIL.
                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing)
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If

                Err.Number = 0
                ' Only a POM_SERVER of exactly 1 consults prov_lic. Any other value, including the
                ' 0 set for a missing registry value, goes straight to the online checks at
                ' veznema.
                If POM_SERVER = 1 Then
                    ' If prov_lic raises, its error is cleared and control jumps to veznema. A
                    ' result of "XXX" also jumps there. Any other result makes the user "DA" and
                    ' jumps to prelaz, so no network request is made.
                    Dim z_lic_POM As String = prov_lic()
                    If Err.Number <> 0 Then
                        Err.Number = 0
                        GoTo veznema
                    End If

                    If z_lic_POM = "XXX" Then
                        GoTo veznema
                    End If

                    VIPkorisnik = "DA"
                    If Mat_kan = "" Then Mat_kan = "PP"
                    If Pro_kan = "" Then Pro_kan = "Vargon"
                    If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Err.Number = 0
                    GoTo prelaz
                End If
veznema:
                ' Both requests are created before either is sent. The second one below only
                ' probes that the server can be reached, while request3's file existing on the
                ' server is treated as the signal that this build has been withdrawn.
                Dim request3 As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepadv15.txt")
                Dim response3 As HttpWebResponse = Nothing

                Dim request As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepad.txt")
                Dim response As HttpWebResponse = Nothing

                Err.Number = 0
                ' GetResponse throws a WebException both for connection failures and for HTTP
                ' error statuses such as 404. A nonzero Err.Number therefore means the probe file
                ' could not be fetched, and the no-connection warning is shown. The command ends
                ' without changing brojac_puta, so the next command tries the whole check again.
                response = request.GetResponse()
                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                ' The probe response is closed and its request aborted so that the connection is
                ' released before request3 is sent.
                response.Close()
                request.Abort()
                Err.Number = 0
                response3 = request3.GetResponse()

                ' This test is deliberately inverted: a successful fetch means the withdrawal file
                ' exists, so the command stops with the new-version warning. A failed fetch, such
                ' as a 404, is the normal case and lets the check continue.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                response3.Close()
                request3.Abort()

                ' Err.Number is cleared again after the cleanup calls so that nothing they raised
                ' is read as a failure of the per-user lookup below.
                Err.Number = 0

                ' The per-user lookup runs only while VIPkorisnik is still empty. Once a previous
                ' check has stored "DA" or "NE", a later recheck on this path keeps that value;
                ' only the sentinel and prov_lic paths can overwrite it.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    ' racunanje_bc1 supplies the identifier that names the per-user file. If it
                    ' raises, the command ends silently, with no message and no counter change.
                    Dim aid As String = ISSdllv17.racunanje_bc1
                    If Err.Number <> 0 Then
                        Exit Sub
                    End If
                    Dim aidd As String = aid

                    ' The per-user file is requested by the identifier, and only success or
                    ' failure matters. A successful fetch makes the user "DA" with defaults filled
                    ' in. Any failure, whether a 404 or a dropped connection, makes the user "NE".
                    Dim request2 As System.Net.HttpWebRequest = System.Net.WebRequest.Create("http://www.vendor.example/korisnik/" & aidd & ".txt")
                    Dim response2 As System.Net.HttpWebResponse = Nothing

                    response2 = request2.GetResponse()
                    If Err.Number = 0 Then
                        VIPkorisnik = "DA"
                        If Mat_kan = "" Then Mat_kan = "PP"
                        If Pro_kan = "" Then Pro_kan = "Vargon"
                        If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Else
                        VIPkorisnik = "NE"
                        If Mat_kan = "" Then Mat_kan = ""
                        If Pro_kan = "" Then Pro_kan = ""
                        If Tip_kan = "" Then Tip_kan = ""
                    End If
                    ' The per-user response is closed and its request aborted after VIPkorisnik is
                    ' decided. Err.Number is not tested after these calls.
                    response2.Close()
                    request2.Abort()
                End If
            End If

' Every path that survives the check reaches prelaz, including the sentinel path, which falls
' through the End If. Setting the counter to 1 starts a new cycle, so 34 more completed commands
' are needed before the next recheck.
prelaz:     brojac_puta = 1
        End If
        ' frm is a shared form instance, so buttons disabled here stay disabled across commands.
        ' The "DA" block below re-enables the same eight buttons when the state later turns to
        ' "DA".
        If VIPkorisnik = "NE" Then
            frm.Button17.Enabled = False
            frm.Button18.Enabled = False
            frm.Button19.Enabled = False
            frm.Button20.Enabled = False
            frm.Button30.Enabled = False
            frm.Button4.Enabled = False
            frm.Button5.Enabled = False
            frm.Button8.Enabled = False
            ' broj_objekta_ISS's result is compared with 50 as a Double. A count of 50 still
            ' passes, while 51 shows the free-version limit message and ends the command before
            ' the dialog.
            Dim ss As Double
            ss = broj_objekta_ISS()
            If ss > 50 Then
                MsgBox("U besplatnoj verziji moguće je koristiti samo 50 objekata, ukoliko želite koristiti potpunu aplikaciju potrebno je kupiti licencu!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                Err.Number = 0
                Exit Sub
            End If
        End If
        ' The same eight buttons that the "NE" block disables are enabled here. If VIPkorisnik is
        ' neither "DA" nor "NE", neither block runs and the buttons keep their last state.
        If VIPkorisnik = "DA" Then
            frm.Button17.Enabled = True
            frm.Button18.Enabled = True
            frm.Button19.Enabled = True
            frm.Button20.Enabled = True
            frm.Button30.Enabled = True
            frm.Button4.Enabled = True
            frm.Button5.Enabled = True
            frm.Button8.Enabled = True
        End If

        Err.Number = 0
        ' Any error raised by lejer is reported as an unsupported program version and ends the
        ' command before the dialog, without advancing the counter.
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If

        Err.Number = 0
        ' ShowModalDialog blocks until the user closes frm. Only then is the counter advanced and
        ' focus returned to the main window.
        Application.ShowModalDialog(frm)
        brojac_puta = brojac_puta + 1
        SetFocus(Application.MainWindow.Handle)
    End Sub
    ''' <summary>
    ''' Runs the same licence check, but refuses a "NE" user outright instead of applying the object
    ''' limit. After lejer succeeds, it switches to the ISS_SHEMA layer, draws with ISshema or
    ''' ISshema1 as a fallback, and then restores the layer that was current before.
    ''' </summary>
    <CommandMethod("ISSshemaO")>
    Public Shared Sub ISScadSHEMAO()
        On Error Resume Next
        SetFocus(Application.MainWindow.Handle)

        Dim document As Document = Application.DocumentManager.MdiActiveDocument
        Dim database As Database = document.Database

        ' Uses the same recheck rule as the other commands: either the first command of the
        ' session or a counter that has reached 35.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            ' The sentinel starts lic_opis; any other text returned by the helper grants "DA"
            ' without touching the registry or the network.
            Dim lic_opis As String = "KoRiSnIki"
            If LicencaHelper.RunWriter = True Then
                lic_opis = LicencaHelper.ReadTempFileAndDelete()
            End If

            If lic_opis <> "KoRiSnIki" Then

                VIPkorisnik = "DA"
                Err.Number = 0
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"

            Else
                ' A missing registry value gives POM_SERVER 0. A present one is stored with the
                ' matching e-mail value.
                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing)
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If

                Err.Number = 0
                If POM_SERVER = 1 Then
                    ' A prov_lic error or an "XXX" result sends control to the online checks, and
                    ' any other result grants "DA" and jumps to prelaz.
                    Dim z_lic_POM As String = prov_lic()
                    If Err.Number <> 0 Then
                        Err.Number = 0
                        GoTo veznema
                    End If

                    If z_lic_POM = "XXX" Then
                        GoTo veznema
                    End If

                    VIPkorisnik = "DA"
                    If Mat_kan = "" Then Mat_kan = "PP"
                    If Pro_kan = "" Then Pro_kan = "Vargon"
                    If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Err.Number = 0
                    GoTo prelaz
                End If
veznema:
                Dim request3 As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepadv15.txt")
                Dim response3 As HttpWebResponse = Nothing

                Dim request As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepad.txt")
                Dim response As HttpWebResponse = Nothing

                Err.Number = 0
                ' A fetch failure here, including an HTTP error status, is reported as no internet
                ' connection and ends the command before the layer is touched.
                response = request.GetResponse()
                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                response.Close()
                request.Abort()
                Err.Number = 0
                response3 = request3.GetResponse()

                ' Inverted test: only a successful fetch of the withdrawal file stops the command,
                ' and a failed fetch lets the check go on.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                response3.Close()
                request3.Abort()

                Err.Number = 0

                ' The lookup runs only while VIPkorisnik is empty, so an earlier "DA" or "NE" is
                ' kept on this path.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim aid As String = ISSdllv17.racunanje_bc1
                    If Err.Number <> 0 Then
                        Exit Sub
                    End If
                    Dim aidd As String = aid

                    Dim request2 As System.Net.HttpWebRequest = System.Net.WebRequest.Create("http://www.vendor.example/korisnik/" & aidd & ".txt")
                    Dim response2 As System.Net.HttpWebResponse = Nothing

                    ' Success on the per-user file gives "DA"; any failure gives "NE".
                    response2 = request2.GetResponse()
                    If Err.Number = 0 Then
                        VIPkorisnik = "DA"
                        If Mat_kan = "" Then Mat_kan = "PP"
                        If Pro_kan = "" Then Pro_kan = "Vargon"
                        If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Else
                        VIPkorisnik = "NE"
                        If Mat_kan = "" Then Mat_kan = ""
                        If Pro_kan = "" Then Pro_kan = ""
                        If Tip_kan = "" Then Tip_kan = ""
                    End If
                    response2.Close()
                    request2.Abort()
                End If
            End If

' Reached after every successful check path, and it resets the cycle so that the counter starts
' again from 1.
prelaz:     brojac_puta = 1
        End If

        ' "NE" users are stopped here with a message. There is no object-count allowance for this
        ' command, and the counter is not advanced.
        If VIPkorisnik = "NE" Then
            MsgBox("Naredba dostupna samo korisnicima ISS Professional i ISS Online Premium verzija!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Exit Sub
        End If

        Err.Number = 0

        lejer()

        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If
        ' strLejer is copied into GL_LEJER after lejer succeeds and before the layer switch, so
        ' the later postavi_lejer(GL_LEJER) can make that layer current again once drawing is
        ' done.
        GL_LEJER = strLejer

        ' The layer is created first, then checked with provjera_SP_lejera, and only then made
        ' current, so drawing always goes onto ISS_SHEMA.
        kreiraj_lejer("ISS_SHEMA", 6) 'boja = 6
        provjera_SP_lejera("ISS_SHEMA")
        postavi_lejer("ISS_SHEMA")

        Err.Number = 0
        ' ISshema is tried first. If it raises, the error is cleared and ISshema1 runs instead,
        ' and an error from ISshema1 is not tested because Resume Next continues past it.
        ISshema()
        If Err.Number <> 0 Then
            Err.Number = 0
            ISshema1()
        End If

        ' The counter is advanced whether or not the drawing calls raised, because no error test
        ' precedes it.
        brojac_puta = brojac_puta + 1

        ' The saved layer is restored on every path that reached the layer switch, and the earlier
        ' exits all return before the switch, so none of them needs a restore.
        postavi_lejer(GL_LEJER)

        SetFocus(Application.MainWindow.Handle)

    End Sub
    ''' <summary>
    ''' Runs the licence check and then adjusts the shared form frm_c according to VIPkorisnik. "DA"
    ''' enables RadioButton2 and shows three labels, while "NE" disables and hides them and applies
    ''' the 50-object limit. After lejer succeeds, it shows frm_c modally.
    ''' </summary>
    <CommandMethod("ISScijevO")>
    Public Shared Sub ISScadCIJEVO()
        On Error Resume Next
        SetFocus(Application.MainWindow.Handle)

        ' The licence check is due on the first command of the session or once the counter has
        ' reached 35; otherwise the stored VIPkorisnik is used unchanged.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            Dim lic_opis As String = "KoRiSnIki"
            If LicencaHelper.RunWriter = True Then
                lic_opis = LicencaHelper.ReadTempFileAndDelete()
            End If

            ' A non-sentinel helper result grants "DA" directly.
            If lic_opis <> "KoRiSnIki" Then

                VIPkorisnik = "DA"
                Err.Number = 0
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"

            Else
                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing)
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If

                Err.Number = 0
                ' prov_lic is consulted only when POM_SERVER is 1, and its failure or an "XXX"
                ' result falls back to the online checks.
                If POM_SERVER = 1 Then
                    Dim z_lic_POM As String = prov_lic()
                    If Err.Number <> 0 Then
                        Err.Number = 0
                        GoTo veznema
                    End If

                    If z_lic_POM = "XXX" Then
                        GoTo veznema
                    End If

                    VIPkorisnik = "DA"
                    If Mat_kan = "" Then Mat_kan = "PP"
                    If Pro_kan = "" Then Pro_kan = "Vargon"
                    If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Err.Number = 0
                    GoTo prelaz
                End If
veznema:
                Dim request3 As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepadv15.txt")
                Dim response3 As HttpWebResponse = Nothing

                Dim request As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepad.txt")
                Dim response As HttpWebResponse = Nothing

                Err.Number = 0
                ' A failure to fetch the probe file ends the command with the connection warning
                ' and leaves the counter unchanged.
                response = request.GetResponse()
                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                response.Close()
                request.Abort()
                Err.Number = 0
                response3 = request3.GetResponse()

                ' A successful fetch of the withdrawal file ends the command, so this check passes
                ' only when that request fails.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                response3.Close()
                request3.Abort()

                Err.Number = 0

                ' The per-user lookup is skipped once VIPkorisnik holds any value.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim aid As String = ISSdllv17.racunanje_bc1
                    If Err.Number <> 0 Then
                        Exit Sub
                    End If
                    Dim aidd As String = aid

                    Dim request2 As System.Net.HttpWebRequest = System.Net.WebRequest.Create("http://www.vendor.example/korisnik/" & aidd & ".txt")
                    Dim response2 As System.Net.HttpWebResponse = Nothing

                    ' The existence of the per-user file on the server decides between "DA" and
                    ' "NE".
                    response2 = request2.GetResponse()
                    If Err.Number = 0 Then
                        VIPkorisnik = "DA"
                        If Mat_kan = "" Then Mat_kan = "PP"
                        If Pro_kan = "" Then Pro_kan = "Vargon"
                        If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Else
                        VIPkorisnik = "NE"
                        If Mat_kan = "" Then Mat_kan = ""
                        If Pro_kan = "" Then Pro_kan = ""
                        If Tip_kan = "" Then Tip_kan = ""
                    End If
                    response2.Close()
                    request2.Abort()
                End If
            End If

' Resets the counter to 1 after a completed check, and it is raised again after the dialog.
prelaz:     brojac_puta = 1
        End If

        ' frm_c is a shared instance, so the "DA" and "NE" blocks set the same four controls in
        ' opposite ways. Each state fully overwrites what the previous state left behind.
        If VIPkorisnik = "DA" Then
            frm_c.RadioButton2.Enabled = True
            frm_c.Label1.Visible = True
            frm_c.Label2.Visible = True
            frm_c.Label3.Visible = True
        End If
        If VIPkorisnik = "NE" Then
            frm_c.RadioButton2.Enabled = False
            frm_c.Label1.Visible = False
            frm_c.Label2.Visible = False
            frm_c.Label3.Visible = False
            ' As in the other commands, a count of 51 or more stops "NE" users before the dialog;
            ' exactly 50 is still allowed.
            Dim ss As Double
            ss = broj_objekta_ISS()
            If ss > 50 Then
                MsgBox("U besplatnoj verziji moguće je koristiti samo 50 objekata, ukoliko želite koristiti potpunu aplikaciju potrebno je kupiti licencu!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                Err.Number = 0
                Exit Sub
            End If
        End If

        Err.Number = 0
        ' An error from lejer ends the command with the unsupported-version message before frm_c
        ' is shown.
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If

        Err.Number = 0
        ' The counter moves only after the modal frm_c is closed.
        Application.ShowModalDialog(frm_c)
        brojac_puta = brojac_puta + 1
        SetFocus(Application.MainWindow.Handle)
    End Sub
    ''' <summary>
    ''' Runs the licence check and the lejer probe, then calls grupa1. No VIPkorisnik test follows
    ''' the check, so "DA" and "NE" users reach grupa1 alike.
    ''' </summary>
    <CommandMethod("ISSodvodO")>
    Public Shared Sub CalvoTorDVODO()
        On Error Resume Next
        SetFocus(Application.MainWindow.Handle)

        ' The recheck is due on the first command or when the counter is at 35.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            Dim lic_opis As String = "KoRiSnIki"
            If LicencaHelper.RunWriter = True Then
                lic_opis = LicencaHelper.ReadTempFileAndDelete()
            End If

            ' The sentinel comparison decides whether the registry and network steps run at all.
            If lic_opis <> "KoRiSnIki" Then

                VIPkorisnik = "DA"
                Err.Number = 0
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"

            Else
                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing)
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If

                Err.Number = 0
                ' When POM_SERVER is 1 and prov_lic gives a usable result, the user becomes "DA"
                ' without any network request.
                If POM_SERVER = 1 Then
                    Dim z_lic_POM As String = prov_lic()
                    If Err.Number <> 0 Then
                        Err.Number = 0
                        GoTo veznema
                    End If

                    If z_lic_POM = "XXX" Then
                        GoTo veznema
                    End If

                    VIPkorisnik = "DA"
                    If Mat_kan = "" Then Mat_kan = "PP"
                    If Pro_kan = "" Then Pro_kan = "Vargon"
                    If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Err.Number = 0
                    GoTo prelaz
                End If
veznema:
                Dim request3 As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepadv15.txt")
                Dim response3 As HttpWebResponse = Nothing

                Dim request As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepad.txt")
                Dim response As HttpWebResponse = Nothing

                Err.Number = 0
                ' A failed probe fetch ends the command with the connection warning.
                response = request.GetResponse()
                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                response.Close()
                request.Abort()
                Err.Number = 0
                response3 = request3.GetResponse()

                ' Only a successful fetch of the withdrawal file stops the command.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                Err.Number = 0

                response3.Close()
                request3.Abort()

                Err.Number = 0

                ' The per-user file is looked up only while VIPkorisnik is empty, and its
                ' existence decides between "DA" and "NE".
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim aid As String = ISSdllv17.racunanje_bc1
                    If Err.Number <> 0 Then
                        Exit Sub
                    End If
                    Dim aidd As String = aid

                    Dim request2 As System.Net.HttpWebRequest = System.Net.WebRequest.Create("http://www.vendor.example/korisnik/" & aidd & ".txt")
                    Dim response2 As System.Net.HttpWebResponse = Nothing

                    response2 = request2.GetResponse()
                    If Err.Number = 0 Then
                        VIPkorisnik = "DA"
                        If Mat_kan = "" Then Mat_kan = "PP"
                        If Pro_kan = "" Then Pro_kan = "Vargon"
                        If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Else
                        VIPkorisnik = "NE"
                        If Mat_kan = "" Then Mat_kan = ""
                        If Pro_kan = "" Then Pro_kan = ""
                        If Tip_kan = "" Then Tip_kan = ""
                    End If
                    response2.Close()
                    request2.Abort()
                End If
            End If

' Resets the recheck cycle after any successful path.
prelaz:     brojac_puta = 1
        End If

        Err.Number = 0
        ' The lejer probe guards grupa1; if lejer raises, grupa1 is never called.
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If

        Err.Number = 0
        ' grupa1 is called with Err cleared but is not followed by an error test, so the counter
        ' advances even if it raised.
        grupa1()
        brojac_puta = brojac_puta + 1
        SetFocus(Application.MainWindow.Handle)
    End Sub
    ''' <summary>
    ''' Follows the same sequence as ISSodvodO: licence check, lejer probe, then grupa2. There is no
    ''' VIPkorisnik restriction afterwards.
    ''' </summary>
    <CommandMethod("ISSvgrupaO")>
    Public Shared Sub ISScadVGRUPAO()
        On Error Resume Next
        SetFocus(Application.MainWindow.Handle)

        ' The check is due on the first command or at a counter of 35.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            Dim lic_opis As String = "KoRiSnIki"
            If LicencaHelper.RunWriter = True Then
                lic_opis = LicencaHelper.ReadTempFileAndDelete()
            End If

            If lic_opis <> "KoRiSnIki" Then

                VIPkorisnik = "DA"
                Err.Number = 0
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"

            Else
                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing)
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If

                Err.Number = 0
                ' A POM_SERVER of 1 with an accepted prov_lic result grants "DA" and skips the
                ' network.
                If POM_SERVER = 1 Then
                    Dim z_lic_POM As String = prov_lic()
                    If Err.Number <> 0 Then
                        Err.Number = 0
                        GoTo veznema
                    End If

                    If z_lic_POM = "XXX" Then
                        GoTo veznema
                    End If

                    VIPkorisnik = "DA"
                    If Mat_kan = "" Then Mat_kan = "PP"
                    If Pro_kan = "" Then Pro_kan = "Vargon"
                    If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Err.Number = 0
                    GoTo prelaz
                End If
veznema:
                Dim request3 As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepadv15.txt")
                Dim response3 As HttpWebResponse = Nothing

                Dim request As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepad.txt")
                Dim response As HttpWebResponse = Nothing

                Err.Number = 0
                ' Failing to reach the probe file ends the command with the connection warning.
                response = request.GetResponse()
                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                response.Close()
                request.Abort()
                Err.Number = 0
                response3 = request3.GetResponse()

                ' Reaching the withdrawal file ends the command with the new-version warning.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                response3.Close()
                request3.Abort()

                Err.Number = 0

                ' An already decided VIPkorisnik is kept, and otherwise the per-user file decides
                ' it.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim aid As String = ISSdllv17.racunanje_bc1
                    If Err.Number <> 0 Then
                        Exit Sub
                    End If
                    Dim aidd As String = aid

                    Dim request2 As System.Net.HttpWebRequest = System.Net.WebRequest.Create("http://www.vendor.example/korisnik/" & aidd & ".txt")
                    Dim response2 As System.Net.HttpWebResponse = Nothing

                    response2 = request2.GetResponse()
                    If Err.Number = 0 Then
                        VIPkorisnik = "DA"
                        If Mat_kan = "" Then Mat_kan = "PP"
                        If Pro_kan = "" Then Pro_kan = "Vargon"
                        If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Else
                        VIPkorisnik = "NE"
                        If Mat_kan = "" Then Mat_kan = ""
                        If Pro_kan = "" Then Pro_kan = ""
                        If Tip_kan = "" Then Tip_kan = ""
                    End If
                    response2.Close()
                    request2.Abort()
                End If
            End If

prelaz:     brojac_puta = 1
        End If

        Err.Number = 0
        ' An error raised by lejer stops the command before grupa2.
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If
        Err.Number = 0
        ' grupa2's errors are not tested, so the counter advances in any case.
        grupa2()
        brojac_puta = brojac_puta + 1
        SetFocus(Application.MainWindow.Handle)
    End Sub
    ''' <summary>
    ''' Runs the licence check, then handles VIPkorisnik in two ways. "DA" enables three combo boxes
    ''' and three buttons on the shared frm_P, while any other value falls under the object limit.
    ''' After lejer succeeds, it calls text().
    ''' </summary>
    <CommandMethod("ISSpropertiesO")>
    Public Shared Sub ISScadPROPERTIESO()

        On Error Resume Next
        SetFocus(Application.MainWindow.Handle)

        ' The check is due on the first command or at a counter of 35.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0

            Dim lic_opis As String = "KoRiSnIki"
            If LicencaHelper.RunWriter = True Then
                lic_opis = LicencaHelper.ReadTempFileAndDelete()
            End If

            ' A non-sentinel helper result grants "DA" and skips the registry and network steps.
            If lic_opis <> "KoRiSnIki" Then

                VIPkorisnik = "DA"
                Err.Number = 0
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"

            Else
                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing)
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If

                Err.Number = 0
                ' prov_lic is consulted only for POM_SERVER 1, and an error or an "XXX" result
                ' sends control to the online checks.
                If POM_SERVER = 1 Then
                    Dim z_lic_POM As String = prov_lic()
                    If Err.Number <> 0 Then
                        Err.Number = 0
                        GoTo veznema
                    End If

                    If z_lic_POM = "XXX" Then
                        GoTo veznema
                    End If

                    VIPkorisnik = "DA"
                    If Mat_kan = "" Then Mat_kan = "PP"
                    If Pro_kan = "" Then Pro_kan = "Vargon"
                    If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Err.Number = 0
                    GoTo prelaz
                End If
veznema:
                Dim request3 As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepadv15.txt")
                Dim response3 As HttpWebResponse = Nothing

                Dim request As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepad.txt")
                Dim response As HttpWebResponse = Nothing

                Err.Number = 0
                ' A failed probe fetch ends the command with the connection warning.
                response = request.GetResponse()
                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                response.Close()
                request.Abort()
                Err.Number = 0
                response3 = request3.GetResponse()

                ' A successful fetch of the withdrawal file ends the command.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                response3.Close()
                request3.Abort()

                Err.Number = 0

                ' The per-user lookup only fills an empty VIPkorisnik.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim aid As String = ISSdllv17.racunanje_bc1
                    If Err.Number <> 0 Then
                        Exit Sub
                    End If
                    Dim aidd As String = aid

                    Dim request2 As System.Net.HttpWebRequest = System.Net.WebRequest.Create("http://www.vendor.example/korisnik/" & aidd & ".txt")
                    Dim response2 As System.Net.HttpWebResponse = Nothing

                    response2 = request2.GetResponse()
                    If Err.Number = 0 Then
                        VIPkorisnik = "DA"
                        If Mat_kan = "" Then Mat_kan = "PP"
                        If Pro_kan = "" Then Pro_kan = "Vargon"
                        If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Else
                        VIPkorisnik = "NE"
                        If Mat_kan = "" Then Mat_kan = ""
                        If Pro_kan = "" Then Pro_kan = ""
                        If Tip_kan = "" Then Tip_kan = ""
                    End If
                    response2.Close()
                    request2.Abort()
                End If
            End If

prelaz:     brojac_puta = 1
        End If

        Err.Number = 0
        ' Only "DA" touches the frm_P controls. The Else branch covers every other value,
        ' including an empty one, and applies the 50-object limit without changing those controls.
        If VIPkorisnik = "DA" Then
            frm_P.ComboBox1.Enabled = True
            frm_P.ComboBox2.Enabled = True
            frm_P.ComboBox3.Enabled = True
            frm_P.Button4.Enabled = True
            frm_P.Button5.Enabled = True
            frm_P.Button6.Enabled = True
        Else
            Dim ss As Double
            ss = broj_objekta_ISS()
            If ss > 50 Then
                MsgBox("U besplatnoj verziji moguće je koristiti samo 50 objekata, ukoliko želite koristiti potpunu aplikaciju potrebno je kupiti licencu!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                Err.Number = 0
                Exit Sub
            End If
        End If
        Err.Number = 0
        ' An error raised by lejer aborts the command before text() runs.
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If

        ' text() is called with no error test after it, so Resume Next carries on to the counter
        ' increment even if it raised.
        text()

        brojac_puta = brojac_puta + 1
        SetFocus(Application.MainWindow.Handle)
    End Sub
    ''' <summary>
    ''' Runs the licence check and refuses "NE" users with a message. For others it probes lejer,
    ''' then shows a new Form9 modally.
    ''' </summary>
    <CommandMethod("ISSMaterijalO")>
    Public Shared Sub ISScadMATERIJALO()
        On Error Resume Next
        SetFocus(Application.MainWindow.Handle)

        ' The check is due on the first command or when the counter has reached 35.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            Dim lic_opis As String = "KoRiSnIki"
            If LicencaHelper.RunWriter = True Then
                lic_opis = LicencaHelper.ReadTempFileAndDelete()
            End If

            ' A non-sentinel helper result grants "DA" at once.
            If lic_opis <> "KoRiSnIki" Then

                VIPkorisnik = "DA"
                Err.Number = 0
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"

            Else
                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing)
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If

                Err.Number = 0
                ' A POM_SERVER of 1 lets an accepted prov_lic result grant "DA" without network
                ' access.
                If POM_SERVER = 1 Then
                    Dim z_lic_POM As String = prov_lic()
                    If Err.Number <> 0 Then
                        Err.Number = 0
                        GoTo veznema
                    End If

                    If z_lic_POM = "XXX" Then
                        GoTo veznema
                    End If

                    VIPkorisnik = "DA"
                    If Mat_kan = "" Then Mat_kan = "PP"
                    If Pro_kan = "" Then Pro_kan = "Vargon"
                    If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Err.Number = 0
                    GoTo prelaz
                End If
veznema:
                Dim request3 As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepadv15.txt")
                Dim response3 As HttpWebResponse = Nothing

                Dim request As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepad.txt")
                Dim response As HttpWebResponse = Nothing

                Err.Number = 0
                ' A failed probe fetch ends the command with the connection warning.
                response = request.GetResponse()
                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                response.Close()
                request.Abort()
                Err.Number = 0
                response3 = request3.GetResponse()

                ' A successful fetch of the withdrawal file ends the command.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                Err.Number = 0

                response3.Close()
                request3.Abort()

                Err.Number = 0

                ' The per-user file decides VIPkorisnik only while it is still empty.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim aid As String = ISSdllv17.racunanje_bc1
                    If Err.Number <> 0 Then
                        Exit Sub
                    End If
                    Dim aidd As String = aid

                    Dim request2 As System.Net.HttpWebRequest = System.Net.WebRequest.Create("http://www.vendor.example/korisnik/" & aidd & ".txt")
                    Dim response2 As System.Net.HttpWebResponse = Nothing

                    response2 = request2.GetResponse()
                    If Err.Number = 0 Then
                        VIPkorisnik = "DA"
                        If Mat_kan = "" Then Mat_kan = "PP"
                        If Pro_kan = "" Then Pro_kan = "Vargon"
                        If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Else
                        VIPkorisnik = "NE"
                        If Mat_kan = "" Then Mat_kan = ""
                        If Pro_kan = "" Then Pro_kan = ""
                        If Tip_kan = "" Then Tip_kan = ""
                    End If

                    response2.Close()
                    request2.Abort()
                End If
            End If

prelaz:     brojac_puta = 1
        End If

        ' "NE" users are stopped with a message, with no object-count allowance, and the counter
        ' is not advanced.
        If VIPkorisnik = "NE" Then
            MsgBox("Naredba dostupna samo korisnicima ISS Professional i ISS Online Premium verzija!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Exit Sub
        End If

        Err.Number = 0
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If

        Err.Number = 0

        ' A new Form9 is created on each call, so nothing set on it carries over from earlier
        ' runs, unlike the shared frm, frm_c and frm_P.
        Dim myform As New Form9
        Application.ShowModalDialog(myform)
        brojac_puta = brojac_puta + 1
        SetFocus(Application.MainWindow.Handle)
    End Sub
    ''' <summary>
    ''' Runs the licence check and the lejer probe, then calls brojac. There is no VIPkorisnik
    ''' restriction after the check.
    ''' </summary>
    <CommandMethod("ISSBrojacO")>
    Public Shared Sub ISScadBROJACO()
        On Error Resume Next
        SetFocus(Application.MainWindow.Handle)

        ' The check is due on the first command or once the counter reaches 35.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            Dim lic_opis As String = "KoRiSnIki"
            If LicencaHelper.RunWriter = True Then
                lic_opis = LicencaHelper.ReadTempFileAndDelete()
            End If

            If lic_opis <> "KoRiSnIki" Then

                VIPkorisnik = "DA"
                Err.Number = 0
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"

            Else
                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing)
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If

                Err.Number = 0
                ' When POM_SERVER is 1, an accepted prov_lic result grants "DA" and jumps past the
                ' network checks.
                If POM_SERVER = 1 Then
                    Dim z_lic_POM As String = prov_lic()
                    If Err.Number <> 0 Then
                        Err.Number = 0
                        GoTo veznema
                    End If

                    If z_lic_POM = "XXX" Then
                        GoTo veznema
                    End If

                    VIPkorisnik = "DA"
                    If Mat_kan = "" Then Mat_kan = "PP"
                    If Pro_kan = "" Then Pro_kan = "Vargon"
                    If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Err.Number = 0
                    GoTo prelaz
                End If
veznema:
                Dim request3 As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepadv15.txt")
                Dim response3 As HttpWebResponse = Nothing

                Dim request As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepad.txt")
                Dim response As HttpWebResponse = Nothing

                Err.Number = 0
                ' An unreachable probe file ends the command with the connection warning.
                response = request.GetResponse()
                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                response.Close()
                request.Abort()
                Err.Number = 0
                response3 = request3.GetResponse()

                ' Only a successful fetch of the withdrawal file stops the command here.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                Err.Number = 0

                response3.Close()
                request3.Abort()

                Err.Number = 0

                ' An earlier "DA" or "NE" is kept, and an empty value is decided by the per-user
                ' file.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim aid As String = ISSdllv17.racunanje_bc1
                    If Err.Number <> 0 Then
                        Exit Sub
                    End If
                    Dim aidd As String = aid

                    Dim request2 As System.Net.HttpWebRequest = System.Net.WebRequest.Create("http://www.vendor.example/korisnik/" & aidd & ".txt")
                    Dim response2 As System.Net.HttpWebResponse = Nothing

                    response2 = request2.GetResponse()
                    If Err.Number = 0 Then
                        VIPkorisnik = "DA"
                        If Mat_kan = "" Then Mat_kan = "PP"
                        If Pro_kan = "" Then Pro_kan = "Vargon"
                        If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Else
                        VIPkorisnik = "NE"
                        If Mat_kan = "" Then Mat_kan = ""
                        If Pro_kan = "" Then Pro_kan = ""
                        If Tip_kan = "" Then Tip_kan = ""
                    End If
                    response2.Close()
                    request2.Abort()
                End If
            End If

prelaz:     brojac_puta = 1
        End If

        Err.Number = 0
        ' An error raised by lejer stops the command before brojac runs.
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If

        Err.Number = 0
        ' brojac is not followed by an error test, so the counter advances even if it raised.
        brojac()
        brojac_puta = brojac_puta + 1
        SetFocus(Application.MainWindow.Handle)
    End Sub
    ''' <summary>
    ''' Follows the same sequence as ISScadBROJACO, but calls brojac_san after the licence check and
    ''' the lejer probe.
    ''' </summary>
    <CommandMethod("ISSBrojacsanO")>
    Public Shared Sub ISScadBROJACSANO()
        On Error Resume Next
        SetFocus(Application.MainWindow.Handle)

        ' The check is due on the first command or at a counter of 35.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            Dim lic_opis As String = "KoRiSnIki"
            If LicencaHelper.RunWriter = True Then
                lic_opis = LicencaHelper.ReadTempFileAndDelete()
            End If

            If lic_opis <> "KoRiSnIki" Then

                VIPkorisnik = "DA"
                Err.Number = 0
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"

            Else
                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing)
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If

                Err.Number = 0
                ' A POM_SERVER of 1 with an accepted prov_lic result grants "DA".
                If POM_SERVER = 1 Then
                    Dim z_lic_POM As String = prov_lic()
                    If Err.Number <> 0 Then
                        Err.Number = 0
                        GoTo veznema
                    End If

                    If z_lic_POM = "XXX" Then
                        GoTo veznema
                    End If

                    VIPkorisnik = "DA"
                    If Mat_kan = "" Then Mat_kan = "PP"
                    If Pro_kan = "" Then Pro_kan = "Vargon"
                    If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Err.Number = 0
                    GoTo prelaz
                End If
veznema:
                Dim request3 As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepadv15.txt")
                Dim response3 As HttpWebResponse = Nothing

                Dim request As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepad.txt")
                Dim response As HttpWebResponse = Nothing

                Err.Number = 0
                ' A failed probe fetch ends the command with the connection warning.
                response = request.GetResponse()
                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                response.Close()
                request.Abort()
                Err.Number = 0
                response3 = request3.GetResponse()

                ' A successful fetch of the withdrawal file ends the command.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                response3.Close()
                request3.Abort()

                Err.Number = 0

                ' The per-user file decides VIPkorisnik only when it is empty.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim aid As String = ISSdllv17.racunanje_bc1
                    If Err.Number <> 0 Then
                        Exit Sub
                    End If
                    Dim aidd As String = aid

                    Dim request2 As System.Net.HttpWebRequest = System.Net.WebRequest.Create("http://www.vendor.example/korisnik/" & aidd & ".txt")
                    Dim response2 As System.Net.HttpWebResponse = Nothing

                    response2 = request2.GetResponse()
                    If Err.Number = 0 Then
                        VIPkorisnik = "DA"
                        If Mat_kan = "" Then Mat_kan = "PP"
                        If Pro_kan = "" Then Pro_kan = "Vargon"
                        If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Else
                        VIPkorisnik = "NE"
                        If Mat_kan = "" Then Mat_kan = ""
                        If Pro_kan = "" Then Pro_kan = ""
                        If Tip_kan = "" Then Tip_kan = ""
                    End If
                    response2.Close()
                    request2.Abort()
                End If
            End If
prelaz:     brojac_puta = 1
        End If

        Err.Number = 0
        ' An error raised by lejer stops the command before brojac_san runs.
        lejer()

        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If

        Err.Number = 0
        ' The counter advances after brojac_san whether or not it raised.
        brojac_san()
        brojac_puta = brojac_puta + 1
        SetFocus(Application.MainWindow.Handle)
    End Sub
    ''' <summary>
    ''' Runs the licence check and the lejer probe, then calls odabir. There is no VIPkorisnik
    ''' restriction afterwards.
    ''' </summary>
    <CommandMethod("ISSodabirO")>
    Public Shared Sub CalvoTorDABIRO()
        On Error Resume Next
        SetFocus(Application.MainWindow.Handle)
        ' The check is due on the first command or once the counter reaches 35.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            Dim lic_opis As String = "KoRiSnIki"
            If LicencaHelper.RunWriter = True Then
                lic_opis = LicencaHelper.ReadTempFileAndDelete()
            End If

            If lic_opis <> "KoRiSnIki" Then

                VIPkorisnik = "DA"
                Err.Number = 0
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"

            Else
                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing)
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If

                Err.Number = 0
                ' A POM_SERVER of 1 with an accepted prov_lic result grants "DA" without network
                ' access.
                If POM_SERVER = 1 Then
                    Dim z_lic_POM As String = prov_lic()
                    If Err.Number <> 0 Then
                        Err.Number = 0
                        GoTo veznema
                    End If

                    If z_lic_POM = "XXX" Then
                        GoTo veznema
                    End If

                    VIPkorisnik = "DA"
                    If Mat_kan = "" Then Mat_kan = "PP"
                    If Pro_kan = "" Then Pro_kan = "Vargon"
                    If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Err.Number = 0
                    GoTo prelaz
                End If
veznema:
                Dim request3 As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepadv15.txt")
                Dim response3 As HttpWebResponse = Nothing

                Dim request As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepad.txt")
                Dim response As HttpWebResponse = Nothing

                Err.Number = 0
                ' A failed probe fetch ends the command with the connection warning.
                response = request.GetResponse()
                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                response.Close()
                request.Abort()
                Err.Number = 0
                response3 = request3.GetResponse()

                ' A successful fetch of the withdrawal file ends the command.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                response3.Close()
                request3.Abort()

                Err.Number = 0

                Err.Number = 0

                ' The per-user lookup fills VIPkorisnik only when it is empty.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim aid As String = ISSdllv17.racunanje_bc1
                    If Err.Number <> 0 Then
                        Exit Sub
                    End If
                    Dim aidd As String = aid

                    Dim request2 As System.Net.HttpWebRequest = System.Net.WebRequest.Create("http://www.vendor.example/korisnik/" & aidd & ".txt")
                    Dim response2 As System.Net.HttpWebResponse = Nothing

                    response2 = request2.GetResponse()
                    If Err.Number = 0 Then
                        VIPkorisnik = "DA"
                        If Mat_kan = "" Then Mat_kan = "PP"
                        If Pro_kan = "" Then Pro_kan = "Vargon"
                        If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Else
                        VIPkorisnik = "NE"
                        If Mat_kan = "" Then Mat_kan = ""
                        If Pro_kan = "" Then Pro_kan = ""
                        If Tip_kan = "" Then Tip_kan = ""
                    End If
                    response2.Close()
                    request2.Abort()
                End If
            End If

prelaz:     brojac_puta = 1
        End If

        Err.Number = 0
        ' An error raised by lejer stops the command before odabir runs.
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If

        Err.Number = 0
        ' odabir's errors are not tested, so the counter advances regardless.
        odabir()
        brojac_puta = brojac_puta + 1
        SetFocus(Application.MainWindow.Handle)
    End Sub
    ''' <summary>
    ''' Runs the licence check and the lejer probe, then calls linija. There is no VIPkorisnik
    ''' restriction afterwards.
    ''' </summary>
    <CommandMethod("ISSlinijaO")>
    Public Shared Sub ISScadlinijaO()
        On Error Resume Next
        SetFocus(Application.MainWindow.Handle)

        ' The check is due on the first command or once the counter reaches 35.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            Dim lic_opis As String = "KoRiSnIki"
            If LicencaHelper.RunWriter = True Then
                lic_opis = LicencaHelper.ReadTempFileAndDelete()
            End If

            If lic_opis <> "KoRiSnIki" Then

                VIPkorisnik = "DA"
                Err.Number = 0
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"

            Else
                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing)
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If

                Err.Number = 0
                ' A POM_SERVER of 1 with an accepted prov_lic result grants "DA".
                If POM_SERVER = 1 Then
                    Dim z_lic_POM As String = prov_lic()
                    If Err.Number <> 0 Then
                        Err.Number = 0
                        GoTo veznema
                    End If

                    If z_lic_POM = "XXX" Then
                        GoTo veznema
                    End If

                    VIPkorisnik = "DA"
                    If Mat_kan = "" Then Mat_kan = "PP"
                    If Pro_kan = "" Then Pro_kan = "Vargon"
                    If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Err.Number = 0
                    GoTo prelaz
                End If
veznema:
                Dim request3 As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepadv15.txt")
                Dim response3 As HttpWebResponse = Nothing

                Dim request As HttpWebRequest = WebRequest.Create("http://www.vendor.example/notepad.txt")
                Dim response As HttpWebResponse = Nothing

                Err.Number = 0
                ' A failed probe fetch ends the command with the connection warning.
                response = request.GetResponse()
                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                response.Close()
                request.Abort()
                Err.Number = 0
                response3 = request3.GetResponse()

                ' A successful fetch of the withdrawal file ends the command.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                response3.Close()
                request3.Abort()

                Err.Number = 0

                ' The per-user file decides VIPkorisnik only while it is empty.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim aid As String = ISSdllv17.racunanje_bc1
                    If Err.Number <> 0 Then
                        Exit Sub
                    End If
                    Dim aidd As String = aid

                    Dim request2 As System.Net.HttpWebRequest = System.Net.WebRequest.Create("http://www.vendor.example/korisnik/" & aidd & ".txt")
                    Dim response2 As System.Net.HttpWebResponse = Nothing

                    response2 = request2.GetResponse()
                    If Err.Number = 0 Then
                        VIPkorisnik = "DA"
                        If Mat_kan = "" Then Mat_kan = "PP"
                        If Pro_kan = "" Then Pro_kan = "Vargon"
                        If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Else
                        VIPkorisnik = "NE"
                        If Mat_kan = "" Then Mat_kan = ""
                        If Pro_kan = "" Then Pro_kan = ""
                        If Tip_kan = "" Then Tip_kan = ""
                    End If
                    response2.Close()
                    request2.Abort()
                End If
            End If

prelaz:     brojac_puta = 1
        End If

        Err.Number = 0
        ' An error raised by lejer stops the command before linija runs.
        lejer()

        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If

        Err.Number = 0
        ' The counter advances after linija whether or not it raised.
        linija()
        brojac_puta = brojac_puta + 1
        SetFocus(Application.MainWindow.Handle)
    End Sub
    ''' <summary>
    ''' Skips the licence check entirely and leaves brojac_puta untouched, so it can run in any
    ''' licence state and never brings the next recheck closer. It shows a new Form_mail modally and
    ''' then returns focus to the main window.
    ''' </summary>
    <CommandMethod("ISSregO")>
    Public Shared Sub ISScadregO()
        On Error Resume Next
        SetFocus(Application.MainWindow.Handle)


        Err.Number = 0
        Dim myform As New Form_mail
        Application.ShowModalDialog(myform)
        SetFocus(Application.MainWindow.Handle)

    End Sub

End Class
