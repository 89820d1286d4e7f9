Imports System.Net

''' <summary>
''' Class1 holds only shared AutoCAD command handlers and keeps no instance state. The state the
''' checked commands read and write lives outside this class: the run counter brojac_puta, the
''' status VIPkorisnik, the defaults Mat_kan, Pro_kan and Tip_kan, and the forms frm, frm_c and
''' frm_P.
''' </summary>
Public Class Class1
    ''' <summary>
    ''' Command ISSPROLL switches on the rollover behaviour when the user setting in the registry
    ''' allows it.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("ISSPROLL")>
    Public Shared Sub ISScadISSPROLL()
        ' With On Error Resume Next a failing statement is skipped and execution continues, so a
        ' missing registry key or a failing host call never aborts the command.
        On Error Resume Next
        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)
        ' A missing ROLLOVER_ISS value counts as enabled. The default becomes "1", so a user who
        ' never stored the setting gets rollover.
        If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ROLLOVER_ISS", Nothing) Is Nothing Then
            ROLLOVER_ = "1"
        Else
            ' The stored value is used as read. Only the exact string "1" enables rollover below,
            ' so any other stored value leaves it off.
            ROLLOVER_ = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ROLLOVER_ISS", Nothing)
        End If

        If ROLLOVER_ = "1" Then
            ' Applies rollover to the drawing that is current right now, because the handler added
            ' next fires only on later document switches.
            UKLJUCI_ROLLOVER()
            ' The lambda reruns UKLJUCI_ROLLOVER each time another drawing becomes current. No
            ' code here removes the handler, and each run of ISSPROLL adds another one, so running
            ' the command twice makes the routine run twice per switch.
            AddHandler Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.DocumentBecameCurrent, (Sub(o, e) UKLJUCI_ROLLOVER())
        End If

    End Sub
    ''' <summary>
    ''' Command ISS_O_ISSobjekti runs the licence check, then opens the shared objects dialog frm
    ''' with its licensed-only buttons switched on or off.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("ISS_O_ISSobjekti")>
    Public Shared Sub CalvoTorBJEKTO()
        ' The whole command relies on Err.Number tests after risky calls instead of exceptions.
        ' Err keeps the last error until it is cleared, so Err.Number is set to 0 before each call
        ' whose outcome is tested.
        On Error Resume Next
        ' The licence check runs only on the first checked command of the session (brojac_puta =
        ' 0) or once the counter reaches 35. A completed check sets the counter to 1, and the
        ' finished run adds 1, giving 2. Each later finished run adds 1 more, so runs that see 2
        ' through 34 (33 runs) skip the check, and the run that sees 35 checks again. Runs that
        ' exit early add nothing.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            ' "KoRiSnIki" is a sentinel. It survives only if RunWriter returns False or the text
            ' read back equals it, and in both cases the online path below is taken.
            Dim test As String = "KoRiSnIki"
            If LicencaHelper.RunWriter() Then
                ' The temp file is read only after RunWriter reports success. Whatever text
                ' differs from the sentinel selects offline activation.
                test = LicencaHelper.ReadTempFileAndDelete()
            End If
            If test <> "KoRiSnIki" Then 'Offline aktivacija

                ' Offline activation marks the user as licensed. Each of the three shared defaults
                ' is filled only while it is still empty, so a value already chosen is kept.
                VIPkorisnik = "DA"
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"


            ' Clears any error the helper calls may have left behind, so it cannot be mistaken for
            ' a failure of a later step.
            Err.Number = 0
            Else 'online aktivacija

                ' When POMserver_ISS is missing, POM_SERVER is 0 and the prov_lic step below is
                ' skipped.
                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    ' If CInt cannot convert the stored value, the error is skipped and the
                    ' assignment does not happen. POM_SERVER then keeps whatever it held from an
                    ' earlier run. POMemail_ISS is still read on the next line.
                    POM_SERVER = CInt(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing))
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If
                ' This reset is needed: without it, a failed CInt above would leave Err.Number
                ' set, and the test after prov_lic would treat a good reply as a failure.
                Err.Number = 0
                If POM_SERVER = 1 Then 'Server za autorizaciju korisnika 
                    ' prov_lic is consulted only when POM_SERVER is exactly 1; any other number
                    ' goes straight to the web checks.
                    Dim test6 As String = prov_lic() '----------------------------------------- Provjera statusa licence 
                    ' A failing prov_lic call is handled like a negative reply. The error is
                    ' cleared and control falls through to the web checks below.
                    If Err.Number <> 0 Then
                        Err.Number = 0
                    Else
                        ' Any reply other than "XXX" grants the licence. "XXX" falls through to
                        ' the web checks, the same as a failure.
                        If test6 <> "XXX" Then
                            VIPkorisnik = "DA"
                            If Mat_kan = "" Then Mat_kan = "PP"
                            If Pro_kan = "" Then Pro_kan = "Vargon"
                            If Tip_kan = "" Then Tip_kan = "Netlacna"

                            Err.Number = 0
                            ' Jumps past every web request straight to the counter reset, so a
                            ' user approved this way needs no internet connection.
                            GoTo nastavak23
                        End If
                    End If
                End If
                ' The notepadv15.txt request is only created here. It is sent after the
                ' connectivity probe below succeeds.
                Dim myHttpWebRequest1 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepadv15.txt")
                Dim myHttpWebResponse1 As HttpWebResponse = Nothing

                ' The notepad.txt request is a connectivity probe. Only whether GetResponse
                ' succeeds matters; its content is never read.
                Dim myHttpWebRequest As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepad.txt")
                Dim myHttpWebResponse As HttpWebResponse = Nothing
                ' Cleared right before the call, so the test that follows reflects this request
                ' alone.
                Err.Number = 0
                myHttpWebResponse = myHttpWebRequest.GetResponse

                ' A failed probe ends the command with a warning and leaves brojac_puta at 0 or at
                ' 35 or more. The next checked command therefore repeats the full check.
                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                ' Closing the response releases its connection, and Abort on the next line
                ' finishes the request object.
                myHttpWebResponse.Close()

                myHttpWebRequest.Abort()
                Err.Number = 0
                ' The sense is inverted here. A successful fetch of notepadv15.txt means this
                ' build has been withdrawn, so the file's presence on the server acts as a remote
                ' switch. Failing to fetch it (an error) lets the check continue.
                myHttpWebResponse1 = myHttpWebRequest1.GetResponse


                If Err.Number = 0 Then
                    ' This exit also leaves the counter untouched, so every checked command shows
                    ' this message for as long as the file can be fetched.
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                ' On the path that reaches this point GetResponse failed, so myHttpWebResponse1 is
                ' Nothing. The error from Close is skipped, and Err is cleared two lines below.
                myHttpWebResponse1.Close()
                myHttpWebRequest1.Abort()
                Err.Number = 0
                ' The per-user web check runs only while the status is still unset. Once
                ' VIPkorisnik is "DA" or "NE", a later recheck keeps it, and only the offline and
                ' prov_lic paths can change it, always to "DA".
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    ' racunanje_bc1 supplies the value that names the user's file on the server.
                    ' If it fails, the command stops with no message and with the counter
                    ' unchanged, so the next command tries again.
                    Dim bc1 As String = ISSdllv17.racunanje_bc1()
                    Dim bc = bc1
                    If Err.Number <> 0 Then

                        Exit Sub
                    End If
                    ' The request path is built from bc. The licence depends only on whether that
                    ' file can be fetched; its content is never read.
                    Dim myHttpWebRequest2 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/korisnik/" & bc & ".txt")
                    Dim myHttpWebResponse2 As HttpWebResponse = Nothing

                    ' This call is not preceded by its own reset. It relies on Err.Number having
                    ' been tested as zero after racunanje_bc1 just above.
                    myHttpWebResponse2 = myHttpWebRequest2.GetResponse
                    ' A successful fetch grants the licence with the same defaults as the offline
                    ' path.
                    If Err.Number = 0 Then
                        VIPkorisnik = "DA"
                        If Mat_kan = "" Then Mat_kan = "PP"
                        If Pro_kan = "" Then Pro_kan = "Vargon"
                        If Tip_kan = "" Then Tip_kan = "Netlacna"
                    Else
                        ' Any error gives the unlicensed status, whether the file is missing or
                        ' the connection dropped after the probe. The three lines below leave the
                        ' defaults as they are.
                        VIPkorisnik = "NE"
                        If Mat_kan = "" Then Mat_kan = ""
                        If Pro_kan = "" Then Pro_kan = ""
                        If Tip_kan = "" Then Tip_kan = ""
                    End If

                    ' When the fetch failed, the response is Nothing, and the error from Close is
                    ' skipped like the others.
                    myHttpWebResponse2.Close()

                    myHttpWebRequest2.Abort()
                End If
            End If


' Target of the jump from the prov_lic path. Every completed check ends here, whether offline,
' prov_lic or web.
nastavak23:
            ' Setting 1 restarts the interval. The increment at the end of the run makes it 2, and
            ' the check returns when a run sees 35.
            brojac_puta = 1

        End If

        ' frm is a shared form reused between runs, so its buttons keep the state from the
        ' previous run. Each status therefore sets them explicitly. A status other than "DA" or
        ' "NE" runs neither block and leaves them unchanged.
        If VIPkorisnik = "NE" Then
            frm.Button17.Enabled = False
            frm.Button18.Enabled = False
            frm.Button19.Enabled = False
            frm.Button20.Enabled = False
            frm.Button30.Enabled = False
            frm.Button4.Enabled = False
            frm.Button5.Enabled = False
            frm.Button8.Enabled = False

            ' The value returned by broj_objekta_ISS is compared with the free-version cap only
            ' for unlicensed users.
            Dim provjera As Double = broj_objekta_ISS()
            ' The cap is strict. A count of 50 still opens the dialog, while 51 stops it with the
            ' free-version message. That exit does not advance brojac_puta, and the buttons stay
            ' disabled.
            If provjera > 50 Then
                MsgBox("U besplatnoj verziji moguće je koristiti samo 50 objekata, ukoliko želite koristiti potpunu aplikaciju potrebno je kupiti licencu!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                Err.Number = 0
                Exit Sub
            End If
        End If
        ' A licensed status re-enables the same eight buttons that the unlicensed branch disables,
        ' so switching status between runs restores them.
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
        ' Clears any error left from the licence section, so the test after lejer reflects lejer
        ' alone.
        Err.Number = 0


        ' Any error raised inside lejer is reported as an unsupported host version and ends the
        ' command before the dialog opens.
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If
        Err.Number = 0
        ' The dialog is modal, so the counter line below runs only after the user closes frm.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        ' Counts this finished run toward the recheck at 35. Runs that exit earlier are not
        ' counted.
        brojac_puta = brojac_puta + 1
    End Sub
    ''' <summary>
    ''' Command ISS_O_PROVODNICI runs the same licence check, refuses unlicensed users, and then
    ''' draws the scheme on a dedicated layer, restoring the previous layer afterwards.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("ISS_O_PROVODNICI")>
    Public Shared Sub ISScadSHEMAO()
        ' Errors are skipped here too, so the layer steps below continue even if one of them
        ' fails.
        On Error Resume Next
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database

        ' All checked commands share brojac_puta, so a check completed by one command also covers
        ' the next runs of the others.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            Dim test As String = "KoRiSnIki"
            If LicencaHelper.RunWriter() Then
                test = LicencaHelper.ReadTempFileAndDelete()
            End If
            ' The offline path sets the same status and defaults as in ISS_O_ISSobjekti.
            If test <> "KoRiSnIki" Then 'Offline aktivacija

                VIPkorisnik = "DA"
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"


            Err.Number = 0
            Else 'online aktivacija

                ' The registry lookups are repeated on each check rather than cached, so a changed
                ' POMserver_ISS value takes effect at the next check.
                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = CInt(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing))
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If
                Err.Number = 0
                ' Example: POMserver_ISS holds "1" and prov_lic returns anything but "XXX". The
                ' status becomes "DA", and the jump skips both web probes.
                If POM_SERVER = 1 Then 'Server za autorizaciju korisnika 
                    Dim test6 As String = prov_lic() '----------------------------------------- Provjera statusa licence 
                    If Err.Number <> 0 Then
                        Err.Number = 0
                    Else
                        If test6 <> "XXX" Then
                            VIPkorisnik = "DA"
                            If Mat_kan = "" Then Mat_kan = "PP"
                            If Pro_kan = "" Then Pro_kan = "Vargon"
                            If Tip_kan = "" Then Tip_kan = "Netlacna"


                            Err.Number = 0
                            GoTo nastavak23
                        End If
                    End If
                End If
                ' Both requests are created first; the notepad.txt probe is the one sent first.
                Dim myHttpWebRequest1 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepadv15.txt")
                Dim myHttpWebResponse1 As HttpWebResponse = Nothing

                Dim myHttpWebRequest As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepad.txt")
                Dim myHttpWebResponse As HttpWebResponse = Nothing
                Err.Number = 0
                myHttpWebResponse = myHttpWebRequest.GetResponse

                ' Without a connection the command ends before any layer is created or switched.
                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                myHttpWebResponse.Close()

                myHttpWebRequest.Abort()
                Err.Number = 0
                myHttpWebResponse1 = myHttpWebRequest1.GetResponse


                ' As in the other commands, reaching notepadv15.txt means the build is withdrawn.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                myHttpWebResponse1.Close()
                myHttpWebRequest1.Abort()
                Err.Number = 0
                ' A status already set by an earlier check skips the per-user file request.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim bc1 As String = ISSdllv17.racunanje_bc1()
                    Dim bc = bc1
                    If Err.Number <> 0 Then

                        Exit Sub
                    End If
                    Dim myHttpWebRequest2 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/korisnik/" & bc & ".txt")
                    Dim myHttpWebResponse2 As HttpWebResponse = Nothing

                    myHttpWebResponse2 = myHttpWebRequest2.GetResponse
                    ' The status set here is what the refusal test below reads.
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

                    myHttpWebResponse2.Close()

                    myHttpWebRequest2.Abort()
                End If
            End If


nastavak23:
            ' A completed check restarts the shared interval for every command.
            brojac_puta = 1

        End If


        ' Only "NE" is refused. "DA", or a status still empty, goes on to drawing. The refusal
        ' leaves the counter as it was.
        If VIPkorisnik = "NE" Then
            MsgBox("Naredba dostupna samo korisnicima ISS Professional i ISS Online Premium verzija!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Exit Sub
        End If

        Err.Number = 0


        ' lejer runs before any layer is touched. If it fails, nothing has been changed yet.
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If

        ' Saves strLejer, as it stands after lejer, in GL_LEJER so that the last line can switch
        ' back to it.
        GL_LEJER = strLejer
        ' Creates ISS_SHEMA with the argument 6 given to kreiraj_lejer. The next two calls run
        ' provjera_SP_lejera on it and make it current, so ISshema draws there.
        kreiraj_lejer("ISS_SHEMA", 6)
        provjera_SP_lejera("ISS_SHEMA")
        postavi_lejer("ISS_SHEMA")
        ' Cleared so that only an error from ISshema triggers the fallback.
        Err.Number = 0
        'Prvi puta u rad
        ISshema()
        ' If ISshema fails, ISshema1 is tried instead. An error inside ISshema1 is simply skipped.
        If Err.Number <> 0 Then
            Err.Number = 0
            ISshema1()
        End If

        ' The counter is advanced even when both drawing routines failed, because their errors are
        ' swallowed.
        brojac_puta = brojac_puta + 1
        ' Restores the saved layer. The early exits above return before the layer is switched, so
        ' they need no restore.
        postavi_lejer(GL_LEJER)
    End Sub

    ''' <summary>
    ''' Command ISS_O_CIJEVI runs the licence check, then opens the shared form frm_c, whose second
    ''' option and three labels exist only for licensed users.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("ISS_O_CIJEVI")>
    Public Shared Sub ISScadCIJEVO()
        On Error Resume Next
        ' The counter test is identical to the other commands; a check done by any of them counts
        ' here.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            Dim test As String = "KoRiSnIki"
            If LicencaHelper.RunWriter() Then
                test = LicencaHelper.ReadTempFileAndDelete()
            End If
            ' Offline activation grants the status without any network access.
            If test <> "KoRiSnIki" Then 'Offline aktivacija

                VIPkorisnik = "DA"
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"


            Err.Number = 0
            Else 'online aktivacija

                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = CInt(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing))
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If
                Err.Number = 0
                ' The prov_lic route works here exactly as in ISS_O_ISSobjekti, including treating
                ' an error as a negative reply.
                If POM_SERVER = 1 Then 'Server za autorizaciju korisnika 
                    Dim test6 As String = prov_lic() '----------------------------------------- Provjera statusa licence 
                    If Err.Number <> 0 Then
                        Err.Number = 0
                    Else
                        If test6 <> "XXX" Then
                            VIPkorisnik = "DA"
                            If Mat_kan = "" Then Mat_kan = "PP"
                            If Pro_kan = "" Then Pro_kan = "Vargon"
                            If Tip_kan = "" Then Tip_kan = "Netlacna"


                            Err.Number = 0
                            GoTo nastavak23
                        End If
                    End If
                End If
                Dim myHttpWebRequest1 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepadv15.txt")
                Dim myHttpWebResponse1 As HttpWebResponse = Nothing

                Dim myHttpWebRequest As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepad.txt")
                Dim myHttpWebResponse As HttpWebResponse = Nothing
                Err.Number = 0
                ' If the probe fails, the command ends before frm_c is touched.
                myHttpWebResponse = myHttpWebRequest.GetResponse

                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                myHttpWebResponse.Close()

                myHttpWebRequest.Abort()
                Err.Number = 0
                myHttpWebResponse1 = myHttpWebRequest1.GetResponse


                ' A reachable notepadv15.txt stops the command before the form opens.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                myHttpWebResponse1.Close()
                myHttpWebRequest1.Abort()
                Err.Number = 0
                ' An empty status is what sends the user to the per-user file request.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim bc1 As String = ISSdllv17.racunanje_bc1()
                    Dim bc = bc1
                    If Err.Number <> 0 Then

                        Exit Sub
                    End If
                    Dim myHttpWebRequest2 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/korisnik/" & bc & ".txt")
                    Dim myHttpWebResponse2 As HttpWebResponse = Nothing

                    ' Any error from this request, not only a missing file, ends as "NE".
                    myHttpWebResponse2 = myHttpWebRequest2.GetResponse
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

                    myHttpWebResponse2.Close()

                    myHttpWebRequest2.Abort()
                End If
            End If


nastavak23:
            ' The interval restarts here, after the status has been settled.
            brojac_puta = 1

        End If
        ' A licensed status enables the second radio button and shows the three labels. Because
        ' frm_c is shared, the unlicensed branch below has to undo this explicitly.
        If VIPkorisnik = "DA" Then
            frm_c.RadioButton2.Enabled = True
            frm_c.Label1.Visible = True
            frm_c.Label2.Visible = True
            frm_c.Label3.Visible = True
        End If
        ' The unlicensed branch hides the same controls before checking the object cap.
        If VIPkorisnik = "NE" Then
            frm_c.RadioButton2.Enabled = False
            frm_c.Label1.Visible = False
            frm_c.Label2.Visible = False
            frm_c.Label3.Visible = False
            ' Same 50-object cap as ISS_O_ISSobjekti. It is checked after the controls are hidden,
            ' so a refused run leaves frm_c in its restricted state.
            Dim provjera As Double = broj_objekta_ISS()
            If provjera > 50 Then
                MsgBox("U besplatnoj verziji moguće je koristiti samo 50 objekata, ukoliko želite koristiti potpunu aplikaciju potrebno je kupiti licencu!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                Err.Number = 0
                Exit Sub
            End If
        End If

        Err.Number = 0
        ' lejer must succeed before the form opens; an error is reported as an unsupported
        ' version.
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If
        Err.Number = 0
        ' The modal call blocks until frm_c closes, and only then is the run counted.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm_c)
        brojac_puta = brojac_puta + 1
    End Sub
    ''' <summary>
    ''' Command ISS_O_PODGRAK_1 runs the licence check and then grupa1. No licence level restricts
    ''' it afterwards; only the check's own exits can stop it.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("ISS_O_PODGRAK_1")>
    Public Shared Sub CalvoTorDVODO()
        On Error Resume Next

        ' The check runs on the first command of the session and again when the shared counter
        ' reaches 35.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            Dim test As String = "KoRiSnIki"
            If LicencaHelper.RunWriter() Then
                test = LicencaHelper.ReadTempFileAndDelete()
            End If
            ' Offline activation here also fills only the defaults that are still empty.
            If test <> "KoRiSnIki" Then 'Offline aktivacija

                VIPkorisnik = "DA"
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"


            Err.Number = 0
            Else 'online aktivacija

                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = CInt(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing))
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If
                Err.Number = 0
                ' A POM_SERVER value of 0, a missing key or any number but 1 skips prov_lic.
                If POM_SERVER = 1 Then 'Server za autorizaciju korisnika 
                    Dim test6 As String = prov_lic() '----------------------------------------- Provjera statusa licence 
                    If Err.Number <> 0 Then
                        Err.Number = 0
                    Else
                        If test6 <> "XXX" Then
                            VIPkorisnik = "DA"
                            If Mat_kan = "" Then Mat_kan = "PP"
                            If Pro_kan = "" Then Pro_kan = "Vargon"
                            If Tip_kan = "" Then Tip_kan = "Netlacna"


                            Err.Number = 0
                            GoTo nastavak23
                        End If
                    End If
                End If
                Dim myHttpWebRequest1 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepadv15.txt")
                Dim myHttpWebResponse1 As HttpWebResponse = Nothing

                Dim myHttpWebRequest As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepad.txt")
                Dim myHttpWebResponse As HttpWebResponse = Nothing
                Err.Number = 0
                ' The probe result decides between the "no internet" exit and the version check.
                myHttpWebResponse = myHttpWebRequest.GetResponse

                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                myHttpWebResponse.Close()

                myHttpWebRequest.Abort()
                Err.Number = 0
                myHttpWebResponse1 = myHttpWebRequest1.GetResponse


                ' Success here means the withdrawn-version message, and the command stops.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                myHttpWebResponse1.Close()
                myHttpWebRequest1.Abort()
                Err.Number = 0
                Err.Number = 0
                ' The per-user request runs only for a status not yet decided.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim bc1 As String = ISSdllv17.racunanje_bc1()
                    Dim bc = bc1
                    If Err.Number <> 0 Then

                        Exit Sub
                    End If
                    Dim myHttpWebRequest2 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/korisnik/" & bc & ".txt")
                    Dim myHttpWebResponse2 As HttpWebResponse = Nothing

                    myHttpWebResponse2 = myHttpWebRequest2.GetResponse
                    ' A fetched user file sets "DA"; otherwise the status is "NE", but this
                    ' command does not read it afterwards.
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

                    myHttpWebResponse2.Close()

                    myHttpWebRequest2.Abort()
                End If
            End If


nastavak23:
            ' Restarts the interval; the final increment makes it 2.
            brojac_puta = 1

        End If


        Err.Number = 0
        ' lejer guards grupa1 the same way it guards the dialogs in the other commands.
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If
        Err.Number = 0
        ' Errors inside grupa1 are skipped, and the run is still counted on the next line.
        grupa1()
        brojac_puta = brojac_puta + 1
    End Sub
    ''' <summary>
    ''' Command ISS_O_PODGRAK_2 mirrors ISS_O_PODGRAK_1 but finishes with grupa2. It too has no
    ''' licence-level restriction after the check.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("ISS_O_PODGRAK_2")>
    Public Shared Sub ISScadVGRUPAO()
        On Error Resume Next
        ' Shares the recheck interval with every other checked command.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            Dim test As String = "KoRiSnIki"
            If LicencaHelper.RunWriter() Then
                test = LicencaHelper.ReadTempFileAndDelete()
            End If
            ' Any text from the temp file other than the sentinel counts as offline activation.
            If test <> "KoRiSnIki" Then 'Offline aktivacija

                VIPkorisnik = "DA"
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"


            Err.Number = 0
            Else 'online aktivacija

                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = CInt(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing))
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If
                Err.Number = 0
                ' Only POM_SERVER equal to 1 asks prov_lic.
                If POM_SERVER = 1 Then 'Server za autorizaciju korisnika 
                    Dim test6 As String = prov_lic() '----------------------------------------- Provjera statusa licence 
                    If Err.Number <> 0 Then
                        Err.Number = 0
                    Else
                        If test6 <> "XXX" Then
                            VIPkorisnik = "DA"
                            If Mat_kan = "" Then Mat_kan = "PP"
                            If Pro_kan = "" Then Pro_kan = "Vargon"
                            If Tip_kan = "" Then Tip_kan = "Netlacna"


                            Err.Number = 0
                            GoTo nastavak23
                        End If
                    End If
                End If
                Dim myHttpWebRequest1 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepadv15.txt")
                Dim myHttpWebResponse1 As HttpWebResponse = Nothing

                Dim myHttpWebRequest As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepad.txt")
                Dim myHttpWebResponse As HttpWebResponse = Nothing
                Err.Number = 0
                ' A failed probe exits with the counter unchanged, so the next command retries.
                myHttpWebResponse = myHttpWebRequest.GetResponse

                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                myHttpWebResponse.Close()

                myHttpWebRequest.Abort()
                Err.Number = 0
                myHttpWebResponse1 = myHttpWebRequest1.GetResponse


                ' The presence of notepadv15.txt blocks this command as it blocks the others.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                myHttpWebResponse1.Close()
                myHttpWebRequest1.Abort()
                Err.Number = 0
                ' The status is decided once per session unless the offline or prov_lic path
                ' grants it later.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim bc1 As String = ISSdllv17.racunanje_bc1()
                    Dim bc = bc1
                    If Err.Number <> 0 Then

                        Exit Sub
                    End If
                    Dim myHttpWebRequest2 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/korisnik/" & bc & ".txt")
                    Dim myHttpWebResponse2 As HttpWebResponse = Nothing

                    myHttpWebResponse2 = myHttpWebRequest2.GetResponse
                    ' Only a successful response grants the licence here.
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

                    myHttpWebResponse2.Close()

                    myHttpWebRequest2.Abort()
                End If
            End If


nastavak23:
            ' Reached by every completed check path.
            brojac_puta = 1

        End If


        Err.Number = 0
        ' An error in lejer prevents grupa2 from running.
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If
        Err.Number = 0
        ' grupa2 runs without a licence-level test, so an "NE" status does not block it.
        grupa2()
        brojac_puta = brojac_puta + 1
    End Sub
    ''' <summary>
    ''' Command ISS_O_SVOJSTVA_ELEMENATA runs the licence check, then unlocks the properties
    ''' controls on frm_P for licensed users or applies the object cap, and finally runs text.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("ISS_O_SVOJSTVA_ELEMENATA")>
    Public Shared Sub ISScadPROPERTIESO()
        On Error Resume Next
        ' The counter test decides whether this run repeats the licence check.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            Dim test As String = "KoRiSnIki"
            If LicencaHelper.RunWriter() Then
                test = LicencaHelper.ReadTempFileAndDelete()
            End If
            ' Offline activation here grants full use of frm_P.
            If test <> "KoRiSnIki" Then 'Offline aktivacija

                VIPkorisnik = "DA"
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"


            Err.Number = 0
            Else 'online aktivacija

                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = CInt(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing))
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If
                Err.Number = 0
                ' prov_lic is consulted only with POM_SERVER equal to 1.
                If POM_SERVER = 1 Then 'Server za autorizaciju korisnika 
                    Dim test6 As String = prov_lic() '----------------------------------------- Provjera statusa licence 
                    If Err.Number <> 0 Then
                        Err.Number = 0
                    Else
                        If test6 <> "XXX" Then
                            VIPkorisnik = "DA"
                            If Mat_kan = "" Then Mat_kan = "PP"
                            If Pro_kan = "" Then Pro_kan = "Vargon"
                            If Tip_kan = "" Then Tip_kan = "Netlacna"


                            Err.Number = 0
                            GoTo nastavak23
                        End If
                    End If
                End If
                Dim myHttpWebRequest1 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepadv15.txt")
                Dim myHttpWebResponse1 As HttpWebResponse = Nothing

                Dim myHttpWebRequest As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepad.txt")
                Dim myHttpWebResponse As HttpWebResponse = Nothing
                Err.Number = 0
                ' Without a connection the command ends before frm_P or text is reached.
                myHttpWebResponse = myHttpWebRequest.GetResponse

                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                myHttpWebResponse.Close()

                myHttpWebRequest.Abort()
                Err.Number = 0
                myHttpWebResponse1 = myHttpWebRequest1.GetResponse


                ' A fetchable notepadv15.txt ends the command with the withdrawn-version message.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                myHttpWebResponse1.Close()
                myHttpWebRequest1.Abort()
                Err.Number = 0
                ' The per-user file decides the status only while it is empty.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim bc1 As String = ISSdllv17.racunanje_bc1()
                    Dim bc = bc1
                    If Err.Number <> 0 Then

                        Exit Sub
                    End If
                    Dim myHttpWebRequest2 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/korisnik/" & bc & ".txt")
                    Dim myHttpWebResponse2 As HttpWebResponse = Nothing

                    myHttpWebResponse2 = myHttpWebRequest2.GetResponse
                    ' The outcome here decides whether frm_P's controls are enabled below.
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

                    myHttpWebResponse2.Close()

                    myHttpWebRequest2.Abort()
                End If
            End If


nastavak23:
            ' Every completed check restarts the interval here.
            brojac_puta = 1

        End If
        Err.Number = 0
        ' Only "DA" enables the three combo boxes and three buttons of the shared frm_P.
        If VIPkorisnik = "DA" Then


            frm_P.ComboBox1.Enabled = True
            frm_P.ComboBox2.Enabled = True
            frm_P.ComboBox3.Enabled = True
            frm_P.Button4.Enabled = True
            frm_P.Button5.Enabled = True
            frm_P.Button6.Enabled = True

        Else
            Dim provjera As Double = broj_objekta_ISS()
            ' A count of 51 or more stops the command with the free-version message and does not
            ' count the run; 50 is still allowed.
            If provjera > 50 Then
                MsgBox("U besplatnoj verziji moguće je koristiti samo 50 objekata, ukoliko želite koristiti potpunu aplikaciju potrebno je kupiti licencu!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                Err.Number = 0
                Exit Sub
            End If
        End If
        Err.Number = 0
        ' lejer is checked before text runs, as in the other commands.
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If
        ' Errors inside text are skipped, and the run is still counted.
        text()
        brojac_puta = brojac_puta + 1
    End Sub
    ''' <summary>
    ''' Command ISS_O_PA_MA runs the licence check, refuses unlicensed users, and opens a fresh
    ''' Form9.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("ISS_O_PA_MA")>
    Public Shared Sub ISScadMATERIJALO()
        On Error Resume Next
        ' Shares the same counter-based recheck as the other commands.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            Dim test As String = "KoRiSnIki"
            If LicencaHelper.RunWriter() Then
                test = LicencaHelper.ReadTempFileAndDelete()
            End If
            ' The offline path sets "DA", which passes the refusal test below.
            If test <> "KoRiSnIki" Then 'Offline aktivacija

                VIPkorisnik = "DA"
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"


            Err.Number = 0
            Else 'online aktivacija

                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = CInt(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing))
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If
                Err.Number = 0
                ' Example: POM_SERVER is 1 and prov_lic returns "XXX". The run continues to the
                ' web checks, and the status comes from the per-user file if it is still empty.
                If POM_SERVER = 1 Then 'Server za autorizaciju korisnika 
                    Dim test6 As String = prov_lic() '----------------------------------------- Provjera statusa licence 
                    If Err.Number <> 0 Then
                        Err.Number = 0
                    Else
                        If test6 <> "XXX" Then
                            VIPkorisnik = "DA"
                            If Mat_kan = "" Then Mat_kan = "PP"
                            If Pro_kan = "" Then Pro_kan = "Vargon"
                            If Tip_kan = "" Then Tip_kan = "Netlacna"


                            Err.Number = 0
                            GoTo nastavak23
                        End If
                    End If
                End If
                Dim myHttpWebRequest1 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepadv15.txt")
                Dim myHttpWebResponse1 As HttpWebResponse = Nothing

                Dim myHttpWebRequest As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepad.txt")
                Dim myHttpWebResponse As HttpWebResponse = Nothing
                Err.Number = 0
                ' The probe must succeed before the version and user checks run.
                myHttpWebResponse = myHttpWebRequest.GetResponse

                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                myHttpWebResponse.Close()

                myHttpWebRequest.Abort()
                Err.Number = 0
                myHttpWebResponse1 = myHttpWebRequest1.GetResponse


                ' The command is blocked while notepadv15.txt can be fetched.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                myHttpWebResponse1.Close()
                myHttpWebRequest1.Abort()
                Err.Number = 0
                Err.Number = 0
                ' A status already decided skips this request.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim bc1 As String = ISSdllv17.racunanje_bc1()
                    Dim bc = bc1
                    If Err.Number <> 0 Then

                        Exit Sub
                    End If
                    Dim myHttpWebRequest2 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/korisnik/" & bc & ".txt")
                    Dim myHttpWebResponse2 As HttpWebResponse = Nothing

                    myHttpWebResponse2 = myHttpWebRequest2.GetResponse
                    ' A successful fetch lets this command past the refusal below.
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

                    myHttpWebResponse2.Close()

                    myHttpWebRequest2.Abort()
                End If
            End If


nastavak23:
            ' The interval restarts after the status is settled.
            brojac_puta = 1

        End If
        ' Only "NE" is refused, with the same message as ISS_O_PROVODNICI and without advancing
        ' the counter.
        If VIPkorisnik = "NE" Then
            MsgBox("Naredba dostupna samo korisnicima ISS Professional i ISS Online Premium verzija!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Exit Sub
        End If
        Err.Number = 0
        ' lejer must succeed before the form is shown.
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If
        Err.Number = 0
        ' Form9 is created anew on each run, so unlike frm, frm_c and frm_P no control state
        ' carries over and nothing needs resetting.
        Dim frm_materijal = New Form9
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm_materijal)
        ' The run is counted after the form closes.
        brojac_puta = brojac_puta + 1
    End Sub
    '--------------------------------Brojac-------------------------------------------------------------------------------------------

    <Autodesk.AutoCAD.Runtime.CommandMethod("ISS_O_BROJAC")>
    Public Shared Sub ISScadBROJACO()
        ' Command ISS_O_BROJAC runs the licence check, then brojac. No licence level restricts it
        ' afterwards.
        On Error Resume Next
        ' The check repeats only at session start or when the counter reaches 35.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            Dim test As String = "KoRiSnIki"
            If LicencaHelper.RunWriter() Then
                test = LicencaHelper.ReadTempFileAndDelete()
            End If
            ' Offline activation sets "DA", although this command does not read the status.
            If test <> "KoRiSnIki" Then 'Offline aktivacija

                VIPkorisnik = "DA"
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"


            Err.Number = 0
            Else 'online aktivacija

                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = CInt(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing))
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If
                Err.Number = 0
                ' prov_lic is asked only when POM_SERVER is 1.
                If POM_SERVER = 1 Then 'Server za autorizaciju korisnika 
                    Dim test6 As String = prov_lic() '----------------------------------------- Provjera statusa licence 
                    If Err.Number <> 0 Then
                        Err.Number = 0
                    Else
                        If test6 <> "XXX" Then
                            VIPkorisnik = "DA"
                            If Mat_kan = "" Then Mat_kan = "PP"
                            If Pro_kan = "" Then Pro_kan = "Vargon"
                            If Tip_kan = "" Then Tip_kan = "Netlacna"


                            Err.Number = 0
                            GoTo nastavak23
                        End If
                    End If
                End If
                Dim myHttpWebRequest1 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepadv15.txt")
                Dim myHttpWebResponse1 As HttpWebResponse = Nothing

                Dim myHttpWebRequest As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepad.txt")
                Dim myHttpWebResponse As HttpWebResponse = Nothing
                Err.Number = 0
                ' The probe's failure is the "no internet" exit.
                myHttpWebResponse = myHttpWebRequest.GetResponse

                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                myHttpWebResponse.Close()

                myHttpWebRequest.Abort()
                Err.Number = 0
                myHttpWebResponse1 = myHttpWebRequest1.GetResponse


                ' A reachable notepadv15.txt stops brojac from running.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                myHttpWebResponse1.Close()
                myHttpWebRequest1.Abort()
                Err.Number = 0
                Err.Number = 0
                ' The per-user file is requested only for a status still empty.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim bc1 As String = ISSdllv17.racunanje_bc1()
                    Dim bc = bc1
                    If Err.Number <> 0 Then

                        Exit Sub
                    End If
                    Dim myHttpWebRequest2 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/korisnik/" & bc & ".txt")
                    Dim myHttpWebResponse2 As HttpWebResponse = Nothing

                    myHttpWebResponse2 = myHttpWebRequest2.GetResponse
                    ' The status is recorded for the other commands; brojac does not depend on it.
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

                    myHttpWebResponse2.Close()

                    myHttpWebRequest2.Abort()
                End If
            End If


nastavak23:
            ' A completed check restarts the interval.
            brojac_puta = 1

        End If
        Err.Number = 0
        ' lejer guards brojac; an error ends the command with the unsupported-version message.
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If
        Err.Number = 0
        ' Errors inside brojac are skipped, and the run still counts toward the recheck.
        brojac()
        brojac_puta = brojac_puta + 1
    End Sub
    ''' <summary>
    ''' Command ISS_o_BROJACS runs the licence check, then brojac_san. No licence level restricts it
    ''' afterwards.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("ISS_o_BROJACS")>
    Public Shared Sub ISScadBROJACSANO()

        On Error Resume Next
        ' The counter test is shared with every other checked command.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            Dim test As String = "KoRiSnIki"
            If LicencaHelper.RunWriter() Then
                test = LicencaHelper.ReadTempFileAndDelete()
            End If
            ' Any returned text that differs from the sentinel counts as offline activation.
            If test <> "KoRiSnIki" Then 'Offline aktivacija

                VIPkorisnik = "DA"
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"


            Err.Number = 0
            Else 'online aktivacija

                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = CInt(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing))
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If
                Err.Number = 0
                ' Only POM_SERVER equal to 1 uses prov_lic.
                If POM_SERVER = 1 Then 'Server za autorizaciju korisnika 
                    Dim test6 As String = prov_lic() '----------------------------------------- Provjera statusa licence 
                    If Err.Number <> 0 Then
                        Err.Number = 0
                    Else
                        If test6 <> "XXX" Then
                            VIPkorisnik = "DA"
                            If Mat_kan = "" Then Mat_kan = "PP"
                            If Pro_kan = "" Then Pro_kan = "Vargon"
                            If Tip_kan = "" Then Tip_kan = "Netlacna"


                            Err.Number = 0
                            GoTo nastavak23
                        End If
                    End If
                End If
                Dim myHttpWebRequest1 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepadv15.txt")
                Dim myHttpWebResponse1 As HttpWebResponse = Nothing

                Dim myHttpWebRequest As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepad.txt")
                Dim myHttpWebResponse As HttpWebResponse = Nothing
                Err.Number = 0
                ' A failed probe leaves the counter untouched, so the next command repeats the
                ' check.
                myHttpWebResponse = myHttpWebRequest.GetResponse

                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                myHttpWebResponse.Close()

                myHttpWebRequest.Abort()
                Err.Number = 0
                myHttpWebResponse1 = myHttpWebRequest1.GetResponse


                ' Success on notepadv15.txt means the withdrawn-version exit.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                myHttpWebResponse1.Close()
                myHttpWebRequest1.Abort()
                Err.Number = 0
                ' The per-user request runs only while the status is undecided.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim bc1 As String = ISSdllv17.racunanje_bc1()
                    Dim bc = bc1
                    If Err.Number <> 0 Then

                        Exit Sub
                    End If
                    Dim myHttpWebRequest2 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/korisnik/" & bc & ".txt")
                    Dim myHttpWebResponse2 As HttpWebResponse = Nothing

                    myHttpWebResponse2 = myHttpWebRequest2.GetResponse
                    ' Success sets "DA"; any error sets "NE".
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

                    myHttpWebResponse2.Close()

                    myHttpWebRequest2.Abort()
                End If
            End If


nastavak23:
            ' The interval restarts here.
            brojac_puta = 1

        End If


        Err.Number = 0
        ' lejer must succeed before brojac_san runs.
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If
        Err.Number = 0
        ' Errors inside brojac_san are skipped, and the run is still counted.
        brojac_san()
        brojac_puta = brojac_puta + 1
    End Sub
    '----------------------------------------------------------------------------------------------------------------
    <Autodesk.AutoCAD.Runtime.CommandMethod("ISS_O_ODABIR")>
    Public Shared Sub CalvoTorDABIRO()
        ' Command ISS_O_ODABIR runs the licence check, then odabir, with no licence-level
        ' restriction afterwards.
        On Error Resume Next
        ' The check runs at session start and whenever the shared counter has reached 35.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            Dim test As String = "KoRiSnIki"
            If LicencaHelper.RunWriter() Then
                test = LicencaHelper.ReadTempFileAndDelete()
            End If
            ' The offline path grants the status without network access.
            If test <> "KoRiSnIki" Then 'Offline aktivacija

                VIPkorisnik = "DA"
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"


            Err.Number = 0
            Else 'online aktivacija

                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = CInt(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing))
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If
                Err.Number = 0
                ' A POMserver_ISS value that is missing or not 1 skips prov_lic.
                If POM_SERVER = 1 Then 'Server za autorizaciju korisnika 
                    Dim test6 As String = prov_lic() '----------------------------------------- Provjera statusa licence 
                    If Err.Number <> 0 Then
                        Err.Number = 0
                    Else
                        If test6 <> "XXX" Then
                            VIPkorisnik = "DA"
                            If Mat_kan = "" Then Mat_kan = "PP"
                            If Pro_kan = "" Then Pro_kan = "Vargon"
                            If Tip_kan = "" Then Tip_kan = "Netlacna"


                            Err.Number = 0
                            GoTo nastavak23
                        End If
                    End If
                End If
                Dim myHttpWebRequest1 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepadv15.txt")
                Dim myHttpWebResponse1 As HttpWebResponse = Nothing

                Dim myHttpWebRequest As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepad.txt")
                Dim myHttpWebResponse As HttpWebResponse = Nothing
                Err.Number = 0
                ' The probe must succeed before anything else online is tried.
                myHttpWebResponse = myHttpWebRequest.GetResponse

                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                myHttpWebResponse.Close()

                myHttpWebRequest.Abort()
                Err.Number = 0
                myHttpWebResponse1 = myHttpWebRequest1.GetResponse


                ' A fetchable notepadv15.txt stops the command.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                myHttpWebResponse1.Close()
                myHttpWebRequest1.Abort()
                Err.Number = 0
                Err.Number = 0
                ' Only an empty status triggers the per-user request.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim bc1 As String = ISSdllv17.racunanje_bc1()
                    Dim bc = bc1
                    If Err.Number <> 0 Then

                        Exit Sub
                    End If
                    Dim myHttpWebRequest2 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/korisnik/" & bc & ".txt")
                    Dim myHttpWebResponse2 As HttpWebResponse = Nothing

                    myHttpWebResponse2 = myHttpWebRequest2.GetResponse
                    ' A successful fetch grants "DA".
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

                    myHttpWebResponse2.Close()

                    myHttpWebRequest2.Abort()
                End If
            End If


nastavak23:
            ' Completed checks restart the interval here.
            brojac_puta = 1

        End If
        Err.Number = 0
        ' An error in lejer ends the command before odabir.
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If
        Err.Number = 0
        ' Errors inside odabir are skipped, and the run is counted.
        odabir()
        brojac_puta = brojac_puta + 1
    End Sub
    '------------------------------------------------------------------------------------------------
    <Autodesk.AutoCAD.Runtime.CommandMethod("ISS_o_LINIJA")>
    Public Shared Sub ISScadlinijaO()
        ' Command ISS_o_LINIJA runs the licence check, then linija, with no licence-level
        ' restriction afterwards.
        On Error Resume Next
        ' The counter test decides whether this run repeats the check.
        If brojac_puta = 0 Or brojac_puta >= 35 Then
            Err.Number = 0
            Dim test As String = "KoRiSnIki"
            If LicencaHelper.RunWriter() Then
                test = LicencaHelper.ReadTempFileAndDelete()
            End If
            ' Offline activation here also fills the defaults only where they are empty.
            If test <> "KoRiSnIki" Then 'Offline aktivacija

                VIPkorisnik = "DA"
                If Mat_kan = "" Then Mat_kan = "PP"
                If Pro_kan = "" Then Pro_kan = "Vargon"
                If Tip_kan = "" Then Tip_kan = "Netlacna"


            Err.Number = 0
            Else 'online aktivacija

                If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing) Is Nothing Then
                    POM_SERVER = 0
                Else
                    POM_SERVER = CInt(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMserver_ISS", Nothing))
                    POM_SERVER_EMAIL = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "POMemail_ISS", Nothing)
                End If
                Err.Number = 0
                ' prov_lic is used only when POM_SERVER is 1.
                If POM_SERVER = 1 Then 'Server za autorizaciju korisnika 
                    Dim test6 As String = prov_lic() '----------------------------------------- Provjera statusa licence 
                    If Err.Number <> 0 Then
                        Err.Number = 0
                    Else
                        If test6 <> "XXX" Then
                            VIPkorisnik = "DA"
                            If Mat_kan = "" Then Mat_kan = "PP"
                            If Pro_kan = "" Then Pro_kan = "Vargon"
                            If Tip_kan = "" Then Tip_kan = "Netlacna"


                            Err.Number = 0
                            GoTo nastavak23
                        End If
                    End If
                End If
                Dim myHttpWebRequest1 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepadv15.txt")
                Dim myHttpWebResponse1 As HttpWebResponse = Nothing

                Dim myHttpWebRequest As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/notepad.txt")
                Dim myHttpWebResponse As HttpWebResponse = Nothing
                Err.Number = 0
                ' Without a connection the command ends with the counter unchanged.
                myHttpWebResponse = myHttpWebRequest.GetResponse

                If Err.Number <> 0 Then
                    MsgBox("ISS Online nije u mogućnosti pronaći internet vezu", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If

                myHttpWebResponse.Close()

                myHttpWebRequest.Abort()
                Err.Number = 0
                myHttpWebResponse1 = myHttpWebRequest1.GetResponse


                ' A reachable notepadv15.txt blocks linija.
                If Err.Number = 0 Then
                    MsgBox("Trenutna verzija ISS-a je ukinuta, potrebno je preuzeti novu verziju!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                    Err.Number = 0
                    Exit Sub
                End If
                myHttpWebResponse1.Close()
                myHttpWebRequest1.Abort()
                Err.Number = 0
                ' A status already decided skips the per-user request.
                If VIPkorisnik = "" Then
                    Err.Number = 0
                    Dim bc1 As String = ISSdllv17.racunanje_bc1()
                    Dim bc = bc1
                    If Err.Number <> 0 Then

                        Exit Sub
                    End If
                    Dim myHttpWebRequest2 As HttpWebRequest = HttpWebRequest.Create("http://www.plugin-vendor.example/korisnik/" & bc & ".txt")
                    Dim myHttpWebResponse2 As HttpWebResponse = Nothing

                    myHttpWebResponse2 = myHttpWebRequest2.GetResponse
                    ' Success gives "DA" and failure gives "NE", for use by the other commands.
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

                    myHttpWebResponse2.Close()

                    myHttpWebRequest2.Abort()
                End If
            End If


nastavak23:
            ' The interval restarts after a completed check.
            brojac_puta = 1

        End If
        Err.Number = 0
        ' lejer guards linija like the other final calls.
        lejer()
        If Err.Number <> 0 Then
            MsgBox("ISS ne podržava ovu verziju programa!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
            Err.Number = 0
            Exit Sub
        End If
        Err.Number = 0
        ' Errors inside linija are skipped, and the run still counts toward the recheck.
        linija()
        brojac_puta = brojac_puta + 1
    End Sub
    '------------------------------------------------------------------------------------------------
    <Autodesk.AutoCAD.Runtime.CommandMethod("ISS_o_REGISTRACIJA")>
    Public Shared Sub ISScadregO()
        ' Registration runs with no licence check and leaves brojac_puta untouched, so it stays
        ' available even when the checks in the other commands would exit.
        On Error Resume Next
        Err.Number = 0
        ' A new Form_mail is created on each run and shown modally; nothing is read back from it
        ' here.
        Dim form As New Form_mail
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(form)
    End Sub

    '-------------------------------------------

End Class
