Imports Microsoft.Win32

''' <summary>
''' Size picker for drainage fittings. Each size button stores that pair's drawing factors in shared
''' fields, then draws the fitting named by strObjekat at rotacija, strTocka and strLejer. The last
''' button cancels.
''' </summary>
Public Class Form3


    ''' <summary>
    ''' 32/32 is the reference pair. kDNveci, kDN and kDNmanji are all 1 here because each factor is
    ''' a DN divided by 32, or one DN divided by the other.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Every size handler re-enables frm before anything else, and the cancel handler does too.
        ' frm is therefore usable again whichever button closes the dialog, including when no
        ' fitting type matches.
        frm.Enabled = True
        ' The drawing routines get only the size text, the two DN integers, rotation, point and
        ' layer as arguments. The per-size factors reach them through these shared fields, so
        ' every field has to be assigned before the call below. A field left out in one handler
        ' would keep the value from the previous pick.
        udaljenost5 = 8.9709
        udaljenost6 = 8.9709
        udaljenost7 = 15.465
        udaljenost8 = 16.6337
        udaljenost9 = 0.3918
        kfb1 = 1
        kfb2 = 2
        ' On equal pairs kf1 and kf2 are the same: 1.5 at 32, 1.08 at 50, 0.8 at 75, and 0.6 from
        ' 110 upward.
        kf1 = 1.5
        kf2 = 1.5
        kDNveci = 1
        kDN = 1
        kDNmanji = 1
        ' The three size values must stay in step, with the larger DN first. strDN is the text
        ' pre_DN & "/" & zd_DN, but it is written out by hand in every handler. Changing one of
        ' the three without the others would send mismatched sizes to the drawing routine.
        Dim strDN As String = "32/32"
        Dim pre_DN As Integer = 32
        Dim zd_DN As Integer = 32


        'ACTIONS


        If strObjekat = "rg" Then
            ' Each branch keeps this order: dispose the dialog, hide frm, then call the drawing
            ' routine, so neither window is up while the fitting is drawn. Dispose does not end
            ' this handler and the lines below still run. From here on they may use only locals
            ' and shared fields, never this form's controls.
            Me.Dispose()
            frm.Hide()
            ' rotacija, strTocka and strLejer are read from shared fields at the moment of the
            ' call. No handler in this form assigns them, so each drawing routine gets whatever
            ' those fields held before the click.
            Call Rg(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If
        ' Each fitting type is tested in its own If rather than ElseIf. Because the literals
        ' differ, at most one branch runs. When strObjekat matches none of them, nothing is
        ' disposed, hidden or drawn: the dialog stays open, frm is already enabled, and focus
        ' still moves to the CAD window.
        If strObjekat = "rotb" Then
            Me.Dispose()
            frm.Hide()
            Call RotBranche90_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If
        ' If strObjekat is Nothing, the VB = operator treats it as an empty string, so every test
        ' in the handler is False and the no-match path applies.
        If strObjekat = "rt" Then
            Me.Dispose()
            frm.Hide()
            Call Rt(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If


        ' The = test compares the whole string, not a prefix. So "brancheelbow" never matches this
        ' branch, and "branche45" never matches "rbranche45" or "dbranche45". Each key has to be
        ' spelled out in full in every handler.
        If strObjekat = "brancheelbow_1" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche45" Then
            Me.Dispose()
            frm.Hide()
            Call Branche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche90" Then
            Me.Dispose()
            frm.Hide()
            Call Branche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        ' Runs after the drawing routine returns, and also when no branch matched. Focus goes to
        ' the CAD main window whichever way the handler ends.
        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' 50 / 32 = 1.5625 for both kDNveci and kDNmanji, and kDN = 50 / 50 = 1.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        ' These distances are listed per size rather than scaled from the 32/32 set. For example,
        ' 8.9709 × kDNveci 1.5625 = 14.0170, not the 11.1211 used here. A new size therefore needs
        ' its own five values, not a multiplied copy.
        udaljenost5 = 11.1211
        udaljenost6 = 11.1211
        udaljenost7 = 18.6019
        udaljenost8 = 20.2067
        udaljenost9 = 1.2769
        kfb1 = 1
        kfb2 = 2
        kf1 = 1.08
        kf2 = 1.08
        ' In this handler frm is re-enabled after most of the factor block instead of first, as in
        ' Button1. The position does not matter, because nothing between the start of the handler
        ' and the branches reads frm. It only has to come before the branches.
        frm.Enabled = True
        kDNveci = 1.5625
        kDN = 1
        kDNmanji = 1.5625
        Dim strDN As String = "50/50"
        Dim pre_DN As Integer = 50
        Dim zd_DN As Integer = 50


        'ACTIONS


        If strObjekat = "rg" Then
            Me.Dispose()
            frm.Hide()
            Call Rg(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rotb" Then
            Me.Dispose()
            frm.Hide()
            Call RotBranche90_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rt" Then
            Me.Dispose()
            frm.Hide()
            Call Rt(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow_1" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche45" Then
            Me.Dispose()
            frm.Hide()
            Call Branche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche90" Then
            Me.Dispose()
            frm.Hide()
            Call Branche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        ' When a branch matched, this line runs after Me.Dispose. It uses only the Application
        ' class and no member of this form, so the disposed dialog is not touched.
        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)


    End Sub

    ''' <summary>
    ''' 75 / 32 = 2.34375 for both kDNveci and kDNmanji. kfb2 is 1 here, where the 32 and 50 pairs
    ''' use 2.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        udaljenost5 = 15.1114
        udaljenost6 = 15.1114
        udaljenost7 = 23.6665
        udaljenost8 = 25.7709
        udaljenost9 = 1.2543
        ' frm.Enabled sits between the distances and the factors here. As in Button2, only its
        ' position before the branches matters.
        frm.Enabled = True
        kf1 = 0.8
        kf2 = 0.8
        kfb1 = 1
        ' kfb2 = 1 at 75/75 is also the value the 125/75 pair uses. The 75/50 and 110/50 pairs
        ' keep the 2 of the 50/50 pair.
        kfb2 = 1
        kDNveci = 2.34375
        kDN = 1
        kDNmanji = 2.34375
        Dim strDN As String = "75/75"
        Dim pre_DN As Integer = 75
        Dim zd_DN As Integer = 75


        'ACTIONS


        If strObjekat = "rg" Then
            Me.Dispose()
            frm.Hide()
            Call Rg(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rotb" Then
            Me.Dispose()
            frm.Hide()
            Call RotBranche90_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rt" Then
            Me.Dispose()
            frm.Hide()
            Call Rt(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow_1" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche45" Then
            Me.Dispose()
            frm.Hide()
            Call Branche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche90" Then
            Me.Dispose()
            frm.Hide()
            Call Branche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)


    End Sub

    ''' <summary>
    ''' 110 / 32 = 3.4375. From this size upward both kfb flags are 0 and both kf factors are 0.6.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        frm.Enabled = True
        ' Several larger equal pairs reuse these distances scaled by DN / 110, to within 0.0001.
        ' Editing a value here does not change them, because each handler writes its own literals.
        udaljenost5 = 20.1017
        udaljenost6 = 20.1017
        udaljenost7 = 31.9186
        udaljenost8 = 32.83
        udaljenost9 = 3.6262
        ' Both kfb values are 0 for every equal pair from here up to 250/250. They are also both 0
        ' for the reducing pairs 125/110, 160/110, 160/125, 200/160 and 250/200, where both DNs
        ' are at least 110.
        kfb1 = 0
        kfb2 = 0
        kf1 = 0.6
        kf2 = 0.6
        kDNveci = 3.4375
        kDN = 1
        kDNmanji = 3.4375
        Dim strDN As String = "110/110"
        Dim pre_DN As Integer = 110
        Dim zd_DN As Integer = 110


        'ACTIONS


        If strObjekat = "rg" Then
            Me.Dispose()
            frm.Hide()
            Call Rg(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rotb" Then
            Me.Dispose()
            frm.Hide()
            Call RotBranche90_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rt" Then
            Me.Dispose()
            frm.Hide()
            Call Rt(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow_1" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche45" Then
            Me.Dispose()
            frm.Hide()
            Call Branche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche90" Then
            Me.Dispose()
            frm.Hide()
            Call Branche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)


    End Sub

    ''' <summary>
    ''' 125 / 32 = 3.90625 for both kDNveci and kDNmanji.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        frm.Enabled = True
        ' Each of udaljenost5 to udaljenost8 equals the 110/110 value times 125 / 110. For
        ' example, 20.1017 × 125 / 110 = 22.8428, 31.9186 × 125 / 110 = 36.2711 and 32.83 × 125 /
        ' 110 = 37.3068, all to four decimals.
        udaljenost5 = 22.8428
        udaljenost6 = 22.8428
        udaljenost7 = 36.2711
        udaljenost8 = 37.3068
        udaljenost9 = 4.1208
        kfb1 = 0
        kfb2 = 0
        kf1 = 0.6
        kf2 = 0.6
        kDNveci = 3.90625
        kDN = 1
        kDNmanji = 3.90625
        Dim strDN As String = "125/125"
        Dim pre_DN As Integer = 125
        Dim zd_DN As Integer = 125


        'ACTIONS


        If strObjekat = "rg" Then
            Me.Dispose()
            frm.Hide()
            Call Rg(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rotb" Then
            Me.Dispose()
            frm.Hide()
            Call RotBranche90_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rt" Then
            Me.Dispose()
            frm.Hide()
            Call Rt(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow_1" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche45" Then
            Me.Dispose()
            frm.Hide()
            Call Branche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche90" Then
            Me.Dispose()
            frm.Hide()
            Call Branche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' 160 / 32 = 5 for both kDNveci and kDNmanji.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        frm.Enabled = True
        ' udaljenost5, udaljenost6 and udaljenost7 are the 110/110 values times 160 / 110. For
        ' example, 20.1017 × 160 / 110 = 29.2388 and 31.9186 × 160 / 110 = 46.427.
        udaljenost5 = 29.2388
        udaljenost6 = 29.2388
        udaljenost7 = 46.427
        udaljenost8 = 47.7572
        udaljenost9 = 5.2746
        kfb1 = 0
        kfb2 = 0
        kf1 = 0.6
        kf2 = 0.6
        kDNveci = 5
        kDN = 1
        kDNmanji = 5
        Dim strDN As String = "160/160"
        Dim pre_DN As Integer = 160
        Dim zd_DN As Integer = 160


        'ACTIONS


        If strObjekat = "rg" Then
            Me.Dispose()
            frm.Hide()
            Call Rg(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rotb" Then
            Me.Dispose()
            frm.Hide()
            Call RotBranche90_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rt" Then
            Me.Dispose()
            frm.Hide()
            Call Rt(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow_1" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche45" Then
            Me.Dispose()
            frm.Hide()
            Call Branche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche90" Then
            Me.Dispose()
            frm.Hide()
            Call Branche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)


    End Sub

    ''' <summary>
    ''' 200 / 32 = 6.25 for both kDNveci and kDNmanji.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click

        frm.Enabled = True
        ' The distances here match the 110/110 values times 200 / 110 to four decimals: 20.1017 ×
        ' 200 / 110 = 36.5485, 31.9186 × 200 / 110 = 58.0338 and 32.83 × 200 / 110 = 59.6909.
        udaljenost5 = 36.5485
        udaljenost6 = 36.5485
        udaljenost7 = 58.0338
        udaljenost8 = 59.6909
        udaljenost9 = 6.5932
        kfb1 = 0
        kfb2 = 0
        kf1 = 0.6
        kf2 = 0.6
        kDNveci = 6.25
        kDN = 1
        kDNmanji = 6.25
        Dim strDN As String = "200/200"
        Dim pre_DN As Integer = 200
        Dim zd_DN As Integer = 200


        'ACTIONS


        If strObjekat = "rg" Then
            Me.Dispose()
            frm.Hide()
            Call Rg(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rotb" Then
            Me.Dispose()
            frm.Hide()
            Call RotBranche90_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rt" Then
            Me.Dispose()
            frm.Hide()
            Call Rt(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow_1" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche45" Then
            Me.Dispose()
            frm.Hide()
            Call Branche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche90" Then
            Me.Dispose()
            frm.Hide()
            Call Branche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' 250 / 32 = 7.8125 for both kDNveci and kDNmanji.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click

        frm.Enabled = True
        ' udaljenost5 to udaljenost8 agree with the 110/110 values times 250 / 110 to within
        ' 0.0001. For example, 32.83 × 250 / 110 = 74.6136 and 20.1017 × 250 / 110 = 45.6857
        ' against 45.6856 here.
        udaljenost5 = 45.6856
        udaljenost6 = 45.6856
        udaljenost7 = 72.5422
        udaljenost8 = 74.6136
        udaljenost9 = 8.2415
        kfb1 = 0
        kfb2 = 0
        kf1 = 0.6
        kf2 = 0.6
        kDNveci = 7.8125
        kDN = 1
        kDNmanji = 7.8125
        Dim strDN As String = "250/250"
        Dim pre_DN As Integer = 250
        Dim zd_DN As Integer = 250


        'ACTIONS


        If strObjekat = "rg" Then
            Me.Dispose()
            frm.Hide()
            Call Rg(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rotb" Then
            Me.Dispose()
            frm.Hide()
            Call RotBranche90_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "rt" Then
            Me.Dispose()
            frm.Hide()
            Call Rt(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow_1" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche45" Then
            Me.Dispose()
            frm.Hide()
            Call Branche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche90" Then
            Me.Dispose()
            frm.Hide()
            Call Branche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' Rule for reducing pairs, which all the handlers below follow: kDNveci = pre_DN / 32,
    ''' kDNmanji = zd_DN / 32, and kDN = pre_DN / zd_DN = kDNveci / kDNmanji. Here 50 / 32 = 1.5625,
    ''' 32 / 32 = 1, and kDN = 1.5625 / 1 = 1.5625.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click

        frm.Enabled = True
        ' udaljenost5, udaljenost6 and udaljenost8 are the 32/32 values plus 0.9: 8.9709 + 0.9 =
        ' 9.8709 and 16.6337 + 0.9 = 17.5337. udaljenost7 does not take the same offset, since
        ' 16.3275 − 15.465 = 0.8625.
        udaljenost5 = 9.8709
        udaljenost6 = 9.8709
        udaljenost7 = 16.3275
        udaljenost8 = 17.5337
        ' The same value is set for every fitting type. This handler does not vary the factors by
        ' strObjekat.
        udaljenost9 = 1.2543
        kfb1 = 1
        ' kfb2 = 2 is the value of the 32/32 pair, the smaller DN here.
        kfb2 = 2
        ' kf1 takes the value the equal pair of the larger DN uses (1.08 for 50), and kf2 the
        ' value for the smaller DN (1.5 for 32). kfb1 likewise follows the larger DN: 1 up to 75
        ' and 0 from 110 upward. Every reducing pair below keeps this pattern.
        kf1 = 1.08
        kf2 = 1.5
        kDNveci = 1.5625
        kDN = 1.5625
        kDNmanji = 1
        Dim strDN As String = "50/32"
        Dim pre_DN As Integer = 50
        Dim zd_DN As Integer = 32


        'ACTIONS

        If strObjekat = "rg" Then
            Me.Dispose()
            frm.Hide()
            Call Rg(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rotb" Then
            Me.Dispose()
            frm.Hide()
            Call RotBranche90_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rt" Then
            Me.Dispose()
            frm.Hide()
            Call Rt(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow_1" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche45" Then
            Me.Dispose()
            frm.Hide()
            Call Branche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche90" Then
            Me.Dispose()
            frm.Hide()
            Call Branche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)


    End Sub

    ''' <summary>
    ''' kDN = 75 / 50 = 1.5 and kDNmanji = 50 / 32 = 1.5625. Check: 2.34375 / 1.5625 = 1.5.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click

        frm.Enabled = True
        ' udaljenost5, udaljenost6 and udaljenost8 are the 50/50 values plus 1.25: 11.1211 + 1.25
        ' = 12.3711 and 20.2067 + 1.25 = 21.4567.
        udaljenost5 = 12.3711
        udaljenost6 = 12.3711
        udaljenost7 = 19.5519
        udaljenost8 = 21.4567
        udaljenost9 = 2.2269
        kfb1 = 1
        ' kfb1 = 1 follows the 75/75 pair, but kfb2 = 2 is the 50/50 value, not the 1 that 75/75
        ' uses. So the two flags can differ within one pair.
        kfb2 = 2
        kf1 = 0.8
        kf2 = 1.08
        kDNveci = 2.34375
        kDN = 1.5
        kDNmanji = 1.5625
        Dim strDN As String = "75/50"
        Dim pre_DN As Integer = 75
        Dim zd_DN As Integer = 50


        'ACTIONS


        If strObjekat = "rg" Then
            Me.Dispose()
            frm.Hide()
            Call Rg(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rotb" Then
            Me.Dispose()
            frm.Hide()
            Call RotBranche90_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rt" Then
            Me.Dispose()
            frm.Hide()
            Call Rt(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow_1" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche45" Then
            Me.Dispose()
            frm.Hide()
            Call Branche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche90" Then
            Me.Dispose()
            frm.Hide()
            Call Branche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)


    End Sub

    ''' <summary>
    ''' kDN = 110 / 50 = 2.2, which equals 3.4375 / 1.5625. kfb1 is 0 because the larger DN is 110.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click

        frm.Enabled = True
        ' The same 50/50 base as in the 75/50 pair, here plus 3: 11.1211 + 3 = 14.1211 and 20.2067
        ' + 3 = 23.2067. udaljenost7 is 22.6894, which is 18.6019 + 4.0875, so it has its own
        ' offset.
        udaljenost5 = 14.1211
        udaljenost6 = 14.1211
        udaljenost7 = 22.6894
        udaljenost8 = 23.2067
        udaljenost9 = 5.3644
        kfb1 = 0
        ' kfb2 = 2 is the 50/50 value, the same as in the 50/32 pair, while kfb1 = 0 comes from
        ' the 110 side.
        kfb2 = 2
        kf1 = 0.6
        kf2 = 1.08
        kDNveci = 3.4375
        kDN = 2.2
        kDNmanji = 1.5625
        Dim strDN As String = "110/50"
        Dim pre_DN As Integer = 110
        Dim zd_DN As Integer = 50


        'ACTIONS

        If strObjekat = "rg" Then
            Me.Dispose()
            frm.Hide()
            Call Rg(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rotb" Then
            Me.Dispose()
            frm.Hide()
            Call RotBranche90_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rt" Then
            Me.Dispose()
            frm.Hide()
            Call Rt(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow_1" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche45" Then
            Me.Dispose()
            frm.Hide()
            Call Branche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche90" Then
            Me.Dispose()
            frm.Hide()
            Call Branche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' 110 / 32 = 3.4375 for kDNveci and 75 / 32 = 2.34375 for kDNmanji. kDN is 3.4375 / 2.34375,
    ''' which is the same as 110 / 75.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click

        frm.Enabled = True
        udaljenost5 = 16.1985
        udaljenost6 = 16.1985
        udaljenost7 = 26.1411
        udaljenost8 = 26.9394
        udaljenost9 = 5.0547
        kfb1 = 0
        kfb2 = 1.5
        kf1 = 0.6
        kf2 = 0.8
        kDNveci = 3.4375
        ' The full double of 110 / 75 = 1.4666… is used. A shortened literal would change the
        ' ratio slightly.
        kDN = 1.4666666666666666
        kDNmanji = 2.34375

        'ACTIONS
        Dim strDN As String = "110/75"
        ' The size values are declared after the factors here but still before any branch. Only
        ' the order relative to the calls matters.
        Dim pre_DN As Integer = 110
        Dim zd_DN As Integer = 75

        If strObjekat = "rg" Then
            Me.Dispose()
            frm.Hide()
            Call Rg(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rotb" Then
            Me.Dispose()
            frm.Hide()
            Call RotBranche90_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rt" Then
            Me.Dispose()
            frm.Hide()
            Call Rt(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow_1" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche45" Then
            Me.Dispose()
            frm.Hide()
            Call Branche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche90" Then
            Me.Dispose()
            frm.Hide()
            Call Branche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' kDNveci = 125 / 32 = 3.90625 and kDNmanji = 75 / 32 = 2.34375. kfb1 is 0 and kf1 is 0.6
    ''' because the larger DN is above 75.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click

        frm.Enabled = True
        ' udaljenost5 and udaljenost6 are the 75/75 value plus 2.5: 15.1114 + 2.5 = 17.6114.
        udaljenost5 = 17.6114
        udaljenost6 = 17.6114
        udaljenost7 = 28.229
        udaljenost8 = 28.4337
        udaljenost9 = 5.8168
        kfb1 = 0
        ' kfb2 = 1 is the 75/75 value, matching the smaller DN of this pair.
        kfb2 = 1
        kf1 = 0.6
        kf2 = 0.8
        kDNveci = 3.90625
        ' 125 / 75 = 1.6666…, also equal to 3.90625 / 2.34375.
        kDN = 1.6666666666666667
        kDNmanji = 2.34375


        'ACTIONS
        Dim strDN As String = "125/75"
        Dim pre_DN As Integer = 125
        Dim zd_DN As Integer = 75

        If strObjekat = "rg" Then
            Me.Dispose()
            frm.Hide()
            Call Rg(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rotb" Then
            Me.Dispose()
            frm.Hide()
            Call RotBranche90_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rt" Then
            Me.Dispose()
            frm.Hide()
            Call Rt(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow_1" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche45" Then
            Me.Dispose()
            frm.Hide()
            Call Branche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche90" Then
            Me.Dispose()
            frm.Hide()
            Call Branche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)


    End Sub

    ''' <summary>
    ''' kDNveci = 125 / 32 = 3.90625 and kDNmanji = 110 / 32 = 3.4375. Both DNs are at least 110, so
    ''' every kfb and kf value takes the large-size setting.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click

        frm.Enabled = True
        ' udaljenost5, udaljenost6 and udaljenost8 are the 110/110 values plus 0.75: 20.1017 +
        ' 0.75 = 20.8517 and 32.83 + 0.75 = 33.58.
        udaljenost5 = 20.8517
        udaljenost6 = 20.8517
        udaljenost7 = 33.3436
        udaljenost8 = 33.58
        udaljenost9 = 5.0512
        ' kfb1, kfb2, kf1 and kf2 are 0, 0, 0.6 and 0.6 for this pair and for 160/110, 160/125,
        ' 200/160 and 250/200. Among these pairs only the distances and the DN factors differ.
        kfb1 = 0
        kfb2 = 0
        kf1 = 0.6
        kf2 = 0.6
        kDNveci = 3.90625
        ' 125 / 110 = 1.13636…, also equal to 3.90625 / 3.4375.
        kDN = 1.1363636363636365
        kDNmanji = 3.4375

        'ACTIONS
        Dim strDN As String = "125/110"
        Dim pre_DN As Integer = 125
        Dim zd_DN As Integer = 110

        If strObjekat = "rg" Then
            Me.Dispose()
            frm.Hide()
            Call Rg(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rotb" Then
            Me.Dispose()
            frm.Hide()
            Call RotBranche90_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rt" Then
            Me.Dispose()
            frm.Hide()
            Call Rt(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow_1" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche45" Then
            Me.Dispose()
            frm.Hide()
            Call Branche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche90" Then
            Me.Dispose()
            frm.Hide()
            Call Branche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)


    End Sub

    ''' <summary>
    ''' kDNveci = 160 / 32 = 5 and kDNmanji = 110 / 32 = 3.4375.
    ''' </summary>
    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click

        frm.Enabled = True
        ' udaljenost5, udaljenost6 and udaljenost8 are the 110/110 values plus 2.5: 20.1017 + 2.5
        ' = 22.6017 and 32.83 + 2.5 = 35.33.
        udaljenost5 = 22.6017
        udaljenost6 = 22.6017
        udaljenost7 = 36.6686
        udaljenost8 = 35.3300
        udaljenost9 = 8.3762
        kfb1 = 0
        kfb2 = 0
        kf1 = 0.6
        kf2 = 0.6
        kDNveci = 5
        ' 160 / 110 = 1.4545…, also equal to 5 / 3.4375.
        kDN = 1.4545454545454546
        kDNmanji = 3.4375

        'ACTIONS
        Dim strDN As String = "160/110"
        Dim pre_DN As Integer = 160
        Dim zd_DN As Integer = 110

        If strObjekat = "rg" Then
            Me.Dispose()
            frm.Hide()
            Call Rg(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rotb" Then
            Me.Dispose()
            frm.Hide()
            Call RotBranche90_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rt" Then
            Me.Dispose()
            frm.Hide()
            Call Rt(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow_1" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche45" Then
            Me.Dispose()
            frm.Hide()
            Call Branche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche90" Then
            Me.Dispose()
            frm.Hide()
            Call Branche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' kDNveci = 160 / 32 = 5 and kDNmanji = 125 / 32 = 3.90625.
    ''' </summary>
    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click

        frm.Enabled = True
        ' udaljenost5, udaljenost6 and udaljenost8 are the 125/125 values plus 1.75: 22.8428 +
        ' 1.75 = 24.5928 and 37.3068 + 1.75 = 39.0568.
        udaljenost5 = 24.5928
        udaljenost6 = 24.5928
        udaljenost7 = 39.5961
        udaljenost8 = 39.0568
        udaljenost9 = 7.4458
        kfb1 = 0
        kfb2 = 0
        kf1 = 0.6
        kf2 = 0.6
        kDNveci = 5
        ' 160 / 125 = 1.28, also equal to 5 / 3.90625.
        kDN = 1.28
        kDNmanji = 3.90625

        'ACTIONS
        Dim strDN As String = "160/125"
        Dim pre_DN As Integer = 160
        Dim zd_DN As Integer = 125

        If strObjekat = "rg" Then
            Me.Dispose()
            frm.Hide()
            Call Rg(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rotb" Then
            Me.Dispose()
            frm.Hide()
            Call RotBranche90_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rt" Then
            Me.Dispose()
            frm.Hide()
            Call Rt(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow_1" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche45" Then
            Me.Dispose()
            frm.Hide()
            Call Branche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche90" Then
            Me.Dispose()
            frm.Hide()
            Call Branche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' kDNveci = 200 / 32 = 6.25 and kDNmanji = 160 / 32 = 5.
    ''' </summary>
    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click

        frm.Enabled = True
        udaljenost5 = 31.2389
        udaljenost6 = 31.2387
        udaljenost7 = 50.2271
        udaljenost8 = 49.7526
        udaljenost9 = 9.0754
        kfb1 = 0
        kfb2 = 0
        kf1 = 0.6
        kf2 = 0.6
        kDNveci = 6.25
        ' 200 / 160 = 1.25, also equal to 6.25 / 5.
        kDN = 1.25
        kDNmanji = 5

        'ACTIONS
        Dim strDN As String = "200/160"
        Dim pre_DN As Integer = 200
        Dim zd_DN As Integer = 160

        If strObjekat = "rg" Then
            Me.Dispose()
            frm.Hide()
            Call Rg(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rotb" Then
            Me.Dispose()
            frm.Hide()
            Call RotBranche90_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rt" Then
            Me.Dispose()
            frm.Hide()
            Call Rt(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow_1" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche45" Then
            Me.Dispose()
            frm.Hide()
            Call Branche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche90" Then
            Me.Dispose()
            frm.Hide()
            Call Branche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' kDNveci = 250 / 32 = 7.8125 and kDNmanji = 200 / 32 = 6.25. This is the largest pair, and no
    ''' default or material label is set for Button18 in Form3_Load.
    ''' </summary>
    Private Sub Button18_Click(sender As Object, e As EventArgs) Handles Button18.Click

        frm.Enabled = True
        udaljenost5 = 39.0487
        udaljenost6 = 39.0484
        udaljenost7 = 62.7838
        udaljenost8 = 62.1909
        udaljenost9 = 11.3432
        kfb1 = 0
        kfb2 = 0
        kf1 = 0.6
        kf2 = 0.6
        kDNveci = 7.8125
        ' 250 / 200 = 1.25, the same kDN as the 200/160 pair. kDN alone does not tell these two
        ' apart; kDNveci and kDNmanji do.
        kDN = 1.25
        kDNmanji = 6.25
        Dim strDN As String = "250/200"
        Dim pre_DN As Integer = 250
        Dim zd_DN As Integer = 200

        'ACTIONS
        If strObjekat = "rg" Then
            Me.Dispose()
            frm.Hide()
            Call Rg(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rotb" Then
            Me.Dispose()
            frm.Hide()
            Call RotBranche90_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rt" Then
            Me.Dispose()
            frm.Hide()
            Call Rt(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "brancheelbow_1" Then
            Me.Dispose()
            frm.Hide()
            Call BrancheElbow_1(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche45" Then
            Me.Dispose()
            frm.Hide()
            Call Branche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "branche90" Then
            Me.Dispose()
            frm.Hide()
            Call Branche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "rbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call ReverseBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche90" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche90(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dbranche45" Then
            Me.Dispose()
            frm.Hide()
            Call DoubleBranche45(strDN, pre_DN, zd_DN, rotacija, strTocka, strLejer)
        End If

        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)


    End Sub

    ''' <summary>
    ''' Cancel path. No factor is assigned and nothing is drawn, so the shared factor fields keep
    ''' whatever the last size pick left in them. The designer turns the control box off, so there
    ''' is no title-bar close button, and this button is the way out without drawing. frm is
    ''' re-enabled here just as in the size handlers.
    ''' </summary>
    Private Sub Button19_Click(sender As Object, e As EventArgs) Handles Button19.Click

        'Storno button

        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)
        ' frm is enabled before Dispose, so the re-enable still happens even though nothing else
        ' runs after the dialog goes.
        frm.Enabled = True
        ' The order differs from the size handlers. Focus goes to the CAD window first, then frm
        ' is enabled, then the dialog is disposed. frm is not hidden on this path, so it stays as
        ' visible as it was.
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Runs on every activation, not only the first. Load, Activated and Shown fire in that order,
    ''' so on first display the screen placement in Form3_Shown wins. Any later reactivation moves
    ''' the dialog back over frm: centred on frm horizontally and 75 pixels below frm's top edge.
    ''' The divisions with / give Double values, which are converted to Integer for Point with
    ''' half-to-even rounding. Example: frm at X = 100 and 600 wide, with this dialog 900 wide,
    ''' gives X = 100 + 300 - 450 = -50, so a dialog wider than frm overhangs it on both sides.
    ''' </summary>
    Private Sub Form3_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        ' frm's position is read again on each activation, so if frm has moved since the last one,
        ' the dialog follows it.
        Me.Location = New Point(frm.Location.X + frm.Width / 2 - (Me.Width / 2), frm.Location.Y + 75)

    End Sub

    ''' <summary>
    ''' Labels are first reset to the default set, then overwritten for the two named materials.
    ''' Button1, Button5, Button7, Button8 and Button18 are never touched here, so they keep their
    ''' designer text for every material. Only the labels change. The click handlers pass the same
    ''' strDN, DN integers and factors whatever Mat_kan is, so "DN 80/80" under SML still sends
    ''' "75/75" and 75.
    ''' </summary>
    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Each default label is "DN " followed by exactly the strDN its handler sends. For
        ' example, Button12 reads "DN 110/75" and sends "110/75", so these defaults are the one
        ' label set that matches the values passed to the drawing routines.
        Button2.Text = "DN 50/50"
        Button3.Text = "DN 75/75"
        Button4.Text = "DN 110/110"
        Button6.Text = "DN 160/160"
        Button9.Text = "DN 50/32"
        Button10.Text = "DN 75/50"
        Button11.Text = "DN 110/50"
        Button12.Text = "DN 110/75"
        Button13.Text = "DN 125/75"
        Button14.Text = "DN 125/110"
        Button15.Text = "DN 160/110"
        Button16.Text = "DN 160/125"
        Button17.Text = "DN 200/160"

        ' Any Mat_kan other than "SML" or "As" keeps the default labels set above.
        If Mat_kan = "SML" Then
            ' If Mat_kan is Nothing, = treats it as an empty string, so neither this block nor the
            ' As block runs and the defaults stay. Here Button2 and Button9 are set to the same
            ' text the defaults already gave them.
            Button2.Text = "DN 50/50"
            Button3.Text = "DN 80/80"
            Button4.Text = "DN 100/100"
            Button6.Text = "DN 150/150"
            Button9.Text = "DN 50/32"
            Button10.Text = "DN 80/50"
            Button11.Text = "DN 100/50"
            Button12.Text = "DN 100/80"
            Button13.Text = "DN 125/80"
            Button14.Text = "DN 125/100"
            Button15.Text = "DN 150/100"
            Button16.Text = "DN 150/125"
            Button17.Text = "DN 200/150"
        End If

        ' Button14 reads "DN 125/100" for both SML and As, and Button15 to Button17 are also the
        ' same in both lists.
        If Mat_kan = "As" Then
            ' Under As, Button9 reads "DN 56/32", but its handler still sets kDNveci = 50 / 32 =
            ' 1.5625, not 56 / 32 = 1.75, and passes 50 as pre_DN.
            Button2.Text = "DN 56/56"
            Button3.Text = "DN 70/70"
            Button4.Text = "DN 100/100"
            Button6.Text = "DN 150/150"
            Button9.Text = "DN 56/32"
            Button10.Text = "DN 70/56"
            Button11.Text = "DN 100/56"
            Button12.Text = "DN 100/70"
            Button13.Text = "DN 125/70"
            Button14.Text = "DN 125/100"
            Button15.Text = "DN 150/100"
            Button16.Text = "DN 150/125"
            Button17.Text = "DN 200/150"
        End If

    End Sub

    ''' <summary>
    ''' Button19 gets its image here, once the form is shown, as a resized copy of the zatvori
    ''' resource with 30 passed as the size. The designer's ImageList image is replaced.
    ''' </summary>
    Private Sub Form3_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        ' The resource is read on every show because the dialog is disposed each time it closes.
        Dim myImage As Image = My.Resources.zatvori

        Button19.Image = ResizeImageForButton(myImage, Button19, 30)
        ' Set in code together with the image, since the resized image replaces the designer's
        ' ImageList setting on Button19.
        Button19.ImageAlign = ContentAlignment.MiddleCenter
        Button19.TextImageRelation = TextImageRelation.ImageBeforeText

        Dim scr As Screen
        'Center the form on the screen that it is rendered on.

        Dim regval2 As String = "0"


        ' With Nothing passed as the default, GetValue returns Nothing whether the key or only the
        ' value is missing. In that case regval2 stays "0" and the loop below matches no screen
        ' unless one has that device name. The value is read a second time here rather than reused
        ' from the test.
        If Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing) IsNot Nothing Then
            ' GetValue returns an Object, and assigning it to the String converts it. A numeric
            ' registry value therefore becomes its decimal text before it is compared with the
            ' device names.
            regval2 = Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing)
        End If

        ' The stored text is compared with each screen's device name exactly. The first match
        ' wins. With no match the form keeps the place that Form3_Activated gave it.
        For Each scr In Screen.AllScreens
            If scr.DeviceName.ToString = regval2 Then
                Me.StartPosition = FormStartPosition.Manual
                ' Example: a working area of 1920 x 1040 and a form of 906 x 395 give w = 960 -
                ' 453 = 507 and h = 520 - 197.5 = 322.5. Half-to-even rounding stores h as 322.
                Dim h As Integer = scr.WorkingArea.Height / 2 - Me.Height / 2
                ' w and h are offsets inside the working area, not screen coordinates. On a screen
                ' whose working area starts at (1920, 0), the example values w = 507 and h = 322
                ' put the form at (2427, 322).
                Dim w As Integer = scr.WorkingArea.Width / 2 - Me.Width / 2
                ' The offset is computed from the working-area size and added to the working
                ' area's origin.
                Me.Location = scr.WorkingArea.Location + New Size(w, h)
                Exit For
            End If
        Next

    End Sub


End Class
