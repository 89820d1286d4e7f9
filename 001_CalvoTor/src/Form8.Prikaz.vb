' When the form is first shown, it puts scaled icons on two buttons and then centres itself on the
' monitor whose device name is stored under HKEY_CURRENT_USER\Software\ESSmonitor. It does this by
' comparing that stored name against every screen's DeviceName.
Imports Microsoft.Win32

Partial Public Class Form8
    Inherits System.Windows.Forms.Form

    Private Sub Form8_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Each icon is scaled to 30 by ResizeImageForButton and drawn centred, before any text.
        Dim original3 As Image = My.Resources.Resources.zatvori
        Button3.Image = ResizeImageForButton(original3, Button3, 30)
        Button3.ImageAlign = ContentAlignment.MiddleCenter
        Button3.TextImageRelation = TextImageRelation.ImageBeforeText

        Dim original As Image = My.Resources.Resources.potvrdi
        Button2.Image = ResizeImageForButton(original, Button2, 30)
        Button2.ImageAlign = ContentAlignment.MiddleCenter
        Button2.TextImageRelation = TextImageRelation.ImageBeforeText


        Dim DesiredScreen As Screen
        Dim NadjiLiciDisplay = "0"

        ' A missing key or value yields Nothing, leaving NadjiLiciDisplay at "0".
        If Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing) IsNot Nothing Then
            NadjiLiciDisplay = CType(Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing), String)
        End If

        For Each DesiredScreen In Screen.AllScreens

            ' The name must match exactly; if no screen matches, the form keeps its current
            ' position.
            If DesiredScreen.DeviceName.ToString = NadjiLiciDisplay Then
                Me.StartPosition = FormStartPosition.Manual
                Dim yPos = CInt((DesiredScreen.WorkingArea.Height / 2) - (Me.Height / 2))
                ' These offsets are relative to the working area, so the next line adds that
                ' area's origin to land on the chosen monitor in desktop coordinates.
                Dim xPos = CInt((DesiredScreen.WorkingArea.Width / 2) - (Me.Width / 2))
                ' For example, a working height of 1040 and a form height of 300 give yPos = 370.
                Me.Location = DesiredScreen.WorkingArea.Location + New Point(xPos, yPos)
                Exit For

            End If

        Next
    End Sub
End Class
