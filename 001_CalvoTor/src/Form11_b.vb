' Dialog-style form whose button hides it instead of closing it. Each time it is shown, it scales
' the close icon onto the button and centres itself on the monitor named in the current user's
' registry.
Imports Microsoft.Win32
Public Class Form11_b
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Hiding keeps this instance and its state, so it can be shown again.
        Me.Hide()
    End Sub
    Private Sub Form11_b_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub Form11_b_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim img As Image = My.Resources.zatvori
        Button1.Image = ResizeImageForButton(img, Button1, 30)
        Button1.ImageAlign = ContentAlignment.MiddleCenter
        Button1.TextImageRelation = TextImageRelation.ImageBeforeText
        Dim CurrentMonitor As Screen
        ' The "0" default is used when nothing is stored; if no screen's device name matches, the
        ' form keeps its default start position.
        Dim MySetupString As String = "0"
        ' GetValue returns Nothing for a missing key or value, hence the check before reading.
        If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing) IsNot Nothing Then
            MySetupString = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing)
        End If
        'prikazivanje forme na zadnjem posecenom ekranu ili ekranu 0
        For Each CurrentMonitor In Screen.AllScreens
            If CurrentMonitor.DeviceName.ToString = MySetupString Then
                Me.StartPosition = FormStartPosition.Manual
                Dim vertikala As Integer
                ' Centres within the working area, e.g. height 1040 and form 450 give 295; the
                ' offset is added to the screen's WorkingArea origin.
                vertikala = CurrentMonitor.WorkingArea.Height / 2 - Me.Height / 2
                Dim horizontala As Integer
                ' Double result rounds into Integer, e.g. width 1920 and form 600 give 660.
                horizontala = CurrentMonitor.WorkingArea.Width / 2 - Me.Width / 2
                Me.Location = CurrentMonitor.WorkingArea.Location + New Point(horizontala, vertikala)
                Exit For
            End If
        Next
        ' Without title-bar buttons, Button1 is the only way to hide the form.
        Me.ControlBox = False
    End Sub
End Class
