Imports CalvoTor.ISSdllv17

''' <summary>
''' Dialog for the fifteen Saming coefficients: the factor Ke (NumericUpDown1 to 15) and the flow
''' Qo in l/s (NumericUpDown16 to 30) of each outlet type, in the order of Form_din. Load shows the
''' saved lines, or the defaults of PROVJERI_koeficijente when none are saved; Potvrdi saves both
''' lines ";"-joined, which PROVJERI_koeficijente reads for the Saming calculation.
''' </summary>
Public Class Form1_KOEFICJENTI
    Private Function polja() As NumericUpDown()
        Return {NumericUpDown1, NumericUpDown2, NumericUpDown3, NumericUpDown4, NumericUpDown5, NumericUpDown6, NumericUpDown7, NumericUpDown8,
                NumericUpDown9, NumericUpDown10, NumericUpDown11, NumericUpDown12, NumericUpDown13, NumericUpDown14, NumericUpDown15,
                NumericUpDown16, NumericUpDown17, NumericUpDown18, NumericUpDown19, NumericUpDown20, NumericUpDown21, NumericUpDown22,
                NumericUpDown23, NumericUpDown24, NumericUpDown25, NumericUpDown26, NumericUpDown27, NumericUpDown28, NumericUpDown29, NumericUpDown30}
    End Function

    Private Sub Form1_KOEFICJENTI_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' A value that does not convert is skipped and its field keeps 0.
        On Error Resume Next
        Dim vrijednosti() As String = (ocitaj_saming_K() & ";" & ocitaj_saming_Q()).Split(";")
        If UBound(vrijednosti) < 29 Then
            vrijednosti = "3.6;0.5;0.5;0.7;2.0;2.0;0.5;0.5;2.71;2.62;2.0;2.0;0.5;0.5;1.0;1.2;0.17;0.17;0.22;0.67;0.67;0.17;0.17;0.89;0.86;0.67;0.67;0.17;0.17;1.0".Split(";")
        End If
        For i = 0 To 29
            polja()(i).Value = u_broj(vrijednosti(i))
        Next
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim linija_K As New List(Of String)
        Dim linija_Q As New List(Of String)
        For i = 0 To 14
            linija_K.Add(polja()(i).Value.ToString)
            linija_Q.Add(polja()(i + 15).Value.ToString)
        Next
        spremi_saming_K(String.Join(";", linija_K))
        spremi_saming_Q(String.Join(";", linija_Q))
        Me.Close()
    End Sub

    Private Sub Form1_KOEFICJENTI_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Button1.Image = ResizeImageForButton(My.Resources.zatvori, Button1, 30)
        Button1.ImageAlign = ContentAlignment.MiddleCenter
        Button1.TextImageRelation = TextImageRelation.ImageBeforeText
        Button2.Image = ResizeImageForButton(My.Resources.potvrdi, Button2, 30)
        Button2.ImageAlign = ContentAlignment.MiddleCenter
        Button2.TextImageRelation = TextImageRelation.ImageBeforeText
        Me.ControlBox = False
    End Sub
End Class
