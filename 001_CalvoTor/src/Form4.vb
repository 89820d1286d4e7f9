' Dialog offering a fixed set of pipe reducer sizes; each size button writes shared coefficients
' (kfb1, kfb2, kf1, kf2, kDNveci, kDN, kDNmanji) into outer-scope variables and, when strObjekat
' is "reduction", closes itself, hides the owning form frm and calls Reduction with the size
' label, both DN values and the stored rotacija, strTocka and strLejer. The coefficients must be
' set before Reduction is called, because they reach it only through shared state. Load picks
' button captions from Mat_kan, while Activated and Shown place the dialog either below frm or
' centred on a monitor named in the registry. Every button handler re-enables frm and returns
' focus to the AutoCAD main window.
Imports Microsoft.Win32
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

Public Class Form4
    ''' <summary>
    ''' Every size button follows this pattern: re-enable frm, set the coefficients, then draw only
    ''' if strObjekat is "reduction"; otherwise the dialog stays open with the new values already
    ''' stored. Here kDN is the larger DN over the smaller (50/40 = 1.25), and kDNveci and kDNmanji
    ''' are each DN divided by 32 (50/32 = 1.5625, 40/32 = 1.25).
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        frm.Enabled = True

        ' kfb1 and kfb2 are 1 for the three smallest sizes (40/32, 50/40, 75/50) and 0 for every
        ' larger size.
        kfb1 = 1.0#
        kfb2 = 1.0#

        kf1 = 1.08
        kf2 = 1.3
        kDNveci = 1.5625
        kDN = 1.25
        kDNmanji = 1.25

        Dim dimName As String = "DN 50/40"
        Dim DNveci As Integer = 50
        Dim DNManji As Integer = 40
        If strObjekat = "reduction" Then
            ' Disposing this dialog and hiding frm before the call means neither form is visible
            ' while Reduction runs.
            Me.Dispose()
            frm.Hide()
            Reduction(dimName, DNveci, DNManji, rotacija, strTocka, strLejer)

        End If
        ' Runs whether or not a reduction was drawn, handing keyboard focus back to the AutoCAD
        ' main window.
        SetFocus(AcApp.MainWindow.Handle)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        frm.Enabled = True

        kfb1 = 1.0#
        kfb2 = 1.0#

        kf1 = 1.3
        kf2 = 1.5
        kDNveci = 1.25
        kDN = 1.25
        kDNmanji = 1

        Dim dimName As String = "DN 40/32"
        Dim DNveci As Integer = 40
        Dim DNManji As Integer = 32
        If strObjekat = "reduction" Then
            Me.Dispose()
            frm.Hide()
            Reduction(dimName, DNveci, DNManji, rotacija, strTocka, strLejer)
        End If
        SetFocus(AcApp.MainWindow.Handle)

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        frm.Enabled = True

        kfb1 = 1.0#
        kfb2 = 1.0#

        kf1 = 0.8
        kf2 = 1.08
        kDNveci = 2.34375
        ' Same ratio rule: 75/50 = 1.5, with kDNveci = 75/32 = 2.34375 and kDNmanji = 50/32 =
        ' 1.5625.
        kDN = 1.5
        kDNmanji = 1.5625

        Dim dimName As String = "DN 75/50"
        Dim DNveci As Integer = 75
        Dim DNManji As Integer = 50
        If strObjekat = "reduction" Then
            Me.Dispose()
            frm.Hide()
            Reduction(dimName, DNveci, DNManji, rotacija, strTocka, strLejer)

        End If
        SetFocus(AcApp.MainWindow.Handle)
    End Sub

    ''' <summary>
    ''' Close button: it re-enables frm without touching any coefficient, so values from an earlier
    ''' choice remain in the shared variables.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        SetFocus(AcApp.MainWindow.Handle)
        frm.Enabled = True
        Me.Dispose()

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        frm.Enabled = True

        kfb1 = 0.0#
        kfb2 = 0.0#

        kf1 = 0.6
        kf2 = 0.8
        kDNveci = 3.4375
        ' kDN holds the repeating decimal of 110/75; 125/110 and 160/110 below follow the same
        ' rule.
        kDN = 1.4666666666666666
        kDNmanji = 2.34375

        Dim dimName As String = "DN 110/75"
        Dim DNveci As Integer = 110
        Dim DNManji As Integer = 75
        If strObjekat = "reduction" Then
            Me.Dispose()
            frm.Hide()
            Reduction(dimName, DNveci, DNManji, rotacija, strTocka, strLejer)

        End If
        SetFocus(AcApp.MainWindow.Handle)
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        frm.Enabled = True

        kfb1 = 0.0#
        kfb2 = 0.0#

        kf1 = 0.6
        kf2 = 0.6
        kDNveci = 3.90625
        kDN = 1.1363636363636365
        kDNmanji = 3.4375

        Dim dimName As String = "DN 125/110"
        Dim DNveci As Integer = 125
        Dim DNManji As Integer = 110
        If strObjekat = "reduction" Then
            Me.Dispose()
            frm.Hide()
            Reduction(dimName, DNveci, DNManji, rotacija, strTocka, strLejer)

        End If
        SetFocus(AcApp.MainWindow.Handle)
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        frm.Enabled = True

        kfb1 = 0.0#
        kfb2 = 0.0#

        kf1 = 0.6
        kf2 = 0.6
        kDNveci = 5.0
        kDN = 1.28
        kDNmanji = 3.90625

        Dim dimName As String = "DN 160/125"
        Dim DNveci As Integer = 160
        Dim DNManji As Integer = 125
        If strObjekat = "reduction" Then
            Me.Dispose()
            frm.Hide()
            Reduction(dimName, DNveci, DNManji, rotacija, strTocka, strLejer)

        End If
        SetFocus(AcApp.MainWindow.Handle)
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        frm.Enabled = True

        kfb1 = 0.0#
        kfb2 = 0.0#

        kf1 = 0.6
        kf2 = 0.6
        ' 200/32 = 6.25 and 160/32 = 5, matching the divide-by-32 rule for both DN values.
        kDNveci = 6.25
        kDN = 1.25
        kDNmanji = 5.0

        Dim dimName As String = "DN 200/160"
        Dim DNveci As Integer = 200
        Dim DNManji As Integer = 160

        If strObjekat = "reduction" Then
            Me.Dispose()
            frm.Hide()
            Reduction(dimName, DNveci, DNManji, rotacija, strTocka, strLejer)

        End If
        SetFocus(AcApp.MainWindow.Handle)
    End Sub

    ''' <summary>
    ''' Runs on every activation, not only the first, so the dialog returns beside frm each time it
    ''' regains focus. Example: frm at X = 100 with width 800 and this form 400 wide gives x = 100 +
    ''' 400 - 200 = 300, and y sits 80 pixels below frm's top edge.
    ''' </summary>
    Private Sub Form4_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Dim x As Integer
        Dim y As Integer

        ' CInt rounds a .5 result to the nearest even integer, so an odd width difference can move
        ' the dialog by one pixel.
        x = CInt(frm.Location.X + (frm.Width / 2) - Me.Width / 2)
        y = frm.Location.Y + 80
        Me.Location = New System.Drawing.Point(x, y)
    End Sub

    ''' <summary>
    ''' The default captions match the DN values the click handlers send; Mat_kan "SML" or "As"
    ''' replaces only the button Text, and any other value keeps the first set.
    ''' </summary>
    Private Sub Form4_Load(sender As Object, e As EventArgs) Handles Me.Load
        Button1.Text = "DN 40/32"
        Button2.Text = "DN 50/40"
        Button3.Text = "DN 75/50"
        Button4.Text = "DN 110/75"
        Button5.Text = "DN 125/110"
        Button6.Text = "DN 160/125"
        Button7.Text = "DN 200/160"
        Button9.Text = "DN 110/50"
        Button10.Text = "DN 160/110"
        If Mat_kan = "SML" Then
            Button1.Text = "DN 40/32"
            Button2.Text = "DN 50/40"
            Button3.Text = "DN 80/50"
            Button4.Text = "DN 100/80"
            Button5.Text = "DN 125/100"
            Button6.Text = "DN 150/125"
            Button7.Text = "DN 200/150"
            Button9.Text = "DN 100/50"
            Button10.Text = "DN 150/100"
        End If

        If Mat_kan = "As" Then
            Button1.Text = "DN 40/32"
            Button2.Text = "DN 56/40"
            Button3.Text = "DN 70/56"
            Button4.Text = "DN 100/70"
            Button5.Text = "DN 125/100"
            Button6.Text = "DN 150/125"
            Button7.Text = "DN 200/150"
            Button9.Text = "DN 100/56"
            Button10.Text = "DN 150/100"
        End If

    End Sub

    ''' <summary>
    ''' kf1 and kf2 are set before kfb1 and kfb2 here, which makes no difference since nothing reads
    ''' them in this handler. kDN = 110/50 = 2.2 and kDNmanji = 50/32 = 1.5625.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        frm.Enabled = True

        kf1 = 0.6
        kf2 = 1.08
        kfb1 = 0.0#
        kfb2 = 0.0#
        kDNveci = 3.4375
        kDN = 2.2
        kDNmanji = 1.5625

        Dim dimName As String = "DN 110/50"
        Dim DNveci As Integer = 110
        Dim DNmanji As Integer = 50

        If strObjekat = "reduction" Then
            Me.Dispose()
            frm.Hide()
            Reduction(dimName, DNveci, DNmanji, rotacija, strTocka, strLejer)

        End If
        SetFocus(AcApp.MainWindow.Handle)
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        frm.Enabled = True

        kfb1 = 0.0#
        kfb2 = 0.0#

        kf1 = 0.6
        kf2 = 0.6
        kDNveci = 5.0
        kDN = 1.4545454545454546
        kDNmanji = 3.4375

        Dim dimName As String = "DN 160/110"
        Dim DNveci As Integer = 160
        Dim DNManji As Integer = 110
        If strObjekat = "reduction" Then
            Me.Dispose()
            frm.Hide()
            Reduction(dimName, DNveci, DNManji, rotacija, strTocka, strLejer)
        End If
        SetFocus(AcApp.MainWindow.Handle)
    End Sub

    ''' <summary>
    ''' Shown fires after the first Activated, so when the registry names a connected screen this
    ''' placement replaces the one beside frm for the first display; later activations move the
    ''' dialog back beside frm.
    ''' </summary>
    Private Sub Form4_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim closeImage As Image = My.Resources.zatvori
        Button8.Image = ResizeImageForButton(closeImage, Button8, 30)
        Button8.ImageAlign = ContentAlignment.MiddleCenter
        Button8.TextImageRelation = TextImageRelation.ImageBeforeText


        Dim Screen As System.Windows.Forms.Screen
        Dim Screen_Name As String = "0"

        ' The value is read once to test that it exists and again to take it; when it is absent
        ' Screen_Name stays "0".
        If Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing) IsNot Nothing Then
            Screen_Name = CStr(Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing))
        End If

        Dim screens() As System.Windows.Forms.Screen = System.Windows.Forms.Screen.AllScreens

        For Each Screen In screens
            ' Device names are compared exactly; if no screen matches, StartPosition and Location
            ' keep whatever was already set.
            If Screen.DeviceName.ToString = Screen_Name Then
                Me.StartPosition = FormStartPosition.Manual
                ' The centre comes from WorkingArea size and is offset by WorkingArea.Location.
                ' Example: a 1920x1040 working area and a 400x300 form give 760, 370 from the
                ' working area's corner.
                Dim screenCenterHeight As Integer = CInt(Screen.WorkingArea.Height / 2 - Me.Height / 2)
                Dim screenCenterWidth As Integer = CInt(Screen.WorkingArea.Width / 2 - Me.Width / 2)
                Me.Location = Screen.WorkingArea.Location + CType(New Point(screenCenterWidth, screenCenterHeight), Size)
                Exit For
            End If


        Next

    End Sub
End Class
