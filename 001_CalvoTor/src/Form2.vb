' Lets the user pick a pipe size for a fitting chosen beforehand, then calls the one drawing
' routine that strObjekat selects. Each of the eight size buttons fills shared dimension variables
' and a size text in lon. It then re-enables and hides frm, disposes this dialog, runs the routine
' for strObjekat with rotacija, strTocka and strLejer passed through unchanged, and hands focus
' back to the AutoCAD main window. The cancel button returns focus and re-enables frm without
' drawing. Load relabels some buttons according to Mat_kan, Activated centres the dialog over frm,
' and Shown moves it to a monitor named in a registry value under HKEY_CURRENT_USER.
Imports Autodesk.AutoCAD
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' The class declares no fields of its own: frm, strObjekat, Mat_kan, decRazlika, sirinaDN, kf,
''' udaljenost1 to udaljenost4, rotacija, strTocka and strLejer are shared values that it reads or
''' writes. No handler here assigns strObjekat, rotacija, strTocka or strLejer, so they must already
''' be set before a size button is clicked.
''' </summary>
Public Class Form2
    ''' <summary>
    ''' Size button for "DN 32". Unlike the sizes from DN 110 up, where sirinaDN simply copies
    ''' decRazlika, its sirinaDN of 1 is set on its own.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim lon As String = "DN 32"
        frm.Enabled = True
        ' Only decRazlika is passed as an argument. sirinaDN, kf and udaljenost1 to udaljenost4
        ' are shared values, so they are assigned here, before dispatch, and already hold this
        ' size's numbers rather than the last clicked size's when the routine is called.
        decRazlika = 2.5
        kf = 0.6
        sirinaDN = 1
        ' For the three smallest sizes the paired distances are equal, for example 8.0083 and
        ' 8.0083, then 15.671 and 15.671. From DN 110 up, the second of each pair is slightly
        ' smaller, for example 13.5281 against 13.5278.
        udaljenost1 = 8.0083
        udaljenost2 = 8.0083
        udaljenost3 = 15.671
        udaljenost4 = 15.671

        ' The fitting comes from strObjekat, and the branches test distinct literals. If the value
        ' matches none of them, nothing is drawn and the dialog stays open, but frm is still
        ' re-enabled and focus still goes to the AutoCAD window.
        If strObjekat = "elbow45" Then

            ' The handler keeps running after Dispose. Nothing after this line touches the
            ' dialog's controls, so the remaining checks and the routine call still work. frm is
            ' hidden, not closed, and nothing in this file shows it again.
            Me.Dispose()
            frm.Hide()

            ' Only the elbow45 call catches AutoCAD runtime exceptions. An exception from any other
            ' routine leaves this handler, and then the SetFocus at the end does not run.
            Try
                Elbow45(lon, decRazlika, rotacija, strTocka, strLejer)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try
        End If

        ' Each check is a separate If rather than ElseIf, so every comparison is still evaluated
        ' after one has matched. Only the single matching routine runs per click.
        If strObjekat = "relbow45" Then
            Me.Dispose()
            frm.Hide()
            ReverseElbow45(lon, decRazlika, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "elbow90" Then
            Me.Dispose()
            frm.Hide()
            Elbow90(lon, decRazlika, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "relbow90" Then
            Me.Dispose()
            frm.Hide()
            ReverseElbow90(lon, decRazlika, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "vc" Then
            Me.Dispose()
            frm.Hide()
            vc(lon, decRazlika, rotacija, strTocka, strLejer)
        End If

        ' The keys rc1 and rc2 call routines whose names don't contain the key, so trace this path
        ' through Spustanje and Dizanje rather than by searching for rc1 or rc2.
        If strObjekat = "rc1" Then
            Me.Dispose()
            frm.Hide()
            Spustanje(lon, decRazlika, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rc2" Then
            Me.Dispose()
            frm.Hide()
            Dizanje(lon, decRazlika, rotacija, strTocka, strLejer)
        End If

        ' dxelbow45 and dxelbow451 differ only by the trailing 1. The literals are compared whole,
        ' so "dxelbow451" never falls into this branch.
        If strObjekat = "dxelbow45" Then
            Me.Dispose()
            frm.Hide()
            DxElbow45(lon, decRazlika, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dxelbow451" Then
            Me.Dispose()
            frm.Hide()
            DxElbow45_1(lon, decRazlika, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "revizija" Then
            Me.Dispose()
            frm.Hide()
            Revizija(lon, decRazlika, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "kapa" Then
            Me.Dispose()
            frm.Hide()
            Kapa(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        ' This runs after the chosen routine returns and hands keyboard focus back to the AutoCAD
        ' main window.
        SetFocus(AcApp.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' Same flow as the DN 32 button with the DN 50 values. When Mat_kan is "As", Form2_Load
    ''' captions this button "DN 56", but lon stays "DN 50" and none of the values below depend on
    ''' Mat_kan.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim lon As String = "DN 50"
        ' decRazlika grows by 0.3125 per step across the first four sizes: 2.5, 2.8125, 3.125,
        ' 3.4375.
        decRazlika = 2.8125
        sirinaDN = 1.5625
        kf = 0.6
        udaljenost1 = 9.5431
        udaljenost2 = 9.5431
        udaljenost3 = 18.6286
        udaljenost4 = 18.6286
        ' Here frm is re-enabled after the dimensions are set, while the DN 32 handler does it
        ' first. Nothing in between reads frm, so the order has no effect.
        frm.Enabled = True
        If strObjekat = "elbow45" Then

            Me.Dispose()
            frm.Hide()

            Try
                Elbow45(lon, decRazlika, rotacija, strTocka, strLejer)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

        End If
        If strObjekat = "relbow45" Then
            Me.Dispose()
            frm.Hide()
            ReverseElbow45(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "elbow90" Then
            Me.Dispose()
            frm.Hide()
            Elbow90(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "relbow90" Then
            Me.Dispose()
            frm.Hide()
            ReverseElbow90(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "vc" Then
            Me.Dispose()
            frm.Hide()
            vc(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rc1" Then
            Me.Dispose()
            frm.Hide()
            Spustanje(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rc2" Then
            Me.Dispose()
            frm.Hide()
            Dizanje(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "dxelbow45" Then
            Me.Dispose()
            frm.Hide()
            DxElbow45(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "dxelbow451" Then
            Me.Dispose()
            frm.Hide()
            DxElbow45_1(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "revizija" Then
            Me.Dispose()
            frm.Hide()
            Revizija(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "kapa" Then
            Me.Dispose()
            frm.Hide()
            Kapa(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        SetFocus(AcApp.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' DN 75 button. Its caption reads "DN 80" for Mat_kan "SML" and "DN 70" for "As", yet lon is
    ''' always "DN 75" and the numbers are identical in every case.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim lon As String = "DN 75"
        decRazlika = 3.125
        ' sirinaDN 2.34375 is 1.5 times DN 50's 1.5625, which in turn is 1.5625 times DN 32's 1.
        sirinaDN = 2.34375
        kf = 0.6
        udaljenost1 = 11.3448
        udaljenost2 = 11.3448
        udaljenost3 = 22.0857
        udaljenost4 = 22.0857
        frm.Enabled = True
        If strObjekat = "elbow45" Then

            Me.Dispose()
            frm.Hide()

            Try
                Elbow45(lon, decRazlika, rotacija, strTocka, strLejer)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

        End If
        If strObjekat = "relbow45" Then
            Me.Dispose()
            frm.Hide()
            ReverseElbow45(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "elbow90" Then
            Me.Dispose()
            frm.Hide()
            Elbow90(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "relbow90" Then
            Me.Dispose()
            frm.Hide()
            ReverseElbow90(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "vc" Then
            Me.Dispose()
            frm.Hide()
            vc(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rc1" Then
            Me.Dispose()
            frm.Hide()
            Spustanje(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rc2" Then
            Me.Dispose()
            frm.Hide()
            Dizanje(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "dxelbow45" Then
            Me.Dispose()
            frm.Hide()
            DxElbow45(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "dxelbow451" Then
            Me.Dispose()
            frm.Hide()
            DxElbow45_1(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "revizija" Then
            Me.Dispose()
            frm.Hide()
            Revizija(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "kapa" Then
            Me.Dispose()
            frm.Hide()
            Kapa(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        SetFocus(AcApp.MainWindow.Handle)
    End Sub

    ''' <summary>
    ''' DN 110 button, captioned "DN 100" for both "SML" and "As". From this size up the paired
    ''' udaljenost values are no longer equal.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim lon As String = "DN 110"
        decRazlika = 3.4375
        ' From here on sirinaDN is just decRazlika, so for DN 110 both are 3.4375. Changing
        ' decRazlika in these handlers changes sirinaDN with it.
        sirinaDN = decRazlika
        kf = 0.6
        udaljenost1 = 13.5281
        udaljenost2 = 13.5278
        udaljenost3 = 26.2563
        udaljenost4 = 26.2561
        frm.Enabled = True
        If strObjekat = "elbow45" Then

            Me.Dispose()
            frm.Hide()

            Try
                Elbow45(lon, decRazlika, rotacija, strTocka, strLejer)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

        End If
        If strObjekat = "relbow45" Then
            Me.Dispose()
            frm.Hide()
            ReverseElbow45(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "elbow90" Then
            Me.Dispose()
            frm.Hide()
            Elbow90(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "relbow90" Then
            Me.Dispose()
            frm.Hide()
            ReverseElbow90(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "vc" Then
            Me.Dispose()
            frm.Hide()
            vc(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rc1" Then
            Me.Dispose()
            frm.Hide()
            Spustanje(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rc2" Then
            Me.Dispose()
            frm.Hide()
            Dizanje(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "dxelbow45" Then
            Me.Dispose()
            frm.Hide()
            DxElbow45(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "dxelbow451" Then
            Me.Dispose()
            frm.Hide()
            DxElbow45_1(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "revizija" Then
            Me.Dispose()
            frm.Hide()
            Revizija(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "kapa" Then
            Me.Dispose()
            frm.Hide()
            Kapa(lon, decRazlika, rotacija, strTocka, strLejer)
        End If

        SetFocus(AcApp.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' DN 125 button. Form2_Load never changes this caption. decRazlika and sirinaDN are both
    ''' 3.90625, and the dispatch is the same as in the other size handlers.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim lon As String = "DN 125"
        decRazlika = 3.90625
        sirinaDN = decRazlika
        kf = 0.6
        udaljenost1 = 15.3728
        udaljenost2 = 15.3725
        udaljenost3 = 29.8366
        udaljenost4 = 29.8365
        frm.Enabled = True
        If strObjekat = "elbow45" Then

            Me.Dispose()
            frm.Hide()

            Try
                Elbow45(lon, decRazlika, rotacija, strTocka, strLejer)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

        End If
        If strObjekat = "relbow45" Then
            Me.Dispose()
            frm.Hide()
            ReverseElbow45(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "elbow90" Then
            Me.Dispose()
            frm.Hide()
            Elbow90(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "relbow90" Then
            Me.Dispose()
            frm.Hide()
            ReverseElbow90(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "vc" Then
            Me.Dispose()
            frm.Hide()
            vc(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rc1" Then
            Me.Dispose()
            frm.Hide()
            Spustanje(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rc2" Then
            Me.Dispose()
            frm.Hide()
            Dizanje(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "dxelbow45" Then
            Me.Dispose()
            frm.Hide()
            DxElbow45(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "dxelbow451" Then
            Me.Dispose()
            frm.Hide()
            DxElbow45_1(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "revizija" Then
            Me.Dispose()
            frm.Hide()
            Revizija(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "kapa" Then
            Me.Dispose()
            frm.Hide()
            Kapa(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        SetFocus(AcApp.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' DN 160 button, captioned "DN 150" for Mat_kan "SML" or "As". decRazlika and sirinaDN are
    ''' both 5.0 here.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim lon As String = "DN 160"
        decRazlika = 5.0
        sirinaDN = decRazlika
        kf = 0.6
        udaljenost1 = 19.6772
        udaljenost2 = 19.6768
        udaljenost3 = 38.1909
        udaljenost4 = 38.1907
        frm.Enabled = True
        If strObjekat = "elbow45" Then

            Me.Dispose()
            frm.Hide()

            Try
                Elbow45(lon, decRazlika, rotacija, strTocka, strLejer)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

        End If
        If strObjekat = "relbow45" Then
            Me.Dispose()
            frm.Hide()
            ReverseElbow45(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "elbow90" Then
            Me.Dispose()
            frm.Hide()
            Elbow90(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "relbow90" Then
            Me.Dispose()
            frm.Hide()
            ReverseElbow90(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "vc" Then
            Me.Dispose()
            frm.Hide()
            vc(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rc1" Then
            Me.Dispose()
            frm.Hide()
            Spustanje(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rc2" Then
            Me.Dispose()
            frm.Hide()
            Dizanje(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "dxelbow45" Then
            Me.Dispose()
            frm.Hide()
            DxElbow45(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "dxelbow451" Then
            Me.Dispose()
            frm.Hide()
            DxElbow45_1(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "revizija" Then
            Me.Dispose()
            frm.Hide()
            Revizija(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "kapa" Then
            Me.Dispose()
            frm.Hide()
            Kapa(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        SetFocus(AcApp.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' DN 200 button. decRazlika 6.25 is exactly 1.25 times DN 160's 5.0, and DN 250's 7.8125 is
    ''' again 1.25 times 6.25.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim lon As String = "DN 200"
        decRazlika = 6.25
        sirinaDN = decRazlika
        kf = 0.6
        udaljenost1 = 24.5965
        udaljenost2 = 24.596
        udaljenost3 = 47.7386
        udaljenost4 = 47.7384
        frm.Enabled = True
        If strObjekat = "elbow45" Then

            Me.Dispose()
            frm.Hide()

            Try
                Elbow45(lon, decRazlika, rotacija, strTocka, strLejer)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

        End If
        If strObjekat = "relbow45" Then
            Me.Dispose()
            frm.Hide()
            ReverseElbow45(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "elbow90" Then
            Me.Dispose()
            frm.Hide()
            Elbow90(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "relbow90" Then
            Me.Dispose()
            frm.Hide()
            ReverseElbow90(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "vc" Then
            Me.Dispose()
            frm.Hide()
            vc(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rc1" Then
            Me.Dispose()
            frm.Hide()
            Spustanje(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rc2" Then
            Me.Dispose()
            frm.Hide()
            Dizanje(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "dxelbow45" Then
            Me.Dispose()
            frm.Hide()
            DxElbow45(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "dxelbow451" Then
            Me.Dispose()
            frm.Hide()
            DxElbow45_1(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "revizija" Then
            Me.Dispose()
            frm.Hide()
            Revizija(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "kapa" Then
            Me.Dispose()
            frm.Hide()
            Kapa(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        SetFocus(AcApp.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' DN 250 button, the largest size offered. Every size handler repeats the whole dispatch
    ''' block, so a new strObjekat key needs the same If block added to all eight handlers.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim lon As String = "DN 250"
        decRazlika = 7.8125
        sirinaDN = decRazlika
        kf = 0.6
        udaljenost1 = 30.7456
        udaljenost2 = 30.745
        udaljenost3 = 59.6733
        udaljenost4 = 59.673
        frm.Enabled = True
        If strObjekat = "elbow45" Then

            Me.Dispose()
            frm.Hide()

            Try
                Elbow45(lon, decRazlika, rotacija, strTocka, strLejer)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

        End If
        If strObjekat = "relbow45" Then
            Me.Dispose()
            frm.Hide()
            ReverseElbow45(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "elbow90" Then
            Me.Dispose()
            frm.Hide()
            Elbow90(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "relbow90" Then
            Me.Dispose()
            frm.Hide()
            ReverseElbow90(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "vc" Then
            Me.Dispose()
            frm.Hide()
            vc(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rc1" Then
            Me.Dispose()
            frm.Hide()
            Spustanje(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rc2" Then
            Me.Dispose()
            frm.Hide()
            Dizanje(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "dxelbow45" Then
            Me.Dispose()
            frm.Hide()
            DxElbow45(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "dxelbow451" Then
            Me.Dispose()
            frm.Hide()
            DxElbow45_1(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "revizija" Then
            Me.Dispose()
            frm.Hide()
            Revizija(lon, decRazlika, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "kapa" Then
            Me.Dispose()
            frm.Hide()
            Kapa(lon, decRazlika, rotacija, strTocka, strLejer)
        End If

        SetFocus(AcApp.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' Cancel path. It draws nothing and leaves the shared dimensions as they were. Unlike the size
    ''' buttons it does not hide frm, so frm stays visible and becomes enabled again.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click 'odustani
        ' Focus goes back to AutoCAD before the dialog is disposed. The size buttons do the
        ' reverse, disposing first and setting focus last.
        SetFocus(AcApp.MainWindow.Handle)
        frm.Enabled = True
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Runs on every activation, not only the first. Whenever the dialog regains focus it moves
    ''' back over frm, even after Form2_Shown has placed it on another monitor.
    ''' </summary>
    Private Sub Form2_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Centres the dialog horizontally on frm and places it 100 pixels below frm's top edge.
        ' The / operator yields Doubles, which are converted to Integer with halves rounded to
        ' even. For example, frm at X 200 and 801 wide with this dialog 300 wide gives 200 + 400.5
        ' - 150 = 450.5, placed at 450.
        Me.Location = New Point(frm.Location.X + (frm.Width / 2) - (Me.Width / 2), frm.Location.Y + 100)
    End Sub

    ''' <summary>
    ''' Sets the default captions first, then overwrites them when Mat_kan is "SML" or "As"; any
    ''' other value keeps the defaults. Only the captions of Button2, Button3, Button4 and Button6
    ''' are touched. The lon text and dimensions in the click handlers stay the same whatever the
    ''' caption says.
    ''' </summary>
    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles Me.Load

        Button2.Text = "DN 50"
        Button3.Text = "DN 75"
        Button4.Text = "DN 110"
        Button6.Text = "DN 160"

        ' The two checks test distinct literals, so at most one set of captions replaces the
        ' defaults. Both sets give Button4 "DN 100" and Button6 "DN 150" and differ only for
        ' Button2 and Button3.
        If Mat_kan = "SML" Then

            Button2.Text = "DN 50"
            Button3.Text = "DN 80"
            Button4.Text = "DN 100"
            Button6.Text = "DN 150"
        End If

        If Mat_kan = "As" Then

            Button2.Text = "DN 56"
            Button3.Text = "DN 70"
            Button4.Text = "DN 100"
            Button6.Text = "DN 150"

        End If

    End Sub

    ''' <summary>
    ''' Runs once, after the dialog is first on screen. Setting StartPosition at this point does not
    ''' move the form; only the Location assignment repositions it.
    ''' </summary>
    Private Sub Form2_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Dim originalImage As Image = My.Resources.zatvori
        Button9.Image = (ResizeImageForButton(originalImage, Button9, 30))
        ' The image is centred and placed before any caption text, so text would sit to its right.
        Button9.ImageAlign = ContentAlignment.MiddleCenter
        Button9.TextImageRelation = TextImageRelation.ImageBeforeText

        Dim ekran As Screen
        ' "0" is kept when the registry value is missing. The dialog is then moved only if some
        ' screen's DeviceName is exactly "0"; otherwise the loop ends and the dialog stays where
        ' Activated put it.
        Dim ekran1 As String = "0"

        ' The value is read twice, once to test for Nothing and once to convert. CStr turns a
        ' numeric registry value into its decimal text, which must then equal DeviceName exactly.
        If Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing) IsNot Nothing Then
            ekran1 = CStr((Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing)))
        End If
        For Each ekran In Screen.AllScreens
            If (ekran.DeviceName.ToString = ekran1) Then
                Me.StartPosition = FormStartPosition.Manual
                ' These are half the free space in each direction. On a 1920 by 1040 working area
                ' whose origin is (1920, 0), with a 400 by 300 dialog, vw = 960 - 200 = 760 and vh
                ' = 520 - 150 = 370, so the dialog lands at (2680, 370). A dialog larger than the
                ' area gives negative offsets.
                Dim vh As Integer = (ekran.WorkingArea.Height / 2) - (Me.Height / 2)
                Dim vw As Integer = (ekran.WorkingArea.Width / 2) - (Me.Width / 2)
                ' The offset is added to the screen's working area origin, so it is measured from the
                ' working area's top-left corner in virtual-desktop coordinates.
                Me.Location = ekran.WorkingArea.Location + New Point(vw, vh)

                ' The first screen whose name matches wins; returning here skips the rest of the
                ' list.
                Exit Sub

            End If
        Next

    End Sub
End Class
