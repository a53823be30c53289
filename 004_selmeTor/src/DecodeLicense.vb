' Decodes and checks a 40-hex-digit license key against a caller-supplied decode key, then
' extracts an expiration date, a checksum field and a program code. The constructor only stores
' the two keys. GetLicense does all the work and fills the private fields, which the read-only
' properties then expose, so they hold default values until GetLicense has run. Decoding undoes
' byte-wise additions modulo 256 in two stages. The second stage is keyed by a mix of the decode
' key and bytes recovered in the first stage, and a one-byte sum check guards each end.
#Region " Imports "

Imports System.Math

#End Region

Public Class DecodeLicense

#Region " Properties "

    Public myLicenseKey As String
    ''' <summary>
    ''' Only the first eight characters are read, as four hex bytes that are added to the start-up
    ''' bytes recovered from the license key.
    ''' </summary>
    Public myDecodeKey As String

    Private myEncodeKey As String
    Private myValidKey As Boolean
    Private myExpirationDate As Date
    Private myChecksum As String
    Private myProgramCode As String

#End Region

#Region " Create "

    Public Sub New(ByVal strLicenseKey As String, ByVal strDecodeKey As String)
        'give it a license key and a startup key
        myLicenseKey = strLicenseKey
        myDecodeKey = strDecodeKey
    End Sub

#End Region

#Region " Methods "

    Public Sub GetLicense()
        Dim intCount As Integer
        Dim intCheck As Integer
        Dim strChecksum As String
        Dim strProgramCode As String
        Dim strDate As String

        Dim strLicenseKey As String = Replace(myLicenseKey, "-", "") 'remove dashes

        Dim blnValidKey As Boolean = True
        If Len(strLicenseKey) <> 40 Then 'bad Length
            blnValidKey = False
            Exit Sub
        End If
        Dim strStartUp, strTempString, strTempDecode, strCheck, strKey As String
        ' Any exception inside the Try, such as a non-hex character in either key or a date string
        ' Date.Parse rejects, is written to the console and marks the key invalid.
        Try
            ' The last byte is a sum check: the low byte of the sum of the other 19 bytes. It is
            ' compared as uppercase hex, since Hex emits uppercase, so pairs 0A and F0 sum to 250
            ' and must be followed by FA.
            strCheck = Right(strLicenseKey, 2)
            strLicenseKey = Left(strLicenseKey, Len(strLicenseKey) - 2)
            intCheck = 0
            For intCount = 1 To Len(strLicenseKey) Step 2
                intCheck += CInt("&h" & Mid(strLicenseKey, intCount, 2))
            Next
            If Right(strCheck, 2) <> Right("00" & Hex(intCheck).ToString, 2) Then
                blnValidKey = False
                Exit Sub
            End If
            'reset the temp key
            strTempString = Right(strLicenseKey, 8)
            strCheck = ""
            ' Subtracts the trailing four bytes, cycled, from each of the first 15 bytes, modulo
            ' 256. The index expression maps positions 1,3,5,7,9,... to 1,3,5,7,1,... When a
            ' difference is negative it is redone with 256 added through the &h1 prefix, so 05
            ' minus 10 becomes 105 minus 10, which is F5.
            For intCount = 1 To Len(strLicenseKey) - 8 Step 2
                intCheck = "&h" & Mid(strLicenseKey, intCount, 2)
                intCheck -= CInt("&h" & Mid(strTempString, intCount - Int((intCount / Len(strTempString))) * Len(strTempString), 2))
                If intCheck < 0 Then
                    intCheck = "&h1" & Mid(strLicenseKey, intCount, 2)
                    intCheck -= CInt("&h" & Mid(strTempString, intCount - Int((intCount / Len(strTempString))) * Len(strTempString), 2))
                End If
                strCheck &= Right("00" & Hex(intCheck), 2)
            Next
            strStartUp = Left(strCheck, 8)
            'make up the temp key
            strTempDecode = ""
            ' Adds each start-up byte to the matching decode-key byte, and keeping only the last
            ' two hex digits drops the carry: 90 plus 80 gives 110, of which 10 is kept.
            For intCount = 1 To 8 Step 2
                strTempDecode &= Right("00" & Hex(CInt("&h" & Mid(myDecodeKey, intCount, 2)) + CInt("&h" & Mid(strStartUp, intCount, 2))).ToString, 2)
            Next
            'Now to get the real information out of the key
            strLicenseKey = Right(strCheck, Len(strCheck) - 8)
            strCheck = ""
            ' Repeats the same modulo-256 subtraction over the remaining 11 bytes, this time with
            ' the derived four-byte key. This leaves 22 hex digits: 10 for the date block, 8 for
            ' the checksum field and 4 for the program code.
            For intCount = 1 To Len(strLicenseKey) Step 2
                intCheck = "&h" & Mid(strLicenseKey, intCount, 2)
                intCheck -= CInt("&h" & Mid(strTempDecode, intCount - Int((intCount / Len(strTempDecode))) * Len(strTempDecode), 2))
                If intCheck < 0 Then
                    intCheck = "&h1" & Mid(strLicenseKey, intCount, 2)
                    intCheck -= CInt("&h" & Mid(strTempDecode, intCount - Int((intCount / Len(strTempDecode))) * Len(strTempDecode), 2))
                End If
                strCheck &= Right("00" & Hex(intCheck), 2)
            Next
            'Now we should really check the Expiration Date
            strKey = Left(strCheck, 10)
            intCheck = 0
            ' The fifth byte of the date block must equal the low byte of the sum of its first
            ' four bytes.
            For intCount = 1 To 8 Step 2
                intCheck += CInt("&h" & Mid(strKey, intCount, 2))
            Next
            If Right(strKey, 2) <> Right("00" & Hex(intCheck).ToString, 2) Then
                blnValidKey = False
                Exit Sub
            End If
            ' The four bytes are read as one number and written out in decimal, left-padded to
            ' eight digits. Digits 1-2, 3-4 and 5-8 are then reordered as 5-8, 3-4, 1-2 with
            ' dashes for Date.Parse, so the number holds the date as day, month and year digits.
            strKey = Right("00000000" & CLng("&h" & Left(strKey, 8)).ToString, 8)
            strDate = Mid$(strKey, 5, 4) & "-"
            strDate &= Mid$(strKey, 3, 2) & "-"
            strDate &= Left$(strKey, 2)

            'and get the expiration date now
            myExpirationDate = Date.Parse(strDate)

            strChecksum = Mid(strCheck, 11, 8)
            strProgramCode = Right(strCheck, 4)
            ' The derived four-byte key from the second stage is kept and exposed as EncodeKey.
            myEncodeKey = strTempDecode
            myChecksum = strChecksum
            myProgramCode = strProgramCode
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            blnValidKey = False
        End Try
        myValidKey = blnValidKey


    End Sub

#End Region

#Region " Read-Only Properties "

    ''' <summary>
    ''' Holds the result recorded at the end of GetLicense and is False before that method has run.
    ''' </summary>
    ReadOnly Property ValidKey() As Boolean
        Get
            Return myValidKey
        End Get
    End Property

    ReadOnly Property EncodeKey() As String
        Get
            Return myEncodeKey
        End Get
    End Property

    ReadOnly Property ExpirationDate() As Date
        Get
            Return myExpirationDate
        End Get
    End Property

    ReadOnly Property CheckSum() As String
        Get
            Return myChecksum
        End Get
    End Property

    ReadOnly Property ProgramCode() As String
        Get
            Return myProgramCode
        End Get
    End Property

#End Region

End Class
