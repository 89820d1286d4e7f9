' Edits fourteen numeric coefficients and a building-type choice, in one of two modes set by the
' shared value tip_proracuna_1. Mode 0 shows GroupBox1 and one coefficient set. Mode 1 shows
' GroupBox2 and GroupBox3, where RadioButton8, RadioButton9 or RadioButton10 picks one of three
' sets. On load a reader routine returns a semicolon-separated string that is split into the
' controls, and hard-coded defaults are used when the call raises an error or the string has no
' ';'. Button2 rebuilds that fifteen-field string for the matching spremi_ routine. Error handling
' runs through On Error Resume Next and Err.Number throughout.
Imports CalvoTor.ISSdllv17

''' <summary>
''' The fifteen-field layout is shared by Button2 and every load path in this class: fields 0 to 13
''' are NumericUpDown1 to NumericUpDown14 in order, and field 14 is the building-type index.
''' Changing the order or the count in one place means changing it in all of them.
''' </summary>
Public Class Form_din
    ''' <summary>
    ''' Closes without calling any spremi_ routine, so values changed on the form are not passed on,
    ''' and the next load shows whatever the reader returns.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Restores the built-in defaults for the active mode without saving them; nothing is passed on
    ''' until Button2 is pressed. These numbers are copies of the fallback sets in Form_din_Load and
    ''' in the RadioButton8, RadioButton9 and RadioButton10 handlers, so a changed default has to be
    ''' changed in each copy. There is no On Error Resume Next here, so a default outside a
    ''' control's Minimum to Maximum range would raise an unhandled ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Mode 0 has a single default set and resets the building type to RadioButton1, which
        ' Button2 writes as index 1.
        If tip_proracuna_1 = 0 Then
            ' The Double literal is converted to the Decimal Value; 2.5 and 0.5 convert exactly.
            NumericUpDown1.Value = 2.5           '1"         NumericUpDown
            NumericUpDown2.Value = 1      '1" 1/2     NumericUpDown
            NumericUpDown3.Value = 0.5      '2"         NumericUpDown
            NumericUpDown4.Value = 1      '3"         NumericUpDown
            NumericUpDown5.Value = 1     '4"         NumericUpDown
            NumericUpDown6.Value = 1     '5 - 6"     NumericUpDown
            NumericUpDown7.Value = 0.5      '8 -10"     NumericUpDown
            NumericUpDown8.Value = 1     '2"         NumericUpDown
            NumericUpDown9.Value = 1      '3"         NumericUpDown
            NumericUpDown10.Value = 1     '4"         NumericUpDown
            NumericUpDown11.Value = 2     '5 - 6"     NumericUpDown
            NumericUpDown12.Value = 2     '8" - 10"   NumericUpDown
            NumericUpDown13.Value = 1    '2 - 2" 1/2 NumericUpDown
            NumericUpDown14.Value = 1    '3"         NumericUpDown
            RadioButton1.Checked = True
        End If
        ' In mode 1 the set depends on which of RadioButton8, RadioButton9 or RadioButton10 is
        ' checked; if none is checked, no control changes.
        If tip_proracuna_1 = 1 Then
            If (RadioButton8.Checked = True) Then   'ispunjenost 50 % talicona rubna kriva 50 %
                NumericUpDown1.Value = 2.5           '1"         NumericUpDown
                NumericUpDown2.Value = 0.8      '1" 1/2     NumericUpDown
                NumericUpDown3.Value = 0.5      '2"         NumericUpDown
                NumericUpDown4.Value = 0.8      '3"         NumericUpDown
                NumericUpDown5.Value = 0.8     '4"         NumericUpDown
                NumericUpDown6.Value = 0.8     '5 - 6"     NumericUpDown
                NumericUpDown7.Value = 0.5      '8 -10"     NumericUpDown
                NumericUpDown8.Value = 2.0     '2"         NumericUpDown
                NumericUpDown9.Value = 0.8      '3"         NumericUpDown
                NumericUpDown10.Value = 0.8     '4"         NumericUpDown
                NumericUpDown11.Value = 0.8     '5 - 6"     NumericUpDown
                NumericUpDown12.Value = 0.6     '8" - 10"   NumericUpDown
                NumericUpDown13.Value = 0.8    '2 - 2" 1/2 NumericUpDown
                NumericUpDown14.Value = 0.8    '3"         NumericUpDown
                ' Each mode-1 set resets the building type to RadioButton4, which Button2 writes
                ' as index 1.
                RadioButton4.Checked = True
            End If

            ' The 70 set differs from the 50 set in most fields; for example NumericUpDown1 is 2
            ' instead of 2.5, and NumericUpDown8 is 1.2 instead of 2.0.
            If (RadioButton9.Checked = True) Then   'ispunjenost 70 % talicona rubna kriva 70 %
                NumericUpDown1.Value = 2           '1"         NumericUpDown
                NumericUpDown2.Value = 0.5      '1" 1/2     NumericUpDown
                NumericUpDown3.Value = 0.3      '2"         NumericUpDown
                NumericUpDown4.Value = 0.5      '3"         NumericUpDown
                NumericUpDown5.Value = 0.6     '4"         NumericUpDown
                NumericUpDown6.Value = 0.6     '5 - 6"     NumericUpDown
                NumericUpDown7.Value = 0.3      '8 -10"     NumericUpDown
                NumericUpDown8.Value = 1.2     '2"         NumericUpDown
                NumericUpDown9.Value = 0.6      '3"         NumericUpDown
                NumericUpDown10.Value = 0.6     '4"         NumericUpDown
                NumericUpDown11.Value = 0.6     '5 - 6"     NumericUpDown
                NumericUpDown12.Value = 0.4     '8" - 10"   NumericUpDown
                NumericUpDown13.Value = 0.9    '2 - 2" 1/2 NumericUpDown
                NumericUpDown14.Value = 0.9    '3"         NumericUpDown
                RadioButton4.Checked = True
            End If

            ' The 100 set is the only one with NumericUpDown4 to NumericUpDown6 at 1.3 and
            ' NumericUpDown10 as low as 0.2, so each control's range must allow these values.
            If (RadioButton10.Checked = True) Then   'ispunjenost 100% talicona rubna kriva 100%
                NumericUpDown1.Value = 1.6           '1"         NumericUpDown
                NumericUpDown2.Value = 0.4      '1" 1/2     NumericUpDown
                NumericUpDown3.Value = 0.3      '2"         NumericUpDown
                NumericUpDown4.Value = 1.3      '3"         NumericUpDown
                NumericUpDown5.Value = 1.3     '4"         NumericUpDown
                NumericUpDown6.Value = 1.3     '5 - 6"     NumericUpDown
                NumericUpDown7.Value = 0.3      '8 -10"     NumericUpDown
                NumericUpDown8.Value = 1.2     '2"         NumericUpDown
                NumericUpDown9.Value = 0.6      '3"         NumericUpDown
                NumericUpDown10.Value = 0.2     '4"         NumericUpDown
                NumericUpDown11.Value = 1.3     '5 - 6"     NumericUpDown
                NumericUpDown12.Value = 0.4     '8" - 10"   NumericUpDown
                NumericUpDown13.Value = 0.9    '2 - 2" 1/2 NumericUpDown
                NumericUpDown14.Value = 0.9    '3"         NumericUpDown
                RadioButton4.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects the current values, hands them to the spremi_ routine for the active mode and
    ''' closes. Each branch builds the string the same way: the fourteen Decimal values via ToString
    ''' with ';' between them, then the building-type index. For the mode-0 defaults with
    ''' RadioButton1 checked, the result is 2.5;1;0.5;1;1;1;0.5;1;1;1;2;2;1;1;1, which is 15 fields
    ''' and 14 separators. A culture with a comma decimal separator writes 2,5, but a split on ';'
    ''' still yields 15 fields.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' A failure while building the string or inside a spremi_ call does not stop the handler,
        ' so execution always reaches Me.Close.
        On Error Resume Next
        ' The tip_zgrada variables start at 0. If no building-type radio button in the visible
        ' group is checked, the last field is written as 0, and no load path maps 0 back to a
        ' radio button.
        Dim tip_zgrada As Integer
        Dim tip_zgrada1 As Integer
        Dim tip_zgrada2 As Integer
        Dim tip_zgrada3 As Integer
        Dim tip_string As String
        Dim tip_string1 As String
        Dim tip_string2 As String

        ' Mode 0 reads the building type from RadioButton1 to RadioButton3 and maps them to
        ' indices 1 to 3.
        If tip_proracuna_1 = 0 Then
            If (RadioButton1.Checked = True) Then
                tip_zgrada = 1
            End If
            If (RadioButton2.Checked = True) Then
                tip_zgrada = 2
            End If
            If (RadioButton3.Checked = True) Then
                tip_zgrada = 3
            End If

            ' The values are taken from Value rather than Text, so the string holds the stored
            ' Decimals regardless of how many decimal places the controls display.
            tip_string = NumericUpDown1.Value.ToString & ";" & NumericUpDown2.Value.ToString & ";" & NumericUpDown3.Value.ToString & ";" & NumericUpDown4.Value.ToString & ";" & NumericUpDown5.Value.ToString & ";" & NumericUpDown6.Value.ToString & ";" & NumericUpDown7.Value.ToString & ";" & NumericUpDown8.Value.ToString & ";" & NumericUpDown9.Value.ToString & ";" & NumericUpDown10.Value.ToString & ";" & NumericUpDown11.Value.ToString & ";" & NumericUpDown12.Value.ToString & ";" & NumericUpDown13.Value.ToString & ";" & NumericUpDown14.Value.ToString & ";" & tip_zgrada.ToString
            ' Err is cleared before the call, and its value afterwards is not examined.
            Err.Number = 0

            spremi_din(tip_string)
        End If

        ' In mode 1 the checked button among RadioButton8, RadioButton9 and RadioButton10 decides
        ' which spremi_ routine gets the string. RadioButton4 to RadioButton7 map to building-type
        ' indices 1 to 4.
        If tip_proracuna_1 = 1 Then   'hrn
            If (RadioButton8.Checked = True) Then   ' ispunjenost 50% talicona rubna kriva   50 %
                If (RadioButton4.Checked = True) Then
                    tip_zgrada1 = 1
                End If
                If (RadioButton5.Checked = True) Then
                    tip_zgrada1 = 2
                End If
                If (RadioButton6.Checked = True) Then
                    tip_zgrada1 = 3
                End If
                If (RadioButton7.Checked = True) Then
                    tip_zgrada1 = 4
                End If
                ' Same field order as the mode-0 string, so one parser can read both. Only the
                ' range of the last field differs: 1 to 4 here instead of 1 to 3.
                tip_string1 = NumericUpDown1.Value.ToString & ";" & NumericUpDown2.Value.ToString & ";" & NumericUpDown3.Value.ToString & ";" & NumericUpDown4.Value.ToString & ";" & NumericUpDown5.Value.ToString & ";" & NumericUpDown6.Value.ToString & ";" & NumericUpDown7.Value.ToString & ";" & NumericUpDown8.Value.ToString & ";" & NumericUpDown9.Value.ToString & ";" & NumericUpDown10.Value.ToString & ";" & NumericUpDown11.Value.ToString & ";" & NumericUpDown12.Value.ToString & ";" & NumericUpDown13.Value.ToString & ";" & NumericUpDown14.Value.ToString & ";" & tip_zgrada1.ToString
                Err.Number = 0

                ' Receives the string only when the 50 set is selected; the 70 and 100 routines
                ' are not called in that case.
                spremi_HRN50(tip_string1)

            End If
            If (RadioButton9.Checked = True) Then   ' ispunjenost 70% talicona rubna kriva   70 %
                If (RadioButton4.Checked = True) Then
                    tip_zgrada2 = 1
                End If
                If (RadioButton5.Checked = True) Then
                    tip_zgrada2 = 2
                End If
                If (RadioButton6.Checked = True) Then
                    tip_zgrada2 = 3
                End If
                If (RadioButton7.Checked = True) Then
                    tip_zgrada2 = 4
                End If
                ' tip_string1 is reused from the 50 branch, but it is rebuilt from the controls
                ' here, so no earlier value carries over.
                tip_string1 = NumericUpDown1.Value.ToString & ";" & NumericUpDown2.Value.ToString & ";" & NumericUpDown3.Value.ToString & ";" & NumericUpDown4.Value.ToString & ";" & NumericUpDown5.Value.ToString & ";" & NumericUpDown6.Value.ToString & ";" & NumericUpDown7.Value.ToString & ";" & NumericUpDown8.Value.ToString & ";" & NumericUpDown9.Value.ToString & ";" & NumericUpDown10.Value.ToString & ";" & NumericUpDown11.Value.ToString & ";" & NumericUpDown12.Value.ToString & ";" & NumericUpDown13.Value.ToString & ";" & NumericUpDown14.Value.ToString & ";" & tip_zgrada2.ToString
                Err.Number = 0
                spremi_HRN70(tip_string1)

            End If
            If (RadioButton10.Checked = True) Then   ' ispunjenost 100% talicona rubna kriva  100 %
                If (RadioButton4.Checked = True) Then
                    tip_zgrada3 = 1
                End If
                If (RadioButton5.Checked = True) Then
                    tip_zgrada3 = 2
                End If
                If (RadioButton6.Checked = True) Then
                    tip_zgrada3 = 3
                End If
                If (RadioButton7.Checked = True) Then
                    tip_zgrada3 = 4
                End If
                tip_string2 = NumericUpDown1.Value.ToString & ";" & NumericUpDown2.Value.ToString & ";" & NumericUpDown3.Value.ToString & ";" & NumericUpDown4.Value.ToString & ";" & NumericUpDown5.Value.ToString & ";" & NumericUpDown6.Value.ToString & ";" & NumericUpDown7.Value.ToString & ";" & NumericUpDown8.Value.ToString & ";" & NumericUpDown9.Value.ToString & ";" & NumericUpDown10.Value.ToString & ";" & NumericUpDown11.Value.ToString & ";" & NumericUpDown12.Value.ToString & ";" & NumericUpDown13.Value.ToString & ";" & NumericUpDown14.Value.ToString & ";" & tip_zgrada3.ToString
                Err.Number = 0

                ' Only one of the three spremi_HRN calls runs per click, matching the checked
                ' button.
                spremi_HRN100(tip_string2)

            End If
        End If

        ' Runs in every mode. When tip_proracuna_1 is neither 0 nor 1, the form closes with
        ' nothing written.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the controls before the form is shown. For each mode the reader is called with Err
    ''' cleared. A nonzero Err.Number afterwards, or a result with no ';', selects the default set;
    ''' otherwise the result is split and each field is converted with CDbl. A reader that returns
    ''' Nothing also ends on the defaults, because InStr treats Nothing as an empty string and
    ''' returns 0.
    ''' </summary>
    Private Sub Form_din_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' One bad field does not stop the load. Text that CDbl cannot parse, or a number outside
        ' that control's Minimum to Maximum range, makes the assignment fail, and that one control
        ' keeps its previous value while the others are still filled.
        On Error Resume Next
        Dim tip_string As String
        ' Split replaces this array with its own result, so the declared size neither limits nor
        ' pads the parsed fields.
        Dim tip_podataka(14) As String

        ' Mode 0 shows only GroupBox1, so RadioButton1 to RadioButton3 are the building types in
        ' use.
        If tip_proracuna_1 = 0 Then       'TIP PRORACUNA DIN 1986
            Me.Text = "KOEFICJENTI PRORACUNA - DIN 1986"
            GroupBox1.Visible = True                    'GOUP BOX ZGRADE ZA DIN
            GroupBox2.Visible = False                   'GOUP BOX ZGRADE ZA HRN
            GroupBox3.Visible = False                   'GOUP BOX ZGRADE ZA HRN ISPUNJENOST
            Err.Number = 0
            ' The result is examined only if Err is still 0 after the call.
            tip_string = ocitaj_din()

            ' This branch exits the whole handler. That skips nothing needed, because the mode-1
            ' block below runs only when tip_proracuna_1 is 1.
            If Err.Number <> 0 Then
                NumericUpDown1.Value = 2.5           '1"         NumericUpDown
                NumericUpDown2.Value = 1      '1" 1/2     NumericUpDown
                NumericUpDown3.Value = 0.5      '2"         NumericUpDown
                NumericUpDown4.Value = 1      '3"         NumericUpDown
                NumericUpDown5.Value = 1     '4"         NumericUpDown
                NumericUpDown6.Value = 1     '5 - 6"     NumericUpDown
                NumericUpDown7.Value = 0.5      '8 -10"     NumericUpDown
                NumericUpDown8.Value = 1     '2"         NumericUpDown
                NumericUpDown9.Value = 1      '3"         NumericUpDown
                NumericUpDown10.Value = 1     '4"         NumericUpDown
                NumericUpDown11.Value = 2     '5 - 6"     NumericUpDown
                NumericUpDown12.Value = 2     '8" - 10"   NumericUpDown
                NumericUpDown13.Value = 1    '2 - 2" 1/2 NumericUpDown
                NumericUpDown14.Value = 1    '3"         NumericUpDown
                RadioButton1.Checked = True
                Err.Number = 0
                Exit Sub
            End If

            ' InStr returns 0 when the text has no ';', for example an empty string. Any text with
            ' at least one ';' is treated as a full record.
            If InStr(1, tip_string, ";") = 0 Then
                NumericUpDown1.Value = 2.5           '1"         NumericUpDown
                NumericUpDown2.Value = 1      '1" 1/2     NumericUpDown
                NumericUpDown3.Value = 0.5      '2"         NumericUpDown
                NumericUpDown4.Value = 1      '3"         NumericUpDown
                NumericUpDown5.Value = 1     '4"         NumericUpDown
                NumericUpDown6.Value = 1     '5 - 6"     NumericUpDown
                NumericUpDown7.Value = 0.5      '8 -10"     NumericUpDown
                NumericUpDown8.Value = 1     '2"         NumericUpDown
                NumericUpDown9.Value = 1      '3"         NumericUpDown
                NumericUpDown10.Value = 1     '4"         NumericUpDown
                NumericUpDown11.Value = 2     '5 - 6"     NumericUpDown
                NumericUpDown12.Value = 2     '8" - 10"   NumericUpDown
                NumericUpDown13.Value = 1    '2 - 2" 1/2 NumericUpDown
                NumericUpDown14.Value = 1    '3"         NumericUpDown
                RadioButton1.Checked = True
            Else

                ' Splitting the example string 2.5;1;...;1 on ';' gives indices 0 to 14. Indices 0
                ' to 13 go to the controls in order, and 14 is the building type.
                tip_podataka = tip_string.Split(";")

                ' CDbl parses with the current culture, as Decimal.ToString did when Button2 built
                ' the string, so the round trip holds while the culture stays the same. The
                ' resulting Double is converted to the Decimal Value.
                NumericUpDown1.Value = CDbl(tip_podataka(0))        '1"
                NumericUpDown2.Value = CDbl(tip_podataka(1))        '1" 1/2
                NumericUpDown3.Value = CDbl(tip_podataka(2))        '2"
                NumericUpDown4.Value = CDbl(tip_podataka(3))        '3"
                NumericUpDown5.Value = CDbl(tip_podataka(4))        '4"
                NumericUpDown6.Value = CDbl(tip_podataka(5))        '5-6"
                NumericUpDown7.Value = CDbl(tip_podataka(6))        '8-10"
                NumericUpDown8.Value = CDbl(tip_podataka(7))        '2"
                NumericUpDown9.Value = CDbl(tip_podataka(8))        '3"
                NumericUpDown10.Value = CDbl(tip_podataka(9))        '4'
                NumericUpDown11.Value = CDbl(tip_podataka(10))        '5-6"
                NumericUpDown12.Value = CDbl(tip_podataka(11))        '8 -10
                NumericUpDown13.Value = CDbl(tip_podataka(12))        '2 - 2 1/2"
                NumericUpDown14.Value = CDbl(tip_podataka(13))        '3"

                ' Field 14 is compared as text, so only "1", "2" or "3" select a building type.
                ' Any other text, including the 0 written when nothing was checked, leaves the
                ' radio buttons as they are.
                If tip_podataka(14) = "1" Then
                    RadioButton1.Checked = True
                End If
                If tip_podataka(14) = "2" Then
                    RadioButton2.Checked = True
                End If
                If tip_podataka(14) = "3" Then
                    RadioButton3.Checked = True
                End If
            End If

        End If  ' KRAJ TIP PRORACUNA DIN 1986

        ' Mode 1 shows GroupBox2, which holds building types RadioButton4 to RadioButton7, and
        ' GroupBox3, which holds RadioButton8 to RadioButton10. Which of the three sets loads is
        ' chosen by mypalleteWD.NumericUpDown2.Value, and this is the only place that value is
        ' read.
        If tip_proracuna_1 = 1 Then              ' TIP PRORACUNA HRN
            Me.Text = "KOEFICJENTI PRORACUNA - HRN EN 12056"
            GroupBox1.Visible = False                    'GOUP BOX ZGRADE ZA DIN
            GroupBox2.Visible = True                    'GOUP BOX ZGRADE ZA HRN
            GroupBox3.Visible = True

            ' Only the exact values 50, 70 and 100 match. For any other value none of the three
            ' blocks runs, so the controls keep their designer values and this code checks no set
            ' button.
            If (mypalleteWD.NumericUpDown2.Value = 50) Then     'ispunjenost 50 % talicona rubna kriva 50 %
                ' If RadioButton8 was not already checked, setting Checked raises
                ' RadioButton8_CheckedChanged, which loads the same set once. The lines below then
                ' load it again and also set the building type, which that handler does not do.
                RadioButton8.Checked = True      ' ispunjenost 

                Err.Number = 0
                ' Called with Err just cleared, so the test below reacts only to a failure in this
                ' call.
                tip_string = ocitaj_HRN50()

                If Err.Number <> 0 Then     'ako ne postoji HNR50.koef
                    NumericUpDown1.Value = 2.5           '1"         NumericUpDown
                    NumericUpDown2.Value = 0.8      '1" 1/2     NumericUpDown
                    NumericUpDown3.Value = 0.5      '2"         NumericUpDown
                    NumericUpDown4.Value = 0.8      '3"         NumericUpDown
                    NumericUpDown5.Value = 0.8     '4"         NumericUpDown
                    NumericUpDown6.Value = 0.8     '5 - 6"     NumericUpDown
                    NumericUpDown7.Value = 0.5      '8 -10"     NumericUpDown
                    NumericUpDown8.Value = 2.0     '2"         NumericUpDown
                    NumericUpDown9.Value = 0.8      '3"         NumericUpDown
                    NumericUpDown10.Value = 0.8     '4"         NumericUpDown
                    NumericUpDown11.Value = 0.8     '5 - 6"     NumericUpDown
                    NumericUpDown12.Value = 0.6     '8" - 10"   NumericUpDown
                    NumericUpDown13.Value = 0.8    '2 - 2" 1/2 NumericUpDown
                    NumericUpDown14.Value = 0.8    '3"         NumericUpDown
                    RadioButton4.Checked = True
                    Err.Number = 0
                    ' Exit Sub ends the load here. The 70 and 100 tests below could not match
                    ' anyway, because the value tested is 50.
                    Exit Sub
                End If

                ' Same fallback as the error branch, without the early exit; both paths end with
                ' the defaults and RadioButton4.
                If InStr(1, tip_string, ";") = 0 Then   'ako string NE postoji
                    NumericUpDown1.Value = 2.5           '1"         NumericUpDown
                    NumericUpDown2.Value = 0.8      '1" 1/2     NumericUpDown
                    NumericUpDown3.Value = 0.5      '2"         NumericUpDown
                    NumericUpDown4.Value = 0.8      '3"         NumericUpDown
                    NumericUpDown5.Value = 0.8     '4"         NumericUpDown
                    NumericUpDown6.Value = 0.8     '5 - 6"     NumericUpDown
                    NumericUpDown7.Value = 0.5      '8 -10"     NumericUpDown
                    NumericUpDown8.Value = 2.0     '2"         NumericUpDown
                    NumericUpDown9.Value = 0.8      '3"         NumericUpDown
                    NumericUpDown10.Value = 0.8     '4"         NumericUpDown
                    NumericUpDown11.Value = 0.8     '5 - 6"     NumericUpDown
                    NumericUpDown12.Value = 0.6     '8" - 10"   NumericUpDown
                    NumericUpDown13.Value = 0.8    '2 - 2" 1/2 NumericUpDown
                    NumericUpDown14.Value = 0.8    '3"         NumericUpDown
                    RadioButton4.Checked = True
                Else       'ako string postoji

                    tip_podataka = tip_string.Split(";")
                    NumericUpDown1.Value = CDbl(tip_podataka(0))        '1"
                    NumericUpDown2.Value = CDbl(tip_podataka(1))        '1" 1/2
                    NumericUpDown3.Value = CDbl(tip_podataka(2))        '2"
                    NumericUpDown4.Value = CDbl(tip_podataka(3))        '3"
                    NumericUpDown5.Value = CDbl(tip_podataka(4))        '4"
                    NumericUpDown6.Value = CDbl(tip_podataka(5))        '5-6"
                    NumericUpDown7.Value = CDbl(tip_podataka(6))        '8-10"
                    NumericUpDown8.Value = CDbl(tip_podataka(7))        '2"
                    NumericUpDown9.Value = CDbl(tip_podataka(8))        '3"
                    NumericUpDown10.Value = CDbl(tip_podataka(9))        '4'
                    NumericUpDown11.Value = CDbl(tip_podataka(10))        '5-6"
                    NumericUpDown12.Value = CDbl(tip_podataka(11))        '8 -10
                    NumericUpDown13.Value = CDbl(tip_podataka(12))        '2 - 2 1/2"
                    NumericUpDown14.Value = CDbl(tip_podataka(13))        '3"

                    ' Mode 1 accepts "1" to "4" in field 14, mapped to RadioButton4 to
                    ' RadioButton7. Other text leaves the building type unchanged.
                    If tip_podataka(14) = "1" Then
                        RadioButton4.Checked = True
                    End If
                    If tip_podataka(14) = "2" Then
                        RadioButton5.Checked = True
                    End If
                    If tip_podataka(14) = "3" Then
                        RadioButton6.Checked = True
                    End If
                    If tip_podataka(14) = "4" Then
                        RadioButton7.Checked = True
                    End If
                End If
            End If          'KRAJ  ispunjenost 50 % talicona rubna kriva 50 %

            ' Same pattern as the 50 block, using ocitaj_HRN70 and the 70 default set; checking
            ' RadioButton9 first may trigger its handler as well.
            If (mypalleteWD.NumericUpDown2.Value = 70) Then     'ispunjenost 70 % talicona rubna kriva 70 %
                RadioButton9.Checked = True      ' ispunjenost 70
                Err.Number = 0
                tip_string = ocitaj_HRN70()

                If Err.Number <> 0 Then     'ako ne postoji R70.koef
                    NumericUpDown1.Value = 2           '1"         NumericUpDown
                    NumericUpDown2.Value = 0.5      '1" 1/2     NumericUpDown
                    NumericUpDown3.Value = 0.3      '2"         NumericUpDown
                    NumericUpDown4.Value = 0.5      '3"         NumericUpDown
                    NumericUpDown5.Value = 0.6     '4"         NumericUpDown
                    NumericUpDown6.Value = 0.6     '5 - 6"     NumericUpDown
                    NumericUpDown7.Value = 0.3      '8 -10"     NumericUpDown
                    NumericUpDown8.Value = 1.2     '2"         NumericUpDown
                    NumericUpDown9.Value = 0.6      '3"         NumericUpDown
                    NumericUpDown10.Value = 0.6     '4"         NumericUpDown
                    NumericUpDown11.Value = 0.6     '5 - 6"     NumericUpDown
                    NumericUpDown12.Value = 0.4     '8" - 10"   NumericUpDown
                    NumericUpDown13.Value = 0.9    '2 - 2" 1/2 NumericUpDown
                    NumericUpDown14.Value = 0.9    '3"         NumericUpDown
                    RadioButton4.Checked = True
                    Err.Number = 0
                    Exit Sub
                End If
                ' A result without ';' falls back to the 70 defaults.
                If InStr(1, tip_string, ";") = 0 Then   'ako string NE postoji
                    NumericUpDown1.Value = 2           '1"         NumericUpDown
                    NumericUpDown2.Value = 0.5      '1" 1/2     NumericUpDown
                    NumericUpDown3.Value = 0.3      '2"         NumericUpDown
                    NumericUpDown4.Value = 0.5      '3"         NumericUpDown
                    NumericUpDown5.Value = 0.6     '4"         NumericUpDown
                    NumericUpDown6.Value = 0.6     '5 - 6"     NumericUpDown
                    NumericUpDown7.Value = 0.3      '8 -10"     NumericUpDown
                    NumericUpDown8.Value = 1.2     '2"         NumericUpDown
                    NumericUpDown9.Value = 0.6      '3"         NumericUpDown
                    NumericUpDown10.Value = 0.6     '4"         NumericUpDown
                    NumericUpDown11.Value = 0.6     '5 - 6"     NumericUpDown
                    NumericUpDown12.Value = 0.4     '8" - 10"   NumericUpDown
                    NumericUpDown13.Value = 0.9    '2 - 2" 1/2 NumericUpDown
                    NumericUpDown14.Value = 0.9    '3"         NumericUpDown
                    RadioButton4.Checked = True
                Else                            'ako string postoji
                    tip_podataka = tip_string.Split(";")
                    NumericUpDown1.Value = CDbl(tip_podataka(0))        '1"
                    NumericUpDown2.Value = CDbl(tip_podataka(1))        '1" 1/2
                    NumericUpDown3.Value = CDbl(tip_podataka(2))        '2"
                    NumericUpDown4.Value = CDbl(tip_podataka(3))        '3"
                    NumericUpDown5.Value = CDbl(tip_podataka(4))        '4"
                    NumericUpDown6.Value = CDbl(tip_podataka(5))        '5-6"
                    NumericUpDown7.Value = CDbl(tip_podataka(6))        '8-10"
                    NumericUpDown8.Value = CDbl(tip_podataka(7))        '2"
                    NumericUpDown9.Value = CDbl(tip_podataka(8))        '3"
                    NumericUpDown10.Value = CDbl(tip_podataka(9))        '4'
                    NumericUpDown11.Value = CDbl(tip_podataka(10))        '5-6"
                    NumericUpDown12.Value = CDbl(tip_podataka(11))        '8 -10
                    NumericUpDown13.Value = CDbl(tip_podataka(12))        '2 - 2 1/2"
                    NumericUpDown14.Value = CDbl(tip_podataka(13))        '3"

                    If tip_podataka(14) = "1" Then
                        RadioButton4.Checked = True
                    End If
                    If tip_podataka(14) = "2" Then
                        RadioButton5.Checked = True
                    End If
                    If tip_podataka(14) = "3" Then
                        RadioButton6.Checked = True
                    End If
                    If tip_podataka(14) = "4" Then
                        RadioButton7.Checked = True
                    End If
                End If
            End If              'KRAJ ispunjenost 70 % talicona rubna kriva 70 %

            ' Same pattern again, using ocitaj_HRN100. Here the no-';' test sits in the Else of
            ' the error test, which gives the same result as the separate Ifs above, because the
            ' error branch exits.
            If (mypalleteWD.NumericUpDown2.Value = 100) Then      'ispunjenost 100 % talicona rubna kriva 100 %
                RadioButton10.Checked = True      ' ispunjenost 100

                Err.Number = 0
                tip_string = ocitaj_HRN100()

                If Err.Number <> 0 Then     'ako ne postoji R100.koef
                    NumericUpDown1.Value = 1.6           '1"         NumericUpDown
                    NumericUpDown2.Value = 0.4      '1" 1/2     NumericUpDown
                    NumericUpDown3.Value = 0.3      '2"         NumericUpDown
                    NumericUpDown4.Value = 1.3      '3"         NumericUpDown
                    NumericUpDown5.Value = 1.3     '4"         NumericUpDown
                    NumericUpDown6.Value = 1.3     '5 - 6"     NumericUpDown
                    NumericUpDown7.Value = 0.3      '8 -10"     NumericUpDown
                    NumericUpDown8.Value = 1.2     '2"         NumericUpDown
                    NumericUpDown9.Value = 0.6      '3"         NumericUpDown
                    NumericUpDown10.Value = 0.2     '4"         NumericUpDown
                    NumericUpDown11.Value = 1.3     '5 - 6"     NumericUpDown
                    NumericUpDown12.Value = 0.4     '8" - 10"   NumericUpDown
                    NumericUpDown13.Value = 0.9    '2 - 2" 1/2 NumericUpDown
                    NumericUpDown14.Value = 0.9    '3"         NumericUpDown
                    RadioButton4.Checked = True
                    Err.Number = 0
                    Exit Sub
                Else
                    If InStr(1, tip_string, ";") = 0 Then   'ako string NE postoji
                        NumericUpDown1.Value = 1.6           '1"         NumericUpDown
                        NumericUpDown2.Value = 0.4      '1" 1/2     NumericUpDown
                        NumericUpDown3.Value = 0.3      '2"         NumericUpDown
                        NumericUpDown4.Value = 1.3      '3"         NumericUpDown
                        NumericUpDown5.Value = 1.3     '4"         NumericUpDown
                        NumericUpDown6.Value = 1.3     '5 - 6"     NumericUpDown
                        NumericUpDown7.Value = 0.3      '8 -10"     NumericUpDown
                        NumericUpDown8.Value = 1.2     '2"         NumericUpDown
                        NumericUpDown9.Value = 0.6      '3"         NumericUpDown
                        NumericUpDown10.Value = 0.2     '4"         NumericUpDown
                        NumericUpDown11.Value = 1.3     '5 - 6"     NumericUpDown
                        NumericUpDown12.Value = 0.4     '8" - 10"   NumericUpDown
                        NumericUpDown13.Value = 0.9    '2 - 2" 1/2 NumericUpDown
                        NumericUpDown14.Value = 0.9    '3"         NumericUpDown
                        RadioButton4.Checked = True
                    Else
                        ' Parsing and field mapping are the same as in the 50 and 70 blocks.
                        tip_podataka = tip_string.Split(";")
                        NumericUpDown1.Value = CDbl(tip_podataka(0))        '1"
                        NumericUpDown2.Value = CDbl(tip_podataka(1))        '1" 1/2
                        NumericUpDown3.Value = CDbl(tip_podataka(2))        '2"
                        NumericUpDown4.Value = CDbl(tip_podataka(3))        '3"
                        NumericUpDown5.Value = CDbl(tip_podataka(4))        '4"
                        NumericUpDown6.Value = CDbl(tip_podataka(5))        '5-6"
                        NumericUpDown7.Value = CDbl(tip_podataka(6))        '8-10"
                        NumericUpDown8.Value = CDbl(tip_podataka(7))        '2"
                        NumericUpDown9.Value = CDbl(tip_podataka(8))        '3"
                        NumericUpDown10.Value = CDbl(tip_podataka(9))        '4'
                        NumericUpDown11.Value = CDbl(tip_podataka(10))        '5-6"
                        NumericUpDown12.Value = CDbl(tip_podataka(11))        '8 -10
                        NumericUpDown13.Value = CDbl(tip_podataka(12))        '2 - 2 1/2"
                        NumericUpDown14.Value = CDbl(tip_podataka(13))        '3"

                        If tip_podataka(14) = "1" Then
                            RadioButton4.Checked = True
                        End If
                        If tip_podataka(14) = "2" Then
                            RadioButton5.Checked = True
                        End If
                        If tip_podataka(14) = "3" Then
                            RadioButton6.Checked = True
                        End If
                        If tip_podataka(14) = "4" Then
                            RadioButton7.Checked = True
                        End If
                    End If
                End If
            End If                              'KRAJ ispunjenost 100 % talicona rubna kriva 100 %
        End If                                  'TIP PRORACUNA HRN

    End Sub

    ''' <summary>
    ''' Has no statements. Choosing this building type only changes the index Button2 writes, which
    ''' is 3.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        'industrijska zgrada
    End Sub

    ''' <summary>
    ''' Reloads the 50 set when RadioButton8 changes. CheckedChanged is raised both when the button
    ''' becomes checked and when it becomes unchecked, and this handler does not test Checked, so it
    ''' runs on either change. It fills only NumericUpDown1 to NumericUpDown14 and never touches the
    ''' building-type buttons, so the building type stays as it was.
    ''' </summary>
    Private Sub RadioButton8_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton8.CheckedChanged
        On Error Resume Next
        Dim tip_string As String
        Dim tip_podataka(14) As String

        'ispunjenost 50 % talicona rubna kriva 50 %
        Err.Number = 0
        ' Err was cleared just above, so a nonzero value below comes only from this call.
        tip_string = ocitaj_HRN50()

        ' Unlike the load path, this fallback does not reset RadioButton4.
        If Err.Number <> 0 Then     'ako ne postoji HNR50.koef
            NumericUpDown1.Value = 2.5           '1"         NumericUpDown
            NumericUpDown2.Value = 0.8      '1" 1/2     NumericUpDown
            NumericUpDown3.Value = 0.5      '2"         NumericUpDown
            NumericUpDown4.Value = 0.8      '3"         NumericUpDown
            NumericUpDown5.Value = 0.8     '4"         NumericUpDown
            NumericUpDown6.Value = 0.8     '5 - 6"     NumericUpDown
            NumericUpDown7.Value = 0.5      '8 -10"     NumericUpDown
            NumericUpDown8.Value = 2.0     '2"         NumericUpDown
            NumericUpDown9.Value = 0.8      '3"         NumericUpDown
            NumericUpDown10.Value = 0.8     '4"         NumericUpDown
            NumericUpDown11.Value = 0.8     '5 - 6"     NumericUpDown
            NumericUpDown12.Value = 0.6     '8" - 10"   NumericUpDown
            NumericUpDown13.Value = 0.8    '2 - 2" 1/2 NumericUpDown
            NumericUpDown14.Value = 0.8    '3"         NumericUpDown
            Err.Number = 0
            Exit Sub
        End If

        If InStr(1, tip_string, ";") = 0 Then   'ako string NE postoji
            NumericUpDown1.Value = 2.5           '1"         NumericUpDown
            NumericUpDown2.Value = 0.8      '1" 1/2     NumericUpDown
            NumericUpDown3.Value = 0.5      '2"         NumericUpDown
            NumericUpDown4.Value = 0.8      '3"         NumericUpDown
            NumericUpDown5.Value = 0.8     '4"         NumericUpDown
            NumericUpDown6.Value = 0.8     '5 - 6"     NumericUpDown
            NumericUpDown7.Value = 0.5      '8 -10"     NumericUpDown
            NumericUpDown8.Value = 2.0     '2"         NumericUpDown
            NumericUpDown9.Value = 0.8      '3"         NumericUpDown
            NumericUpDown10.Value = 0.8     '4"         NumericUpDown
            NumericUpDown11.Value = 0.8     '5 - 6"     NumericUpDown
            NumericUpDown12.Value = 0.6     '8" - 10"   NumericUpDown
            NumericUpDown13.Value = 0.8    '2 - 2" 1/2 NumericUpDown
            NumericUpDown14.Value = 0.8    '3"         NumericUpDown
        Else                                    'ako string postoji
            ' Field 14 of the record is read nowhere in this handler; only fields 0 to 13 are
            ' used.
            tip_podataka = tip_string.Split(";")
            NumericUpDown1.Value = CDbl(tip_podataka(0))        '1"
            NumericUpDown2.Value = CDbl(tip_podataka(1))        '1" 1/2
            NumericUpDown3.Value = CDbl(tip_podataka(2))        '2"
            NumericUpDown4.Value = CDbl(tip_podataka(3))        '3"
            NumericUpDown5.Value = CDbl(tip_podataka(4))        '4"
            NumericUpDown6.Value = CDbl(tip_podataka(5))        '5-6"
            NumericUpDown7.Value = CDbl(tip_podataka(6))        '8-10"
            NumericUpDown8.Value = CDbl(tip_podataka(7))        '2"
            NumericUpDown9.Value = CDbl(tip_podataka(8))        '3"
            NumericUpDown10.Value = CDbl(tip_podataka(9))        '4'
            NumericUpDown11.Value = CDbl(tip_podataka(10))        '5-6"
            NumericUpDown12.Value = CDbl(tip_podataka(11))        '8 -10
            NumericUpDown13.Value = CDbl(tip_podataka(12))        '2 - 2 1/2"
            NumericUpDown14.Value = CDbl(tip_podataka(13))        '3"
        End If
    End Sub

    ''' <summary>
    ''' Same steps as RadioButton8_CheckedChanged, using ocitaj_HRN70 and the 70 default set, and it
    ''' likewise runs on both check and uncheck.
    ''' </summary>
    Private Sub RadioButton9_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton9.CheckedChanged
        On Error Resume Next
        Dim tip_string As String
        Dim tip_podataka(14) As String

        'ispunjenost 70 % talicona rubna kriva 70 %
        Err.Number = 0
        tip_string = ocitaj_HRN70()

        If Err.Number <> 0 Then     'ako ne postoji HNR70.koef
            NumericUpDown1.Value = 2           '1"         NumericUpDown
            NumericUpDown2.Value = 0.5      '1" 1/2     NumericUpDown
            NumericUpDown3.Value = 0.3      '2"         NumericUpDown
            NumericUpDown4.Value = 0.5      '3"         NumericUpDown
            NumericUpDown5.Value = 0.6     '4"         NumericUpDown
            NumericUpDown6.Value = 0.6     '5 - 6"     NumericUpDown
            NumericUpDown7.Value = 0.3      '8 -10"     NumericUpDown
            NumericUpDown8.Value = 1.2     '2"         NumericUpDown
            NumericUpDown9.Value = 0.6      '3"         NumericUpDown
            NumericUpDown10.Value = 0.6     '4"         NumericUpDown
            NumericUpDown11.Value = 0.6     '5 - 6"     NumericUpDown
            NumericUpDown12.Value = 0.4     '8" - 10"   NumericUpDown
            NumericUpDown13.Value = 0.9    '2 - 2" 1/2 NumericUpDown
            NumericUpDown14.Value = 0.9    '3"         NumericUpDown
            Err.Number = 0
            Exit Sub
        End If
        If InStr(1, tip_string, ";") = 0 Then   'ako string NE postoji
            NumericUpDown1.Value = 2           '1"         NumericUpDown
            NumericUpDown2.Value = 0.5      '1" 1/2     NumericUpDown
            NumericUpDown3.Value = 0.3      '2"         NumericUpDown
            NumericUpDown4.Value = 0.5      '3"         NumericUpDown
            NumericUpDown5.Value = 0.6     '4"         NumericUpDown
            NumericUpDown6.Value = 0.6     '5 - 6"     NumericUpDown
            NumericUpDown7.Value = 0.3      '8 -10"     NumericUpDown
            NumericUpDown8.Value = 1.2     '2"         NumericUpDown
            NumericUpDown9.Value = 0.6      '3"         NumericUpDown
            NumericUpDown10.Value = 0.6     '4"         NumericUpDown
            NumericUpDown11.Value = 0.6     '5 - 6"     NumericUpDown
            NumericUpDown12.Value = 0.4     '8" - 10"   NumericUpDown
            NumericUpDown13.Value = 0.9    '2 - 2" 1/2 NumericUpDown
            NumericUpDown14.Value = 0.9    '3"         NumericUpDown
        Else                                  'ako string postoji
            ' A record with fewer than 14 fields makes the first missing index fail, and the
            ' remaining controls keep their previous values.
            tip_podataka = tip_string.Split(";")
            NumericUpDown1.Value = CDbl(tip_podataka(0))        '1"
            NumericUpDown2.Value = CDbl(tip_podataka(1))        '1" 1/2
            NumericUpDown3.Value = CDbl(tip_podataka(2))        '2"
            NumericUpDown4.Value = CDbl(tip_podataka(3))        '3"
            NumericUpDown5.Value = CDbl(tip_podataka(4))        '4"
            NumericUpDown6.Value = CDbl(tip_podataka(5))        '5-6"
            NumericUpDown7.Value = CDbl(tip_podataka(6))        '8-10"
            NumericUpDown8.Value = CDbl(tip_podataka(7))        '2"
            NumericUpDown9.Value = CDbl(tip_podataka(8))        '3"
            NumericUpDown10.Value = CDbl(tip_podataka(9))        '4'
            NumericUpDown11.Value = CDbl(tip_podataka(10))        '5-6"
            NumericUpDown12.Value = CDbl(tip_podataka(11))        '8 -10
            NumericUpDown13.Value = CDbl(tip_podataka(12))        '2 - 2 1/2"
            NumericUpDown14.Value = CDbl(tip_podataka(13))        '3"
        End If
    End Sub

    ''' <summary>
    ''' Same steps as RadioButton8_CheckedChanged, using ocitaj_HRN100 and the 100 default set.
    ''' </summary>
    Private Sub RadioButton10_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton10.CheckedChanged
        On Error Resume Next
        Dim tip_string As String
        Dim tip_podataka(14) As String

        'ispunjenost 100 % talicona rubna kriva 100 %
        Err.Number = 0
        tip_string = ocitaj_HRN100()

        ' The fallback numbers must match the 100 set in Button3_Click and Form_din_Load.
        If Err.Number <> 0 Then     'ako ne postoji R100.koef
            NumericUpDown1.Value = 1.6           '1"         NumericUpDown
            NumericUpDown2.Value = 0.4      '1" 1/2     NumericUpDown
            NumericUpDown3.Value = 0.3      '2"         NumericUpDown
            NumericUpDown4.Value = 1.3      '3"         NumericUpDown
            NumericUpDown5.Value = 1.3     '4"         NumericUpDown
            NumericUpDown6.Value = 1.3     '5 - 6"     NumericUpDown
            NumericUpDown7.Value = 0.3      '8 -10"     NumericUpDown
            NumericUpDown8.Value = 1.2     '2"         NumericUpDown
            NumericUpDown9.Value = 0.6      '3"         NumericUpDown
            NumericUpDown10.Value = 0.2     '4"         NumericUpDown
            NumericUpDown11.Value = 1.3     '5 - 6"     NumericUpDown
            NumericUpDown12.Value = 0.4     '8" - 10"   NumericUpDown
            NumericUpDown13.Value = 0.9    '2 - 2" 1/2 NumericUpDown
            NumericUpDown14.Value = 0.9    '3"         NumericUpDown
            Err.Number = 0
            Exit Sub
        End If
        If InStr(1, tip_string, ";") = 0 Then   'ako string NE postoji
            NumericUpDown1.Value = 1.6           '1"         NumericUpDown
            NumericUpDown2.Value = 0.4      '1" 1/2     NumericUpDown
            NumericUpDown3.Value = 0.3      '2"         NumericUpDown
            NumericUpDown4.Value = 1.3      '3"         NumericUpDown
            NumericUpDown5.Value = 1.3     '4"         NumericUpDown
            NumericUpDown6.Value = 1.3     '5 - 6"     NumericUpDown
            NumericUpDown7.Value = 0.3      '8 -10"     NumericUpDown
            NumericUpDown8.Value = 1.2     '2"         NumericUpDown
            NumericUpDown9.Value = 0.6      '3"         NumericUpDown
            NumericUpDown10.Value = 0.2     '4"         NumericUpDown
            NumericUpDown11.Value = 1.3     '5 - 6"     NumericUpDown
            NumericUpDown12.Value = 0.4     '8" - 10"   NumericUpDown
            NumericUpDown13.Value = 0.9    '2 - 2" 1/2 NumericUpDown
            NumericUpDown14.Value = 0.9    '3"         NumericUpDown
        Else                                    'ako string postoji
            ' The parsed values overwrite whatever the previously checked set left in the
            ' controls.
            tip_podataka = tip_string.Split(";")
            NumericUpDown1.Value = CDbl(tip_podataka(0))        '1"
            NumericUpDown2.Value = CDbl(tip_podataka(1))        '1" 1/2
            NumericUpDown3.Value = CDbl(tip_podataka(2))        '2"
            NumericUpDown4.Value = CDbl(tip_podataka(3))        '3"
            NumericUpDown5.Value = CDbl(tip_podataka(4))        '4"
            NumericUpDown6.Value = CDbl(tip_podataka(5))        '5-6"
            NumericUpDown7.Value = CDbl(tip_podataka(6))        '8-10"
            NumericUpDown8.Value = CDbl(tip_podataka(7))        '2"
            NumericUpDown9.Value = CDbl(tip_podataka(8))        '3"
            NumericUpDown10.Value = CDbl(tip_podataka(9))        '4'
            NumericUpDown11.Value = CDbl(tip_podataka(10))        '5-6"
            NumericUpDown12.Value = CDbl(tip_podataka(11))        '8 -10
            NumericUpDown13.Value = CDbl(tip_podataka(12))        '2 - 2 1/2"
            NumericUpDown14.Value = CDbl(tip_podataka(13))        '3"

        End If
    End Sub

    ''' <summary>
    ''' Runs after the form is first displayed, so the images are set and the position changed on a
    ''' form that is already visible. Assigning Location is what moves it; the StartPosition
    ''' assignment only records manual placement.
    ''' </summary>
    Private Sub Form_din_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim loScreen As Screen
        Dim loScreens() As Screen

        ' ResizeImageForButton is given the resource, the button and 30, and its result becomes
        ' the button image, centred and placed before the text.
        Button1.Image = ResizeImageForButton(My.Resources.zatvori, Button1, 30)
        Button1.ImageAlign = ContentAlignment.MiddleCenter
        Button1.TextImageRelation = TextImageRelation.ImageBeforeText

        Button2.Image = ResizeImageForButton(My.Resources.potvrdi, Button2, 30)
        Button2.ImageAlign = ContentAlignment.MiddleCenter
        Button2.TextImageRelation = TextImageRelation.ImageBeforeText

        ' The screen is taken from mypalleteWD, so the form centres on the monitor that holds that
        ' control rather than on the primary one.
        Dim loCurrentScreen As Screen = Screen.FromControl(mypalleteWD)
        loScreens = Screen.AllScreens

        ' If no entry matches, the loop ends without changing Location, and the form stays where
        ' its start position put it.
        For Each loScreen In loScreens
            ' Screen.ToString includes the bounds, working area, primary flag and device name, so
            ' two entries match only when all of these agree.
            If (loScreen.ToString() = loCurrentScreen.ToString()) Then
                Me.StartPosition = FormStartPosition.Manual
                ' The offset comes from the WorkingArea size and is added to WorkingArea.Location. For
                ' example, a 1920 x 1040 working area and a 700 x 650 form give (610, 195). On a
                ' monitor whose working area starts at (1920, 0), that places the form at (2530, 195).
                ' "/" yields a Double, so a half-pixel result is rounded when stored in the
                ' Integer.
                Dim Center_Height As Integer = (loScreen.WorkingArea.Height / 2) - (Me.Height / 2)
                Dim Center_Width As Integer = (loScreen.WorkingArea.Width / 2) - (Me.Width / 2)
                Me.Location = loScreen.WorkingArea.Location + New Point(Center_Width, Center_Height)
                ' Leaves the loop after the first match, so Location is set once.
                Exit For
            End If
        Next

        ' With the control box hidden, the title bar has no close, minimise or maximise buttons,
        ' so Button1 and Button2 are the form's own ways to close it.
        Me.ControlBox = False

    End Sub
End Class
