''' <summary>
''' Dialog of one outlet (izljevno mjesto): which fixture drains there, and for a rain outlet the
''' drained area in m2. odabir_odvoda fills it from the picked block's ISSproracun1 record and keeps
''' the block's id in odabir_odvoda_id; Potvrdi writes the record back. frm_odvod is one instance
''' for the session, so it is only hidden on close.
''' </summary>
Public Class Form_pos_odvoda
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Record layout, as odabir_odvoda reads it: entries 1 to 15 are "1" for the checked fixture
    ''' and "0" for the others, entry 16 is the area.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim podaci As New List(Of String)
        For Each rb As RadioButton In {RadioButton1, RadioButton2, RadioButton3, RadioButton4, RadioButton5, RadioButton6, RadioButton7, RadioButton8,
                                       RadioButton9, RadioButton10, RadioButton11, RadioButton12, RadioButton13, RadioButton14, RadioButton15}
            podaci.Add(If(rb.Checked, "1", "0"))
        Next
        podaci.Add(NumericUpDown1.Value.ToString)
        XDATA_proracun(odabir_odvoda_id, "ISSproracun1", podaci)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only a rain outlet has an area.
    ''' </summary>
    Private Sub RadioButton15_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton15.CheckedChanged
        GroupBox2.Enabled = RadioButton15.Checked
    End Sub

    Private Sub Form_pos_odvoda_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Button1.Image = ResizeImageForButton(My.Resources.zatvori, Button1, 30)
        Button1.ImageAlign = ContentAlignment.MiddleCenter
        Button1.TextImageRelation = TextImageRelation.ImageBeforeText
        Button2.Image = ResizeImageForButton(My.Resources.potvrdi, Button2, 30)
        Button2.ImageAlign = ContentAlignment.MiddleCenter
        Button2.TextImageRelation = TextImageRelation.ImageBeforeText
        ' Without the control box, the two buttons are the way to close the dialog.
        Me.ControlBox = False
    End Sub
End Class
