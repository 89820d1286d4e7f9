' Fills the coefficient lists for whichever method the palette's radio buttons select: SAMING_K
' and SAMING_Q, DIN_1986, or HRN, each with 15 entries at indices 0 to 14. For each selected list
' the function appends 15 zero slots and reads a semicolon-separated line from its reader
' function. If the read raised an error or the line has no ';', the slots get built-in defaults;
' otherwise they get the split fields. For HRN, the value 100, 70 or 50 in NumericUpDown2 picks
' one of three readers and default sets. Errors never escape, because the whole function runs
' under On Error Resume Next and tests Err.Number after each read.
Imports System.Runtime.InteropServices.Marshal
Imports CalvoTor.ISSdllv17
Partial Module Module1_n

    ''' <summary>
    ''' Declared without a return type, so it returns Object; the SAMING error path returns the
    ''' Integer 0, while every other exit returns True.
    ''' </summary>
    Public Function PROVJERI_koeficijente()

        ' Every runtime error from here on is swallowed and execution resumes at the next
        ' statement. Failures show up only through the Err.Number checks or as list slots left
        ' unchanged, so a short split line or an unusable field never stops the function.
        On Error Resume Next

        Dim linija As String
        Dim linija_q As String


        ' Each radio-button block is tested with its own If rather than ElseIf, so every checked
        ' block runs in order unless an earlier error path has already returned.
        If mypalleteWD.RadioButton2.Checked = True Then
            Dim ii As Integer

            ' Appends 15 zero slots to each list so that the Item writes at indices 0 to 14 below
            ' have entries to land on. Entries are appended, not replaced, and every write below
            ' targets indices 0 to 14.
            For ii = 0 To 14 Step 1
                SAMING_K.Add(0.0)
                SAMING_Q.Add(0.0)


            Next ii

            ' Clears any earlier error so that the test below reflects only the two reader calls.
            Err.Number = 0

            ' Both readers are called before the error test, so under Resume Next a failure in the
            ' first still lets the second run, and the single test covers either failure.
            linija = ocitaj_saming_K()
            linija_q = ocitaj_saming_Q()
            ' A failure in either reader sends both lists to the defaults and ends the function at
            ' once, skipping the DIN and HRN blocks.
            If Err.Number <> 0 Then

                ' Built-in SAMING K defaults, one per index, matching the fifteen fields a stored
                ' line supplies.
                SAMING_K.Item(0) = 3.6
                SAMING_K.Item(1) = 0.5
                SAMING_K.Item(2) = 0.5
                SAMING_K.Item(3) = 0.7
                SAMING_K.Item(4) = 2.0
                SAMING_K.Item(5) = 2.0
                SAMING_K.Item(6) = 0.5
                SAMING_K.Item(7) = 0.5
                SAMING_K.Item(8) = 2.71
                SAMING_K.Item(9) = 2.62
                SAMING_K.Item(10) = 2.0
                SAMING_K.Item(11) = 2.0
                SAMING_K.Item(12) = 0.5
                SAMING_K.Item(13) = 0.5
                SAMING_K.Item(14) = 1.0


                SAMING_Q.Item(0) = 1.2
                SAMING_Q.Item(1) = 0.17
                SAMING_Q.Item(2) = 0.17
                SAMING_Q.Item(3) = 0.22
                SAMING_Q.Item(4) = 0.67
                SAMING_Q.Item(5) = 0.67
                SAMING_Q.Item(6) = 0.17
                SAMING_Q.Item(7) = 0.17
                SAMING_Q.Item(8) = 0.89
                SAMING_Q.Item(9) = 0.86
                SAMING_Q.Item(10) = 0.67
                SAMING_Q.Item(11) = 0.67
                SAMING_Q.Item(12) = 0.17
                SAMING_Q.Item(13) = 0.17
                SAMING_Q.Item(14) = 1.0
                ' Resets Err so the error handled here is not left set after the early return.
                Err.Number = 0

                ' Returns 0 here, where the other exits return True.
                Return 0
            End If
            ' InStr gives 0 when a line has no ';', which includes an empty line. Both lines are
            ' tested here, so either line without ';' sends both lists to the defaults.
            If InStr(1, linija, ";") = 0 OrElse InStr(1, linija_q, ";") = 0 Then

                ' Repeats the error-path defaults for both lists; nothing shares the two sets, so
                ' a change to one has to be copied to the other to keep both fallbacks equal.
                SAMING_K.Item(0) = 3.6
                SAMING_K.Item(1) = 0.5
                SAMING_K.Item(2) = 0.5
                SAMING_K.Item(3) = 0.7
                SAMING_K.Item(4) = 2.0
                SAMING_K.Item(5) = 2.0
                SAMING_K.Item(6) = 0.5
                SAMING_K.Item(7) = 0.5
                SAMING_K.Item(8) = 2.71
                SAMING_K.Item(9) = 2.62
                SAMING_K.Item(10) = 2.0
                SAMING_K.Item(11) = 2.0
                SAMING_K.Item(12) = 0.5
                SAMING_K.Item(13) = 0.5
                SAMING_K.Item(14) = 1.0

                SAMING_Q.Item(0) = 1.2
                SAMING_Q.Item(1) = 0.17
                SAMING_Q.Item(2) = 0.17
                SAMING_Q.Item(3) = 0.22
                SAMING_Q.Item(4) = 0.67
                SAMING_Q.Item(5) = 0.67
                SAMING_Q.Item(6) = 0.17
                SAMING_Q.Item(7) = 0.17
                SAMING_Q.Item(8) = 0.89
                SAMING_Q.Item(9) = 0.86
                SAMING_Q.Item(10) = 0.67
                SAMING_Q.Item(11) = 0.67
                SAMING_Q.Item(12) = 0.17
                SAMING_Q.Item(13) = 0.17
                SAMING_Q.Item(14) = 1.0


            Else
                Dim linijaSplit As String()
                Dim linijaSplit_q As String()
                ' Split on ';' keeps every field, empty ones included; "3.6;0.5;" gives three
                ' fields, the last one empty. Fields past index 14 are never read.
                linijaSplit = linija.Split(";")
                linijaSplit_q = linija_q.Split(";")

                ' Fields are written to their slots in order. With a three-field line such as
                ' "1;2;3", reading linijaSplit(3) raises an index error that Resume Next skips, so
                ' slots 3 to 14 keep their earlier values (0.0 if the list started empty). A field
                ' that cannot be stored is skipped the same way.
                SAMING_K.Item(0) = linijaSplit(0)
                SAMING_K.Item(1) = linijaSplit(1)
                SAMING_K.Item(2) = linijaSplit(2)
                SAMING_K.Item(3) = linijaSplit(3)
                SAMING_K.Item(4) = linijaSplit(4)
                SAMING_K.Item(5) = linijaSplit(5)
                SAMING_K.Item(6) = linijaSplit(6)
                SAMING_K.Item(7) = linijaSplit(7)
                SAMING_K.Item(8) = linijaSplit(8)
                SAMING_K.Item(9) = linijaSplit(9)
                SAMING_K.Item(10) = linijaSplit(10)
                SAMING_K.Item(11) = linijaSplit(11)
                SAMING_K.Item(12) = linijaSplit(12)
                SAMING_K.Item(13) = linijaSplit(13)
                SAMING_K.Item(14) = linijaSplit(14)

                ' Q fields come from the second line on their own, so the two lines may hold
                ' different numbers of fields, and each list is filled only as far as its own line
                ' reaches.
                SAMING_Q.Item(0) = linijaSplit_q(0)
                SAMING_Q.Item(1) = linijaSplit_q(1)
                SAMING_Q.Item(2) = linijaSplit_q(2)
                SAMING_Q.Item(3) = linijaSplit_q(3)
                SAMING_Q.Item(4) = linijaSplit_q(4)
                SAMING_Q.Item(5) = linijaSplit_q(5)
                SAMING_Q.Item(6) = linijaSplit_q(6)
                SAMING_Q.Item(7) = linijaSplit_q(7)
                SAMING_Q.Item(8) = linijaSplit_q(8)
                SAMING_Q.Item(9) = linijaSplit_q(9)
                SAMING_Q.Item(10) = linijaSplit_q(10)
                SAMING_Q.Item(11) = linijaSplit_q(11)
                SAMING_Q.Item(12) = linijaSplit_q(12)
                SAMING_Q.Item(13) = linijaSplit_q(13)
                SAMING_Q.Item(14) = linijaSplit_q(14)

            End If

        End If

        If mypalleteWD.RadioButton1.Checked = True Then
            ' Clears Err first, so the test below sees only the reader call and the append loop,
            ' which both run before it.
            Err.Number = 0
            Dim linija_DIN As String
            ' In this block the reader runs before the zero slots are appended.
            linija_DIN = ocitaj_din()

            Dim ii As Integer
            For ii = 0 To 14 Step 1
                DIN_1986.Add(0.0)
            Next ii

            ' On an error, the DIN defaults are written and the function returns True at once,
            ' skipping the HRN block.
            If Err.Number <> 0 Then
                DIN_1986.Item(0) = 2.5
                DIN_1986.Item(1) = 1.0
                DIN_1986.Item(2) = 0.5
                DIN_1986.Item(3) = 1.0
                DIN_1986.Item(4) = 1.0
                DIN_1986.Item(5) = 1.0
                DIN_1986.Item(6) = 0.5
                DIN_1986.Item(7) = 1.0
                DIN_1986.Item(8) = 1.0
                DIN_1986.Item(9) = 1.0
                DIN_1986.Item(10) = 2.0
                DIN_1986.Item(11) = 2.0
                DIN_1986.Item(12) = 1.0
                DIN_1986.Item(13) = 1.0
                DIN_1986.Item(14) = 1.0
                Err.Number = 0
                Return True
            End If
            ' A line without ';', an empty one included, is treated as absent, and the same
            ' defaults as the error path are used.
            If InStr(1, linija_DIN, ";") = 0 Then
                DIN_1986.Item(0) = 2.5
                DIN_1986.Item(1) = 1.0
                DIN_1986.Item(2) = 0.5
                DIN_1986.Item(3) = 1.0
                DIN_1986.Item(4) = 1.0
                DIN_1986.Item(5) = 1.0
                DIN_1986.Item(6) = 0.5
                DIN_1986.Item(7) = 1.0
                DIN_1986.Item(8) = 1.0
                DIN_1986.Item(9) = 1.0
                DIN_1986.Item(10) = 2.0
                DIN_1986.Item(11) = 2.0
                DIN_1986.Item(12) = 1.0
                DIN_1986.Item(13) = 1.0
                DIN_1986.Item(14) = 1.0
            Else
                Dim linijaSplit_DIN As String()

                ' Same field-by-field copy as for SAMING: a missing or unusable field raises an
                ' error that is skipped, and its slot keeps its earlier value.
                linijaSplit_DIN = linija_DIN.Split(";")
                DIN_1986.Item(0) = linijaSplit_DIN(0)
                DIN_1986.Item(1) = linijaSplit_DIN(1)
                DIN_1986.Item(2) = linijaSplit_DIN(2)
                DIN_1986.Item(3) = linijaSplit_DIN(3)
                DIN_1986.Item(4) = linijaSplit_DIN(4)
                DIN_1986.Item(5) = linijaSplit_DIN(5)
                DIN_1986.Item(6) = linijaSplit_DIN(6)
                DIN_1986.Item(7) = linijaSplit_DIN(7)
                DIN_1986.Item(8) = linijaSplit_DIN(8)
                DIN_1986.Item(9) = linijaSplit_DIN(9)
                DIN_1986.Item(10) = linijaSplit_DIN(10)
                DIN_1986.Item(11) = linijaSplit_DIN(11)
                DIN_1986.Item(12) = linijaSplit_DIN(12)
                DIN_1986.Item(13) = linijaSplit_DIN(13)
                DIN_1986.Item(14) = linijaSplit_DIN(14)
            End If

        End If

        ' NumericUpDown2 selects one of three readers and default sets; any value other than 100,
        ' 70 or 50 leaves HRN untouched, and the function still returns True.
        If mypalleteWD.RadioButton3.Checked = True Then

            Dim linija_HRN100 As String
            Dim linija_HRN70 As String
            Dim linija_HRN50 As String

            ' Value 100 path. Err is cleared and the reader is called before the zero slots are
            ' added, so the check after the loop covers both.
            If mypalleteWD.NumericUpDown2.Value = 100 Then

                Err.Number = 0

                linija_HRN100 = ocitaj_HRN100()
                Dim ii As Integer
                For ii = 0 To 14 Step 1
                    HRN.Add(0.0)
                Next ii
                ' A read error fills the 100 defaults and returns True straight away.
                If Err.Number <> 0 Then

                    HRN.Item(0) = 1.6
                    HRN.Item(1) = 0.4
                    HRN.Item(2) = 0.3
                    HRN.Item(3) = 1.3
                    HRN.Item(4) = 1.3
                    HRN.Item(5) = 1.3
                    HRN.Item(6) = 0.3
                    HRN.Item(7) = 1.2
                    HRN.Item(8) = 0.6
                    HRN.Item(9) = 0.2
                    HRN.Item(10) = 1.3
                    HRN.Item(11) = 0.4
                    HRN.Item(12) = 0.9
                    HRN.Item(13) = 0.9
                    HRN.Item(14) = 1.0

                    Err.Number = 0
                    Return True

                End If
                ' No ';' in the line gives the same defaults as the error path above.
                If InStr(1, linija_HRN100, ";") = 0 Then
                    HRN.Item(0) = 1.6
                    HRN.Item(1) = 0.4
                    HRN.Item(2) = 0.3
                    HRN.Item(3) = 1.3
                    HRN.Item(4) = 1.3
                    HRN.Item(5) = 1.3
                    HRN.Item(6) = 0.3
                    HRN.Item(7) = 1.2
                    HRN.Item(8) = 0.6
                    HRN.Item(9) = 0.2
                    HRN.Item(10) = 1.3
                    HRN.Item(11) = 0.4
                    HRN.Item(12) = 0.9
                    HRN.Item(13) = 0.9
                    HRN.Item(14) = 1.0

                Else
                    Dim linijaSplit_HRN100 As String()

                    ' For example, "1.6;0.4" fills slots 0 and 1 only; indices 2 to 14 raise
                    ' skipped errors and keep their prior values.
                    linijaSplit_HRN100 = linija_HRN100.Split(";")
                    HRN.Item(0) = linijaSplit_HRN100(0)
                    HRN.Item(1) = linijaSplit_HRN100(1)
                    HRN.Item(2) = linijaSplit_HRN100(2)
                    HRN.Item(3) = linijaSplit_HRN100(3)
                    HRN.Item(4) = linijaSplit_HRN100(4)
                    HRN.Item(5) = linijaSplit_HRN100(5)
                    HRN.Item(6) = linijaSplit_HRN100(6)
                    HRN.Item(7) = linijaSplit_HRN100(7)
                    HRN.Item(8) = linijaSplit_HRN100(8)
                    HRN.Item(9) = linijaSplit_HRN100(9)
                    HRN.Item(10) = linijaSplit_HRN100(10)
                    HRN.Item(11) = linijaSplit_HRN100(11)
                    HRN.Item(12) = linijaSplit_HRN100(12)
                    HRN.Item(13) = linijaSplit_HRN100(13)
                    HRN.Item(14) = linijaSplit_HRN100(14)

                End If
            End If

            ' Value 70 path, built like the 100 path but with its own reader and defaults. The
            ' tests are separate Ifs, but only one can match because the control holds a single
            ' value.
            If mypalleteWD.NumericUpDown2.Value = 70 Then

                Err.Number = 0

                linija_HRN70 = ocitaj_HRN70()
                Dim ii As Integer
                For ii = 0 To 14 Step 1
                    HRN.Add(0.0)
                Next ii

                ' A read error writes the 70 defaults and returns True, leaving Err cleared.
                If Err.Number <> 0 Then

                    ' The 70 defaults differ from the 100 set at indices 0, 1, 3, 4, 5, 9 and 10
                    ' and match it elsewhere.
                    HRN.Item(0) = 2.0
                    HRN.Item(1) = 0.5
                    HRN.Item(2) = 0.3
                    HRN.Item(3) = 0.5
                    HRN.Item(4) = 0.6
                    HRN.Item(5) = 0.6
                    HRN.Item(6) = 0.3
                    HRN.Item(7) = 1.2
                    HRN.Item(8) = 0.6
                    HRN.Item(9) = 0.6
                    HRN.Item(10) = 0.6
                    HRN.Item(11) = 0.4
                    HRN.Item(12) = 0.9
                    HRN.Item(13) = 0.9
                    HRN.Item(14) = 1.0
                    Err.Number = 0
                    Return True

                End If
                ' Fallback to the same 70 defaults when the line holds no ';'.
                If InStr(1, linija_HRN70, ";") = 0 Then
                    HRN.Item(0) = 2.0
                    HRN.Item(1) = 0.5
                    HRN.Item(2) = 0.3
                    HRN.Item(3) = 0.5
                    HRN.Item(4) = 0.6
                    HRN.Item(5) = 0.6
                    HRN.Item(6) = 0.3
                    HRN.Item(7) = 1.2
                    HRN.Item(8) = 0.6
                    HRN.Item(9) = 0.6
                    HRN.Item(10) = 0.6
                    HRN.Item(11) = 0.4
                    HRN.Item(12) = 0.9
                    HRN.Item(13) = 0.9
                    HRN.Item(14) = 1.0
                Else
                    Dim linijaSplit_HRN70 As String()

                    ' Copies up to 15 fields; short lines leave the remaining slots as they were,
                    ' for the same reason as in the 100 path.
                    linijaSplit_HRN70 = linija_HRN70.Split(";")
                    HRN.Item(0) = linijaSplit_HRN70(0)
                    HRN.Item(1) = linijaSplit_HRN70(1)
                    HRN.Item(2) = linijaSplit_HRN70(2)
                    HRN.Item(3) = linijaSplit_HRN70(3)
                    HRN.Item(4) = linijaSplit_HRN70(4)
                    HRN.Item(5) = linijaSplit_HRN70(5)
                    HRN.Item(6) = linijaSplit_HRN70(6)
                    HRN.Item(7) = linijaSplit_HRN70(7)
                    HRN.Item(8) = linijaSplit_HRN70(8)
                    HRN.Item(9) = linijaSplit_HRN70(9)
                    HRN.Item(10) = linijaSplit_HRN70(10)
                    HRN.Item(11) = linijaSplit_HRN70(11)
                    HRN.Item(12) = linijaSplit_HRN70(12)
                    HRN.Item(13) = linijaSplit_HRN70(13)
                    HRN.Item(14) = linijaSplit_HRN70(14)

                End If
            End If

            ' Value 50 path, with the same structure, its own reader and its own defaults.
            If mypalleteWD.NumericUpDown2.Value = 50 Then

                Err.Number = 0

                linija_HRN50 = ocitaj_HRN50()
                Dim ii As Integer
                For ii = 0 To 14 Step 1
                    HRN.Add(0.0)
                Next ii
                ' A read error writes the 50 defaults and returns True immediately.
                If Err.Number <> 0 Then
                    HRN.Item(0) = 2.5
                    HRN.Item(1) = 0.8
                    HRN.Item(2) = 0.5
                    HRN.Item(3) = 0.8
                    HRN.Item(4) = 0.8
                    HRN.Item(5) = 0.8
                    HRN.Item(6) = 0.5
                    HRN.Item(7) = 2.0
                    HRN.Item(8) = 0.8
                    HRN.Item(9) = 0.8
                    HRN.Item(10) = 0.8
                    HRN.Item(11) = 0.6
                    HRN.Item(12) = 0.8
                    HRN.Item(13) = 0.8
                    HRN.Item(14) = 1.0

                    Err.Number = 0
                    Return True

                End If
                ' Without a ';' in the line, the 50 defaults are used, just as on a read error.
                If InStr(1, linija_HRN50, ";") = 0 Then
                    HRN.Item(0) = 2.5
                    HRN.Item(1) = 0.8
                    HRN.Item(2) = 0.5
                    HRN.Item(3) = 0.8
                    HRN.Item(4) = 0.8
                    HRN.Item(5) = 0.8
                    HRN.Item(6) = 0.5
                    HRN.Item(7) = 2.0
                    HRN.Item(8) = 0.8
                    HRN.Item(9) = 0.8
                    HRN.Item(10) = 0.8
                    HRN.Item(11) = 0.6
                    HRN.Item(12) = 0.8
                    HRN.Item(13) = 0.8
                    HRN.Item(14) = 1.0

                Else
                    Dim linijaSplit_HRN50 As String()

                    ' Field-by-field copy as in the other paths; extra fields beyond index 14 are
                    ' ignored.
                    linijaSplit_HRN50 = linija_HRN50.Split(";")
                    HRN.Item(0) = linijaSplit_HRN50(0)
                    HRN.Item(1) = linijaSplit_HRN50(1)
                    HRN.Item(2) = linijaSplit_HRN50(2)
                    HRN.Item(3) = linijaSplit_HRN50(3)
                    HRN.Item(4) = linijaSplit_HRN50(4)
                    HRN.Item(5) = linijaSplit_HRN50(5)
                    HRN.Item(6) = linijaSplit_HRN50(6)
                    HRN.Item(7) = linijaSplit_HRN50(7)
                    HRN.Item(8) = linijaSplit_HRN50(8)
                    HRN.Item(9) = linijaSplit_HRN50(9)
                    HRN.Item(10) = linijaSplit_HRN50(10)
                    HRN.Item(11) = linijaSplit_HRN50(11)
                    HRN.Item(12) = linijaSplit_HRN50(12)
                    HRN.Item(13) = linijaSplit_HRN50(13)
                    HRN.Item(14) = linijaSplit_HRN50(14)

                End If
            End If
        End If
        ' Reached when no early return fired, including when no radio button is checked or
        ' NumericUpDown2 holds a value other than 100, 70 or 50.
        Return True

    End Function
End Module
