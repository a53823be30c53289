' Checks and unpacks a dashed hexadecimal license key using a decode key the caller supplies.
' GetLicense verifies a trailing checksum byte and removes a first layer by subtracting the key's
' last four bytes in a cycle. It then builds a second key from the decode key plus the first four
' decoded bytes and removes a second layer with it. Finally it verifies an inner checksum and
' reads an expiration date, a checksum string and a program code from the result. The constructor
' only stores its inputs, so the read-only properties hold values only after GetLicense has run.
Imports System

Public Class DecodeLicense

    Public myLicenseKey As String
    Public myDecodeKey As String
    Private myEncodeKey As String
    Private myValidKey As Boolean
    Private myExpirationDate As Date
    Private myChecksum As String
    Private myProgramCode As String

    ''' <summary>
    ''' Stores both keys without checking them; all validation happens in GetLicense.
    ''' </summary>
    Public Sub New(ByVal strLicenseKey As String, ByVal strDecodeKey As String)

        myLicenseKey = strLicenseKey
        myDecodeKey = strDecodeKey

    End Sub

    ''' <summary>
    ''' Once dashes are removed, the key must be exactly 40 hex digits: 19 data bytes and then a
    ''' checksum byte. Any conversion or date-parse error inside the Try makes ValidKey False. The
    ''' length and checksum checks return before myValidKey is written, so in those cases ValidKey
    ''' keeps its earlier value, which is False on a new instance.
    ''' </summary>
    Public Sub GetLicense()
        Dim intCount As Integer

        Dim strDateStamp As String
        Dim strDate As String
        Dim strChecksum As String
        Dim strTemp As String
        Dim strCodePart As String
        Dim strEncodeKey As String


        Dim strLicensePass As String
        Dim validKey As Boolean
        Dim strLastTwo As String
        Dim strNextEight As String
        Dim longCodeVal As Integer
        Dim longDecryptByte As Integer
        Dim longCheckVal As Integer
        Dim longValueExpected As Integer

        'Mimimum License string length
        strLicensePass = Replace(myLicenseKey, "-", "")
        validKey = True


        If Len(strLicensePass) <> 40 Then validKey = False : Return

        Try
            strLastTwo = Right(strLicensePass, 2)
            strLicensePass = Left(strLicensePass, Len(strLicensePass) - 2)

            longValueExpected = 0
            For intCount = 1 To Len(strLicensePass) Step 2
                ' Sums the 19 data bytes, and the check below compares only the low byte of the
                ' sum. Example: a sum of 0x1A3 requires the key to end in A3.
                longValueExpected = longValueExpected + CInt("&h" & Mid(strLicensePass, intCount, 2))
            Next intCount

            If Right(strLastTwo, 2) <> Right("00" & Hex(longValueExpected).ToString, 2) Then validKey = False : Return

            strNextEight = Right(strLicensePass, 8)
            strLastTwo = ""

            ' Decodes the first 15 bytes by subtracting the matching byte of the last four, in a
            ' cycle; the index expression maps positions 9, 17 and 25 back to 1.
            For intCount = 1 To (Len(strLicensePass) - 8) Step 2

                longDecryptByte = CInt("&h" & Mid(strLicensePass, intCount, 2))
                longCheckVal = CInt("&h" & Mid(strNextEight, intCount - Int((intCount / Len(strNextEight))) * Len(strNextEight), 2))

                longCodeVal = longDecryptByte - longCheckVal

                ' A negative difference is redone with 0x100 added, which is subtraction modulo
                ' 256. Example: 0x05 minus 0x10 becomes 0x105 minus 0x10, which is 0xF5.
                If longCodeVal < 0 Then
                    longDecryptByte = CInt("&h1" & Mid(strLicensePass, intCount, 2))
                    longCheckVal = CInt("&h" & Mid(strNextEight, intCount - Int((intCount / Len(strNextEight))) * Len(strNextEight), 2))

                    longCodeVal = longDecryptByte - longCheckVal
                End If

                strLastTwo = strLastTwo & Right("00" & Hex(longCodeVal), 2)


            Next intCount

            strDateStamp = Left(strLastTwo, 8)

            strTemp = ""
            ' Second key: each decode-key byte plus the matching date-stamp byte, keeping only the
            ' low byte through Right 2. The decode key needs at least 8 hex digits, or the
            ' conversion fails and the key is invalid.
            For intCount = 1 To 8 Step 2
                'decode key
                strTemp = strTemp & Right("00" & Hex(CInt("&h" & Mid(myDecodeKey, intCount, 2)) + CInt("&h" & Mid(strDateStamp, intCount, 2))).ToString, 2)
            Next intCount
            strLicensePass = Right(strLastTwo, Len(strLastTwo) - 8)
            strLastTwo = ""

            ' Decodes the remaining 11 bytes against the second key with the same modular
            ' subtraction, cycling every four bytes.
            For intCount = 1 To Len(strLicensePass) Step 2

                longDecryptByte = CInt("&h" & Mid(strLicensePass, intCount, 2))
                longCheckVal = CInt("&h" & Mid(strTemp, intCount - Int((intCount / Len(strTemp))) * Len(strTemp), 2))

                longCodeVal = longDecryptByte - longCheckVal

                If longCodeVal < 0 Then
                    longDecryptByte = CInt("&h1" & Mid(strLicensePass, intCount, 2))
                    longCheckVal = CInt("&h" & Mid(strTemp, intCount - Int((intCount / Len(strTemp))) * Len(strTemp), 2))

                    longCodeVal = longDecryptByte - longCheckVal
                End If

                strLastTwo = strLastTwo & Right("00" & Hex(longCodeVal), 2)

            Next intCount

            ' Of the first five decoded bytes, four carry the date value and the fifth must equal
            ' the low byte of their sum.
            strEncodeKey = Left(strLastTwo, 10)

            longValueExpected = 0
            For intCount = 1 To 8 Step 2
                longValueExpected = longValueExpected + CInt("&h" & Mid(strEncodeKey, intCount, 2))
            Next intCount

            If Right(strEncodeKey, 2) <> Right("00" & Hex(longValueExpected).ToString, 2) Then validKey = False : Return

            ' The four bytes are read as one number and written in decimal, padded to eight
            ' digits. The digits are split as day (2), month (2) and year (4) and reassembled as
            ' year-month-day for Date.Parse. If the decimal form has more than eight digits, Right
            ' drops the leading ones.
            strEncodeKey = Right("00000000" & CLng("&h" & Left(strEncodeKey, 8)).ToString, 8)

            strDate = Mid(strEncodeKey, 5, 4) & "-"
            strDate = strDate & Mid(strEncodeKey, 3, 2) & "-"
            strDate = strDate & Left(strEncodeKey, 2)

            myExpirationDate = Date.Parse(strDate)

            ' Bytes six to nine of the decoded tail become CheckSum and the last two bytes become
            ' ProgramCode; neither is checked here.
            strChecksum = Mid(strLastTwo, 11, 8)
            strCodePart = Right(strLastTwo, 4)

            myEncodeKey = strTemp
            myChecksum = strChecksum
            myProgramCode = strCodePart


        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            validKey = False
        End Try

        myValidKey = validKey

    End Sub

    Public ReadOnly Property ValidKey() As Boolean
        Get
            Return myValidKey
        End Get
    End Property
    Public ReadOnly Property EncodeKey() As String
        Get
            Return myEncodeKey
        End Get
    End Property
    Public ReadOnly Property ExpirationDate() As Date
        Get
            Return myExpirationDate
        End Get
    End Property
    Public ReadOnly Property CheckSum() As String
        Get
            Return myChecksum
        End Get
    End Property
    Public ReadOnly Property ProgramCode() As String
        Get
            Return myProgramCode
        End Get
    End Property
End Class
