' Builds coordinate strings for 45-degree duct fittings from dimension coefficients, and stores
' user settings as string values under one per-user registry subkey. Each registry reader writes a
' default back when the value is blank. The calculation functions do no I/O. Each one derives a
' few doubles and joins them into an "ISSObjekt/" string of six slash-separated x;y pairs, with
' unused pairs left as "0;0"; the reverse variants compute the same values but put some pairs in
' different slots. LicencaHelper derives machine identifiers by parsing the C: volume serial from
' the vol command, extracts and runs an embedded executable, and reads a date-named temp file once
' before deleting it.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Reflection
Imports Microsoft.Win32
Imports System.Text.RegularExpressions

Public Class ISSdllv17


    '#################################################################################
    '########################### ISSdllv17 ##########################################
    '#################################################################################
    'ISSdllv17 updatana za:
    'ISScadW.exe, ISScadU.exe, ISScadS.exe, ISScadL.exe
    '############ ventilacije  ###################################

#Region "Racunanje kanala "
    ''' <summary>
    ''' Fills pairs 1, 3 and 4 of the six; pairs 2, 5 and 6 stay "0;0". kf3 is subtracted from the
    ''' first x and added to the fourth, and both y values share one formula. Example:
    ''' koefDNmanji=100, kf2=1, koefDNveci=200, kf1=1, kf3=10, kf4=5 gives
    ''' F3≈66.27+880+80-10=1016.27, F4=480+80=560, F10=240+40=280 and F7≈386.27+880+80+10=1356.27,
    ''' so roughly "ISSObjekt/1016.27;560/0;0/5;280/1356.27;560/0;0/0;0". Doubles are turned into
    ''' text with the current culture, so the decimal separator can be a comma.
    ''' </summary>
    Public Shared Function racunanje_branche45(ByVal koefDNmanji As Double, ByVal kf2 As Double, ByVal koefDNveci As Double, ByVal kf1 As Double, ByVal kf3 As Double, ByVal kf4 As Double) As String
        Dim FcUdoF1 As Double = 0.6627 * koefDNmanji * kf2
        Dim FcUdoF3 As Double = FcUdoF1 + 4.4 * koefDNveci * kf1 + 0.4 * koefDNveci - kf3
        Dim FcUdoF4 As Double = 2.4 * koefDNveci * kf1 + 0.4 * koefDNveci

        Dim FcUdoF5 As Double = 3.8627 * koefDNmanji
        Dim FcUdoF7 As Double = FcUdoF5 + 4.4 * koefDNveci * kf1 + 0.4 * koefDNveci + kf3
        Dim FcUdoF8 As Double = 2.4 * koefDNveci * kf1 + 0.4 * koefDNveci

        Dim FcUdoF9 As Double = kf4
        Dim FcUdoF10 As Double = 2.4 * koefDNmanji * kf2 + 0.4 * koefDNmanji

        Return "ISSObjekt/" & FcUdoF3 & ";" & FcUdoF4 & "/0;0/" & FcUdoF9 & ";" & FcUdoF10 & "/" & FcUdoF7 & ";" & FcUdoF8 & "/0;0/0;0"
    End Function

    ''' <summary>
    ''' Same as racunanje_branche45 except that the 4.4 factor becomes (4.4 - kfb1) in both x
    ''' values; kfb1=0 gives the same output as that function. With the example above and kfb1=0.4,
    ''' the middle term drops from 880 to 800, so F3≈936.27 and F7≈1276.27, while the y values are
    ''' unchanged.
    ''' </summary>
    Public Shared Function racunanje_branche45_S(ByVal koefDNmanji As Double, ByVal kf2 As Double, ByVal koefDNveci As Double, ByVal kf1 As Double, ByVal kf3 As Double, ByVal kf4 As Double, ByVal kfb1 As Double) As String
        Dim FcUdoF1 As Double = 0.6627 * koefDNmanji * kf2
        Dim FcUdoF3 As Double = FcUdoF1 + (4.4 - kfb1) * koefDNveci * kf1 + 0.4 * koefDNveci - kf3
        Dim FcUdoF4 As Double = 2.4 * koefDNveci * kf1 + 0.4 * koefDNveci

        Dim FcUdoF5 As Double = 3.8627 * koefDNmanji
        Dim FcUdoF7 As Double = FcUdoF5 + (4.4 - kfb1) * koefDNveci * kf1 + 0.4 * koefDNveci + kf3
        Dim FcUdoF8 As Double = 2.4 * koefDNveci * kf1 + 0.4 * koefDNveci

        Dim FcUdoF9 As Double = kf4
        Dim FcUdoF10 As Double = 2.4 * koefDNmanji * kf2 + 0.4 * koefDNmanji

        Return "ISSObjekt/" & FcUdoF3 & ";" & FcUdoF4 & "/0;0/" & FcUdoF9 & ";" & FcUdoF10 & "/" & FcUdoF7 & ";" & FcUdoF8 & "/0;0/0;0"
    End Function


    ''' <summary>
    ''' Computes exactly the same six values as racunanje_branche45, but the F9;F10 pair goes into
    ''' slot 5 instead of slot 3. Slot 3 becomes "0;0", and F7;F8 stays in slot 4.
    ''' </summary>
    Public Shared Function racunanje_REVbranche45(ByVal koefDNmanji As Double, ByVal kf2 As Double, ByVal koefDNveci As Double, ByVal kf1 As Double, ByVal kf3 As Double, ByVal kf4 As Double) As String
        Dim FcUdoF1 As Double = 0.6627 * koefDNmanji * kf2
        Dim FcUdoF3 As Double = FcUdoF1 + 4.4 * koefDNveci * kf1 + 0.4 * koefDNveci - kf3
        Dim FcUdoF4 As Double = 2.4 * koefDNveci * kf1 + 0.4 * koefDNveci

        Dim FcUdoF5 As Double = 3.8627 * koefDNmanji
        Dim FcUdoF7 As Double = FcUdoF5 + 4.4 * koefDNveci * kf1 + 0.4 * koefDNveci + kf3
        Dim FcUdoF8 As Double = 2.4 * koefDNveci * kf1 + 0.4 * koefDNveci

        Dim FcUdoF9 As Double = kf4
        Dim FcUdoF10 As Double = 2.4 * koefDNmanji * kf2 + 0.4 * koefDNmanji

        Return "ISSObjekt/" & FcUdoF3 & ";" & FcUdoF4 & "/0;0/0;0/" & FcUdoF7 & ";" & FcUdoF8 & "/" & FcUdoF9 & ";" & FcUdoF10 & "/0;0"
    End Function
    ''' <summary>
    ''' Combines the (4.4 - kfb1) factor of racunanje_branche45_S with the slot order of
    ''' racunanje_REVbranche45, so F9;F10 goes into slot 5.
    ''' </summary>
    Public Shared Function racunanje_REVbranche45_S(ByVal koefDNmanji As Double, ByVal kf2 As Double, ByVal koefDNveci As Double, ByVal kf1 As Double, ByVal kf3 As Double, ByVal kf4 As Double, ByVal kfb1 As Double) As String
        Dim FcUdoF1 As Double = 0.6627 * koefDNmanji * kf2
        Dim FcUdoF3 As Double = FcUdoF1 + (4.4 - kfb1) * koefDNveci * kf1 + 0.4 * koefDNveci - kf3
        Dim FcUdoF4 As Double = 2.4 * koefDNveci * kf1 + 0.4 * koefDNveci

        Dim FcUdoF5 As Double = 3.8627 * koefDNmanji
        Dim FcUdoF7 As Double = FcUdoF5 + (4.4 - kfb1) * koefDNveci * kf1 + 0.4 * koefDNveci + kf3
        Dim FcUdoF8 As Double = 2.4 * koefDNveci * kf1 + 0.4 * koefDNveci

        Dim FcUdoF9 As Double = kf4
        Dim FcUdoF10 As Double = 2.4 * koefDNmanji * kf2 + 0.4 * koefDNmanji

        Return "ISSObjekt/" & FcUdoF3 & ";" & FcUdoF4 & "/0;0/0;0/" & FcUdoF7 & ";" & FcUdoF8 & "/" & FcUdoF9 & ";" & FcUdoF10 & "/0;0"
    End Function

    ''' <summary>
    ''' Places the same x;y pair in slots 1 and 3. Example: decRazlika=100, kf=1 gives
    ''' F1≈440+106.27=546.27 and F2=240+40=280. With kf=0, only the constant terms 1.0627 and 0.4
    ''' times decRazlika remain.
    ''' </summary>
    Public Shared Function racunanje_elbow45(ByVal decRazlika As Double, ByVal kf As Double) As String
        Dim FcUdoF1 As Double = (4.4 * decRazlika * kf) + (1.0627 * decRazlika)
        Dim FcUdoF2 As Double = (2.4 * decRazlika * kf) + (0.4 * decRazlika)

        Return "ISSObjekt/" & FcUdoF1 & ";" & FcUdoF2 & "/0;0/" & FcUdoF1 & ";" & FcUdoF2 & "/0;0/0;0/0;0"

    End Function
    ''' <summary>
    ''' The kf-scaled terms still use decRazlika, but the constant terms scale with sirinaDN.
    ''' Passing sirinaDN equal to decRazlika reproduces racunanje_elbow45.
    ''' </summary>
    Public Shared Function racunanje_elbow45_S(ByVal decRazlika As Double, ByVal kf As Double, ByVal sirinaDN As Double) As String
        Dim FcUdoF1 As Double = (4.4 * decRazlika * kf) + (1.0627 * sirinaDN)
        Dim FcUdoF2 As Double = (2.4 * decRazlika * kf) + (0.4 * sirinaDN)

        Return "ISSObjekt/" & FcUdoF1 & ";" & FcUdoF2 & "/0;0/" & FcUdoF1 & ";" & FcUdoF2 & "/0;0/0;0/0;0"

    End Function

    ''' <summary>
    ''' Same pair as racunanje_elbow45, but its second copy goes into slot 5 instead of slot 3.
    ''' </summary>
    Public Shared Function racunanje_REVelbow45(ByVal decRazlika As Double, ByVal kf As Double) As String
        Dim FcUdoF1 As Double = (4.4 * decRazlika * kf) + (1.0627 * decRazlika)
        Dim FcUdoF2 As Double = (2.4 * decRazlika * kf) + (0.4 * decRazlika)

        Return "ISSObjekt/" & FcUdoF1 & ";" & FcUdoF2 & "/0;0/0;0/0;0/" & FcUdoF1 & ";" & FcUdoF2 & "/0;0"

    End Function

    ''' <summary>
    ''' Uses the sirinaDN constant terms of racunanje_elbow45_S with the slot-5 placement of
    ''' racunanje_REVelbow45.
    ''' </summary>
    Public Shared Function racunanje_REVelbow45_S(ByVal decRazlika As Double, ByVal kf As Double, ByVal sirinaDN As Double) As String
        Dim FcUdoF1 As Double = (4.4 * decRazlika * kf) + (1.0627 * sirinaDN)
        Dim FcUdoF2 As Double = (2.4 * decRazlika * kf) + (0.4 * sirinaDN)

        Return "ISSObjekt/" & FcUdoF1 & ";" & FcUdoF2 & "/0;0/0;0/0;0/" & FcUdoF1 & ";" & FcUdoF2 & "/0;0"

    End Function
    ''' <summary>
    ''' Returns True unconditionally and does no check of its own.
    ''' </summary>
    Public Shared Function racunanje_bb() As [Boolean]
        Return True
    End Function

    ''' <summary>
    ''' Passes straight through to LicencaHelper.SerijskiBroj, so the six-digit value and its fixed
    ''' fallback come from there.
    ''' </summary>
    Public Shared Function racunanje_bc1() As String
        Return LicencaHelper.SerijskiBroj()
    End Function
#End Region

#Region "Cita iz registra "
    ''' <summary>
    ''' CreateSubKey opens the subkey or creates it, so the first read on a fresh profile also
    ''' creates the key. A missing, empty or whitespace-only value is replaced with "0" and written
    ''' back, so later reads find a stored "0". Any exception returns "0" without writing anything.
    ''' </summary>
    Public Shared Function ocitaj_din() As String
        Try
            Using myKey As RegistryKey =
               Registry.CurrentUser.CreateSubKey("Software\TalreRen\Korisnik")
                Dim myValue1 As String = CStr(myKey.GetValue("din", ""))
                If String.IsNullOrWhiteSpace(myValue1) Then
                    myValue1 = "0"
                    myKey.SetValue("din", myValue1)

                End If
                Return myValue1
            End Using
        Catch
            Return "0"
        End Try

    End Function


    ''' <summary>
    ''' Same read-or-seed pattern as ocitaj_din, for the HRN50 value, with default "0".
    ''' </summary>
    Public Shared Function ocitaj_HRN50() As String
        Try
            Using myKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\TalreRen\Korisnik")
                Dim myValue1 As String = CStr(myKey.GetValue("HRN50", ""))
                If String.IsNullOrWhiteSpace(myValue1) Then
                    myValue1 = "0"
                    myKey.SetValue("HRN50", myValue1)
                End If
                Return myValue1
            End Using
        Catch
            Return "0"
        End Try
    End Function

    ''' <summary>
    ''' Same read-or-seed pattern, for the HRN70 value, with default "0".
    ''' </summary>
    Public Shared Function ocitaj_HRN70() As String
        Try
            Using myKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\TalreRen\Korisnik")
                Dim myValue1 As String = CStr(myKey.GetValue("HRN70", ""))
                If String.IsNullOrWhiteSpace(myValue1) Then
                    myValue1 = "0"
                    myKey.SetValue("HRN70", myValue1)
                End If
                Return myValue1
            End Using
        Catch
            Return "0"
        End Try
    End Function

    ''' <summary>
    ''' Same read-or-seed pattern, for the HRN100 value, with default "0".
    ''' </summary>
    Public Shared Function ocitaj_HRN100() As String
        Try
            Using myKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\TalreRen\Korisnik")
                Dim myValue1 As String = CStr(myKey.GetValue("HRN100", ""))
                If String.IsNullOrWhiteSpace(myValue1) Then
                    myValue1 = "0"
                    myKey.SetValue("HRN100", myValue1)
                End If
                Return myValue1
            End Using
        Catch
            Return "0"
        End Try
    End Function

    ''' <summary>
    ''' Same read-or-seed pattern, for saming_K; a blank value is stored back as "0".
    ''' </summary>
    Public Shared Function ocitaj_saming_K() As String
        Try
            Using myKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\TalreRen\Korisnik")
                Dim myValue As String = CStr(myKey.GetValue("saming_K", ""))
                If String.IsNullOrWhiteSpace(myValue) Then
                    myValue = "0"
                    myKey.SetValue("saming_K", myValue)

                End If
                Return myValue
            End Using
        Catch
            Return "0"
        End Try

    End Function
    ''' <summary>
    ''' Same read-or-seed pattern, for saming_Q; a blank value is stored back as "0".
    ''' </summary>
    Public Shared Function ocitaj_saming_Q() As String
        Try
            Using myKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\TalreRen\Korisnik")
                Dim myValue As String = CStr(myKey.GetValue("saming_Q", ""))
                If String.IsNullOrWhiteSpace(myValue) Then
                    myValue = "0"
                    myKey.SetValue("saming_Q", myValue)

                End If
                Return myValue
            End Using
        Catch
            Return "0"
        End Try

    End Function
#End Region


#Region "Spremanje u registar"
    ''' <summary>
    ''' Writes the value as a registry string under the shared subkey, creating the subkey if
    ''' needed. It returns an empty string on both success and failure, so the return value cannot
    ''' tell a caller whether the write happened. Storing a blank value means the next ocitaj_din
    ''' call replaces it with "0".
    ''' </summary>
    Public Shared Function spremi_din(ByVal podatak1 As String) As String
        Try
            Using myKey As RegistryKey =
               Registry.CurrentUser.CreateSubKey("Software\TalreRen\Korisnik")
                myKey.SetValue("din", podatak1)
                Return ""
            End Using
        Catch
            Return ""
        End Try
    End Function

    'HVAC edition

    Public Shared Function spremi_HRN50(ByVal podatak1 As String) As String
        Try
            Using myKey As RegistryKey =
               Registry.CurrentUser.CreateSubKey("Software\TalreRen\Korisnik")
                myKey.SetValue("HRN50", podatak1)
                Return ""
            End Using
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Writes HRN70 as given, with no checks. It returns an empty string whether or not the write
    ''' succeeds.
    ''' </summary>
    Public Shared Function spremi_HRN70(ByVal podatak1 As String) As String
        Try
            Using myKey As RegistryKey =
               Registry.CurrentUser.CreateSubKey("Software\TalreRen\Korisnik")
                myKey.SetValue("HRN70", podatak1)
                Return ""
            End Using
        Catch
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Writes HRN100 as given, with no checks. It returns an empty string whether or not the write
    ''' succeeds.
    ''' </summary>
    Public Shared Function spremi_HRN100(ByVal podatak1 As String) As String
        Try
            Using myKey As RegistryKey =
               Registry.CurrentUser.CreateSubKey("Software\TalreRen\Korisnik")
                myKey.SetValue("HRN100", podatak1)
                Return ""
            End Using
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Writes saming_K as given. A blank value is replaced with "0" on the next ocitaj_saming_K
    ''' call.
    ''' </summary>
    Public Shared Function spremi_saming_K(ByVal podatak1 As String) As String
        Try
            Using myKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\TalreRen\Korisnik")
                myKey.SetValue("saming_K", podatak1)
                Return ""
            End Using
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Writes saming_Q as given. A blank value is replaced with "0" on the next ocitaj_saming_Q
    ''' call.
    ''' </summary>
    Public Shared Function spremi_saming_Q(ByVal podatak1 As String) As String
        Try
            Using myKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\TalreRen\Korisnik")
                myKey.SetValue("saming_Q", podatak1)
                Return ""
            End Using
        Catch
            Return ""
        End Try
    End Function

#End Region

#Region "ISS DOS"
    ''' <summary>
    ''' Material setting defaults to "PVC", both when the stored value is blank (and is then written
    ''' back) and when the registry access throws.
    ''' </summary>
    Public Shared Function ocitaj_materijal() As String
        Try
            Using myKey As RegistryKey =
               Registry.CurrentUser.CreateSubKey("Software\TalreRen\Korisnik")
                Dim myValue As String = CStr(myKey.GetValue("materijal", ""))
                If String.IsNullOrWhiteSpace(myValue) Then
                    myValue = "PVC"
                    myKey.SetValue("materijal", myValue)

                End If
                Return myValue
            End Using
        Catch
            Return "PVC"
        End Try

    End Function


    ''' <summary>
    ''' Stores any string as the material without checking it against known materials. A later
    ''' ocitaj_materijal returns it exactly as stored.
    ''' </summary>
    Public Shared Function spremi_materijal(ByVal podatak1 As String) As String
        Try
            Using myKey As RegistryKey =
               Registry.CurrentUser.CreateSubKey("Software\TalreRen\Korisnik")
                myKey.SetValue("materijal", podatak1)
                Return ""
            End Using
        Catch
            Return ""
        End Try
    End Function


#End Region

#Region "Vrsta kanalizacije "
    ''' <summary>
    ''' Read-or-seed with default "Netlacna"; the exception path returns the same default without
    ''' writing.
    ''' </summary>
    Public Shared Function ocitaj_tip_kan() As String
        Try
            Using myKey As RegistryKey =
               Registry.CurrentUser.CreateSubKey("Software\TalreRen\Korisnik")
                Dim myValue As String = CStr(myKey.GetValue("tip_kan", ""))
                If String.IsNullOrWhiteSpace(myValue) Then
                    myValue = "Netlacna"
                    myKey.SetValue("tip_kan", myValue)

                End If
                Return myValue
            End Using
        Catch
            Return "Netlacna"
        End Try

    End Function
    ''' <summary>
    ''' Read-or-seed for pro_kan, with its own fixed default used both for the write-back and on
    ''' exceptions.
    ''' </summary>
    Public Shared Function ocitaj_pro_kan() As String
        Try
            Using myKey As RegistryKey =
                Registry.CurrentUser.CreateSubKey("Software\TalreRen\Korisnik")
                Dim myValue2 As String = CStr(myKey.GetValue("pro_kan", ""))
                If String.IsNullOrWhiteSpace(myValue2) Then
                    myValue2 = "Vargon"
                    myKey.SetValue("pro_kan", myValue2)

                End If
                Return myValue2
            End Using
        Catch
            Return "Vargon"
        End Try

    End Function
    ''' <summary>
    ''' Overwrites tip_kan with the given text. A blank value makes the next ocitaj_tip_kan fall
    ''' back to its default.
    ''' </summary>
    Public Shared Function spremi_tip_kan(ByVal podatak1 As String) As String
        Try
            Using myKey As RegistryKey =
               Registry.CurrentUser.CreateSubKey("Software\TalreRen\Korisnik")
                myKey.SetValue("tip_kan", podatak1)
                Return ""
            End Using
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Overwrites pro_kan with the given text. A blank value makes the next ocitaj_pro_kan fall
    ''' back to its default.
    ''' </summary>
    Public Shared Function spremi_pro_kan(ByVal podatak1 As String) As String
        Try
            Using myKey As RegistryKey =
               Registry.CurrentUser.CreateSubKey("Software\TalreRen\Korisnik")
                myKey.SetValue("pro_kan", podatak1)
                Return ""
            End Using
        Catch
            Return ""
        End Try
    End Function

#End Region
End Class
#Region "LICENCA"

#Region "HELPER ZA LICENCU"
Public Class LicencaHelper

    ''' <summary>
    ''' Hashes the UTF-8 bytes with SHA-256 and reads the first four hash bytes as an Int32, which
    ''' is little-endian on usual platforms. It takes the absolute value, keeps the remainder mod
    ''' 1,000,000, and pads it to six digits with "D6". Example: a first Int32 of -1234567 becomes
    ''' 1234567, then 234567. A value of 42 gives "000042". The same input always gives the same six
    ''' digits.
    ''' </summary>
    Private Shared Function SHA256Broj6Znamenki(input As String) As String
        Using sha As SHA256 = SHA256.Create()
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(input)
            Dim hash As Byte() = sha.ComputeHash(bytes)
            Dim intHash As Integer = Math.Abs(BitConverter.ToInt32(hash, 0))
            Return (intHash Mod 1000000).ToString("D6")
        End Using
    End Function

    ' ===== Serijski broj (6 znamenki) =====
    Public Shared Function SerijskiBroj() As String
        ' Reads all of standard output before WaitForExit, because waiting first can block on a
        ' full redirected pipe. Example: a serial of "1A2B-3C4D" becomes "1A2B3C4D", gets a fixed
        ' suffix appended, and is then hashed to six digits. Both a failed regex match and any
        ' exception return the same fixed fallback.
        Try
            Dim psi As New ProcessStartInfo()
            psi.FileName = "cmd.exe"
            psi.Arguments = "/c vol C:"
            psi.RedirectStandardOutput = True
            psi.UseShellExecute = False
            psi.CreateNoWindow = True

            Using p As Process = Process.Start(psi)
                Dim output As String = p.StandardOutput.ReadToEnd()
                p.WaitForExit()

                ' The pattern matches only the English wording of the vol output, so output in
                ' another language takes the fallback path.
                Dim m As Match = Regex.Match(output, "Volume Serial Number is ([\w-]+)")
                If Not m.Success Then
                    Return "839599"  ' rezervni default (6 znamenki)
                End If

                Dim serial As String = m.Groups(1).Value.Replace("-", "").ToUpperInvariant()

                ' računamo hash
                Return SHA256Broj6Znamenki(serial & "ESScadU")
            End Using
        Catch
            Return "839599" ' rezervni default
        End Try
    End Function

    ' ===== Registracijski broj (8 znamenki) =====
    Public Shared Function RegistracijskiBroj() As String
        ' Parses the same serial as SerijskiBroj but returns it directly instead of hashing it.
        ' Dashes are removed, the text is upper-cased, and then it is cut or padded to exactly
        ' eight characters, so the result can contain letters as well as digits. Example:
        ' "1A2B-3C4D" gives "1A2B3C4D" unchanged, and a six-character "ABC123" gives "00ABC123". A
        ' longer serial keeps its last eight characters.
        Try
            Dim psi As New ProcessStartInfo()
            psi.FileName = "cmd.exe"
            psi.Arguments = "/c vol C:"
            psi.RedirectStandardOutput = True
            psi.UseShellExecute = False
            psi.CreateNoWindow = True

            Using p As Process = Process.Start(psi)
                Dim output As String = p.StandardOutput.ReadToEnd()
                p.WaitForExit()

                Dim m As Match = Regex.Match(output, "Volume Serial Number is ([\w-]+)")
                If Not m.Success Then
                    Return "12523788" ' rezervni default (8 znamenki)
                End If

                Dim serial As String = m.Groups(1).Value.Replace("-", "").ToUpperInvariant()

                ' uzmi zadnjih 8 znakova
                If serial.Length > 8 Then
                    serial = serial.Substring(serial.Length - 8)
                End If

                ' ako je kraće od 8, popuni nulama s lijeve
                Return serial.PadLeft(8, "0"c)
            End Using
        Catch
            Return "12523788" ' rezervni default
        End Try
    End Function

    ' ===== Pokretanje ugrađenog writera =====
    Public Shared Function RunWriter() As Boolean
        ' Returns False on any exception, including a missing resource, a failed write or a failed
        ' start. It returns True once the process has exited, whatever its exit code.
        Try
            ' Extract embedded EXE iz istog assemblyja
            Dim asm As Assembly = Assembly.GetExecutingAssembly()
            ' Manifest resource names take the form root namespace, dot, file name. If the project
            ' namespace or the file name changes, GetManifestResourceStream returns Nothing and
            ' the method throws.
            Dim exeResName As String = "CalvoTor.EXEUsbREGISS1.exe"
            Using res As Stream = asm.GetManifestResourceStream(exeResName)
                If res Is Nothing Then
                    Throw New Exception("Nisam našao embedded exe: " & exeResName)
                End If

                ' The buffer is sized to the whole resource length, and one Read call fills it.
                Dim data(CInt(res.Length) - 1) As Byte
                res.Read(data, 0, data.Length)

                Dim exePath As String = Path.Combine(Path.GetTempPath(), "EXEUsbREGISS1.exe")

                ' Removes any earlier copy first; a failed delete is ignored. WriteAllBytes then
                ' overwrites the file, or throws into the outer Catch if the file is locked.
                If File.Exists(exePath) Then
                    Try
                        File.Delete(exePath)
                    Catch
                    End Try
                End If
                File.WriteAllBytes(exePath, data)

                ' Pokreni exe
                Using p As New Process()
                    p.StartInfo.FileName = exePath
                    p.StartInfo.CreateNoWindow = True
                    p.StartInfo.UseShellExecute = False
                    p.Start()
                    p.WaitForExit()
                End Using

                ' Pričekaj malo da se fajl oslobodi i obriši ga
                For i = 0 To 2
                    Try
                        File.Delete(exePath)
                        Exit For
                    Catch
                        Threading.Thread.Sleep(200)
                    End Try
                Next
            End Using

            Return True
        Catch
            Return False
        End Try
    End Function

    ' ===== Čitanje i brisanje tempa =====
    Public Shared Function ReadTempFileAndDelete() As String
        ' Builds today's file name from the local date as two-digit day, two-digit month and
        ' four-digit year, plus a fixed salt. It hashes that with MD5 and keeps the first ten
        ' upper-case hex characters. For example, day 5 of month 3 starts the string with "0503".
        ' The name therefore changes at local midnight, and a file written under the previous
        ' day's name is no longer found.
        Try
            Dim dt As DateTime = DateTime.Now
            Dim dateStr As String = dt.Day.ToString("00") & dt.Month.ToString("00") & dt.Year.ToString()
            Dim saltedToday As String = dateStr & "ISSCAD25JM"

            Dim md5Prefix As String
            Using md5 As MD5 = MD5.Create()
                Dim hash() As Byte = md5.ComputeHash(Encoding.UTF8.GetBytes(saltedToday))
                md5Prefix = BitConverter.ToString(hash).Replace("-", "").Substring(0, 10)
            End Using

            Dim myFile As String = "WIN_ISS_" & md5Prefix & ".txt"
            Dim fullPath As String = Path.Combine(Path.GetTempPath(), myFile)

            ' A missing file and any exception both return the same fixed sentinel string, so a
            ' caller cannot tell these two cases apart from the result.
            If Not File.Exists(fullPath) Then
                Return "KoRiSnIki"
            End If

            Dim content As String = File.ReadAllText(fullPath)

            ' Deletion is retried up to three times, 200 ms apart. The content is returned even if
            ' every attempt fails, in which case the file can be read again the same day.
            For i = 0 To 2
                Try
                    File.Delete(fullPath)
                    Exit For
                Catch
                    Threading.Thread.Sleep(200)
                End Try
            Next

            Return content
        Catch
            Return "KoRiSnIki"
        End Try
    End Function
End Class
#End Region

#End Region

#Region "LICENSE INFO CLASS"
''' <summary>
''' Holds license fields as plain strings with no validation or parsing. validFrom and validTo stay
''' as text and are never converted to dates in this class.
''' </summary>
Public Class LicenseInfo
    Public Property product As String
    Public Property licenseeName As String
    Public Property licenseeEmail As String
    Public Property licenseeCompany As String
    Public Property validFrom As String
    Public Property validTo As String
End Class
#End Region
