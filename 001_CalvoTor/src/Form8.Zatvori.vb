' Button3 returns focus to AutoCAD's main window, then hides this form.
Imports Autodesk.AutoCAD.ApplicationServices
Partial Public Class Form8
    Inherits System.Windows.Forms.Form

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        SetFocus(Application.MainWindow.Handle)
        ' Hiding rather than closing leaves the form undisposed.
        Hide()
    End Sub

End Class
