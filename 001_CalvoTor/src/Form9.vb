Public Class Form9
    ''' <summary>
    ''' Shows the maker, material and sewer type in use. A blank one is first read from the saved
    ''' settings.
    ''' </summary>
    Private Sub Form9_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Pro_kan = "" Then Pro_kan = ISSdllv17.ocitaj_pro_kan()
        If Mat_kan = "" Then Mat_kan = ISSdllv17.ocitaj_materijal()
        If Tip_kan = "" Then Tip_kan = ISSdllv17.ocitaj_tip_kan()
        ComboBox1.Text = Pro_kan
        ComboBox2.Text = Mat_kan
        ComboBox3.Text = Tip_kan
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Pro_kan = ComboBox1.Text
        Mat_kan = ComboBox2.Text
        Tip_kan = ComboBox3.Text
        ISSdllv17.spremi_pro_kan(Pro_kan)
        ISSdllv17.spremi_materijal(Mat_kan)
        ISSdllv17.spremi_tip_kan(Tip_kan)
        Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Close()
    End Sub
End Class
