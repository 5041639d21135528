Option Explicit On
Option Strict On
Imports System.Text
Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Holds the text and file settings for one encryption or decryption job in properties, and reports
''' failures in message boxes. Text round-trips this way: EncryptionStart reads TextToEncrypt and
''' writes a marked package to TextToDecrypt, and DecryptionStart reads that package and writes the
''' plain text back to TextToEncrypt.
''' </summary>
Public Class cMivinix
#Region "Error Codes"
    ''' <summary>
    ''' Results of CheckIfIsEncrypted, stored in SyntaxError; NoErrors is zero, and each failure has
    ''' its own code.
    ''' </summary>
    Public Enum ErrorCodes
        NoErrors = 0
        NoChars = 301
        NoMivinixSign = 302
        NoStartSign = 303
        NoEndSign = 304
    End Enum
#End Region
#Region "Product Code and Variables"
    Private mvarKeySize As Integer
    Private mvarBlockSize As Integer
    Private mvarTextToEncrypt As String = ""
    Private mvarTextToDecrypt As String = ""
    Private mvarEncryptionPassword As String = ""
    ''' <summary>
    ''' Declared with bounds 0 to 5. The constructor fills slots 0 to 2 with the header, start and
    ''' end markers that EncryptText writes and CheckIfIsEncrypted searches for.
    ''' </summary>
    Private strProtocol(5) As String
    Private Const ProductCode As String = "SDK6-0606-OBBERIO"
    Private mvarPureEncrypted As String = ""
    Private mvarMailSender As String = ""
    Private mvarIncludeDefaultText As String = ""
    Private mvarIncludeDownloadPath As String = ""
    Private mvarFileToEncrypt As String = ""
    Private mvarFileToDecrypt As String = ""
    Private mvarSyntaxError As ErrorCodes
    Private mvarCheckFiles As Boolean
    Private mvarShowFileCheck As Boolean
    Private Const MsgboxHeader As String = "{Mivinix AES Mivinix Security}"
    Private mvarLicenseKey As String = ""
#End Region
#Region "Default Init Values"
    ''' <summary>
    ''' The markers must be set here before any package is built or checked. Otherwise EncryptText
    ''' would concatenate Nothing and the IndexOf calls in CheckIfIsEncrypted would receive a null
    ''' search string.
    ''' </summary>
    Sub New()
        strProtocol(0) = "<< SECURED MAIL MIVINIX >>"
        strProtocol(1) = "<!START!>"
        strProtocol(2) = "<!END!>"
    End Sub
#End Region
#Region "Properties"
    Public Property LicenseKey As String
        Get
            Return mvarLicenseKey
        End Get
        Set(ByVal value As String)
            mvarLicenseKey = value
        End Set
    End Property
    Public Property ShowFileCheck() As Boolean
        Get
            Return mvarShowFileCheck
        End Get
        Set(ByVal value As Boolean)
            mvarShowFileCheck = value
        End Set
    End Property
    Public Property CheckFiles() As Boolean
        Get
            Return mvarCheckFiles
        End Get
        Set(ByVal value As Boolean)
            mvarCheckFiles = value
        End Set
    End Property
    Public Property SyntaxError() As ErrorCodes
        Get
            Return mvarSyntaxError
        End Get
        Set(ByVal value As ErrorCodes)
            mvarSyntaxError = value
        End Set
    End Property
    Public Property FileToDecrypt() As String
        Get
            Return mvarFileToDecrypt
        End Get
        Set(ByVal value As String)
            mvarFileToDecrypt = value
        End Set
    End Property
    Public Property FileToEncrypt() As String
        Get
            Return mvarFileToEncrypt
        End Get
        Set(ByVal value As String)
            mvarFileToEncrypt = value
        End Set
    End Property
    Public Property IncludeDownloadPath() As String
        Get
            Return mvarIncludeDownloadPath
        End Get
        Set(ByVal value As String)
            mvarIncludeDownloadPath = value
        End Set
    End Property
    Public Property IncludeDefaultText() As String
        Get
            Return mvarIncludeDefaultText
        End Get
        Set(ByVal value As String)
            mvarIncludeDefaultText = value
        End Set
    End Property
    Public Property MailSender() As String
        Get
            Return mvarMailSender
        End Get
        Set(ByVal value As String)
            mvarMailSender = value
        End Set
    End Property
    Public Property PureEncrypted() As String
        Get
            Return mvarPureEncrypted
        End Get
        Set(ByVal value As String)
            mvarPureEncrypted = value
        End Set
    End Property
    Public Property EncryptionPassword() As String
        Get
            Return mvarEncryptionPassword
        End Get
        Set(ByVal value As String)
            mvarEncryptionPassword = value
        End Set
    End Property
    Public Property TextToDecrypt() As String
        Get
            Return mvarTextToDecrypt
        End Get
        Set(ByVal value As String)
            mvarTextToDecrypt = value
        End Set
    End Property
    Public Property TextToEncrypt() As String
        Get
            Return mvarTextToEncrypt
        End Get
        Set(ByVal value As String)
            mvarTextToEncrypt = value
        End Set
    End Property
    Public Property BlockSize() As Integer
        Get
            Return mvarBlockSize
        End Get
        Set(ByVal value As Integer)
            mvarBlockSize = value
        End Set
    End Property
    Public Property KeySize() As Integer
        Get
            Return mvarKeySize
        End Get
        Set(ByVal value As Integer)
            mvarKeySize = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' This function check's if the package is Mivinix Secured validated
    ''' </summary>
    ''' <returns>True or False as Boolean, also fills the SyntaxError variable (enumarion)</returns>
    Function CheckIfIsEncrypted() As Boolean
        ' Stays False unless all three markers are found, including when an exception is caught
        ' below.
        Dim bIsEncrypted As Boolean = False
        Try
            ' Resetting first means a successful check leaves NoErrors rather than the code from
            ' an earlier failed call.
            SyntaxError = ErrorCodes.NoErrors
            If Len(Me.TextToDecrypt) <> 0 Then
                ' IndexOf returns -1 when the text is missing, so "+ 1 <> 0" just means found. The
                ' markers are tested in the order header, start, end, and the first one missing
                ' decides the code. Their relative positions are not checked.
                If Me.TextToDecrypt.IndexOf(strProtocol(0), StringComparison.CurrentCultureIgnoreCase) + 1 <> 0 Then
                    If Me.TextToDecrypt.IndexOf(strProtocol(1), StringComparison.CurrentCultureIgnoreCase) + 1 <> 0 Then
                        If Me.TextToDecrypt.IndexOf(strProtocol(2), StringComparison.CurrentCultureIgnoreCase) + 1 <> 0 Then
                            bIsEncrypted = True
                        Else
                            SyntaxError = ErrorCodes.NoEndSign
                        End If
                    Else
                        SyntaxError = ErrorCodes.NoStartSign
                    End If
                Else
                    SyntaxError = ErrorCodes.NoMivinixSign
                End If
            Else
                SyntaxError = ErrorCodes.NoChars
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Application.ProductName)
        End Try
        CheckIfIsEncrypted = bIsEncrypted
    End Function
#Region "File En-Decryption"
    Public Sub StartFileDecryption()
        Dim StatusCrypt As String
        Try
            StatusCrypt = ""
            ' FileCheck returns 1 only when CheckFiles is on and the file is missing. With
            ' CheckFiles off it returns 0, and decryption goes ahead without checking the file.
            If FileCheck(Me.FileToDecrypt) = 1 Then
                MessageBox.Show("No files", Application.ProductName)
                Exit Sub
            End If
            If Len(Me.EncryptionPassword) = 0 Then
                MessageBox.Show("No Password", Application.ProductName)
                Exit Sub
            End If
            StatusCrypt = "Decrypting filedata"
            Dim doEncrypt As New cCrypt
            ' The source is FileToDecrypt and the output path is FileToEncrypt, the reverse of
            ' StartFileEncryption. The key size is the literal 256, not the KeySize property.
            doEncrypt.EncryptOrDecryptFile(Me.FileToDecrypt, Me.FileToEncrypt, 256, Me.EncryptionPassword, cCrypt.CryptoAction.ActionDecrypt)
            StatusCrypt = ""
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Application.ProductName)
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 when CheckFiles is off, 2 when the file exists and 1 when it is missing. The popup
    ''' for a missing file appears only if ShowFileCheck is also set.
    ''' </summary>
    Private Function FileCheck(ByRef FileToCheckFor As String) As Integer
        Dim rValue As Integer = 0
        Try
            If Me.CheckFiles Then
                If File.Exists(FileToCheckFor) Then
                    rValue = 2
                Else
                    rValue = 1
                    If Me.ShowFileCheck Then
                        MessageBox.Show("File not found: [" & FileToCheckFor & "]", MsgboxHeader, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Application.ProductName)
        End Try
        FileCheck = rValue
    End Function

    Public Sub StartFileEncryption()
        Dim StatusCrypt As String
        Try
            StatusCrypt = ""
            ' The same gate as in StartFileDecryption, applied to the input file, FileToEncrypt.
            If FileCheck(Me.FileToEncrypt) = 1 Then
                MessageBox.Show("No files", Application.ProductName)
                Exit Sub
            End If
            If Len(Me.EncryptionPassword) = 0 Then
                MessageBox.Show("No Password", Application.ProductName)
                Exit Sub
            End If
            StatusCrypt = "Encrypting filedata"
            Dim doEncrypt As New cCrypt
            ' Encrypts FileToEncrypt into the path held in FileToDecrypt, with the same fixed 256
            ' key size and the password used for decryption.
            doEncrypt.EncryptOrDecryptFile(Me.FileToEncrypt, Me.FileToDecrypt, 256, Me.EncryptionPassword, cCrypt.CryptoAction.ActionEncrypt)
            StatusCrypt = ""
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Application.ProductName)
        End Try

    End Sub
#End Region
    ''' <summary>
    ''' This function get the text from RTB and returns the correct 
    ''' string to en or decrypt it
    ''' </summary>
    Private Function GetPureEncryptedText() As String
        Dim GText As String = String.Empty
        Try
            Dim s As Integer
            Dim e As Integer
            Dim l As Integer

            ' s is the 1-based position of the first character after the start marker. For
            ' "<!START!>abc<!END!>", IndexOf gives 0, and 0 + 1 + 9 = 10, where "a" sits.
            s = Me.TextToDecrypt.IndexOf("<!START!>", StringComparison.CurrentCultureIgnoreCase) + 1 + "<!START!>".Length
            ' For the same text, the end marker's 0-based index 12 becomes 13. With l = 13 - 10 =
            ' 3, Mid$ returns "abc", the ciphertext without any marker characters.
            e = Me.TextToDecrypt.IndexOf("<!END!>", StringComparison.CurrentCultureIgnoreCase) + 1
            l = e - s
            ' If a marker is missing, the positions no longer bracket the ciphertext. A negative
            ' length makes Mid$ throw, and the handler then returns an empty string, which
            ' DecryptText treats as nothing to do.
            GText = Mid$(Me.TextToDecrypt, s, l)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Application.ProductName)
        End Try
        GetPureEncryptedText = GText
    End Function

    Public Sub AboutMivinix()
        Try
            MessageBox.Show("Mivinix Secured Message System Libary 2012" & Environment.NewLine & _
                            "Created by Contoso Labs" & Environment.NewLine & _
                            "Product ID:" & ProductCode, MsgboxHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Application.ProductName)
        End Try
    End Sub
    ''' <summary>
    ''' Public wrapper so any exception from EncryptText is shown in a message box rather than
    ''' passed to the caller.
    ''' </summary>
    Public Sub EncryptionStart()
        Try
            EncryptText()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Application.ProductName)
        End Try
    End Sub
    ''' <summary>
    ''' Public wrapper for DecryptText with the same message-box handling. Callers can run
    ''' CheckIfIsEncrypted first to learn which marker is absent.
    ''' </summary>
    Public Sub DecryptionStart()
        Try
            DecryptText()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Application.ProductName)
        End Try
    End Sub
    Private Sub DecryptBericht(ByRef TekstVak As String, ByRef HetBericht As String, ByRef Wachtwoord As String, _
                    ByRef lKeyBits As Integer, ByRef lBlockBits As Integer)

    End Sub
    Private Sub EncryptText()
        Try
            Dim TextToEncryptTemp As String
            Dim Sign As String
            Dim rdEncryptText As String 'display purposes
            Dim StatusCrypt As String = ""
            '' here we geep the text to encrypy
            TextToEncryptTemp = Me.TextToEncrypt
            ' Empty input or an empty password ends the call without a message, and TextToDecrypt
            ' keeps its previous value.
            If TextToEncryptTemp.Length = 0 Then
                Exit Sub
            End If
            If Len(Me.EncryptionPassword) = 0 Then
                Exit Sub
            End If
            Dim EncryptionEngine As New cCrypt
            StatusCrypt = "Encrypting Data"
            ' The key size here is the literal 256 rather than KeySize. The ciphertext is then
            ' read back from EncryptedString.
            EncryptionEngine.Encrypt(256, TextToEncryptTemp, Me.EncryptionPassword)
            StatusCrypt = "Converting Text"
            rdEncryptText = EncryptionEngine.EncryptedString
            ' here we build the header to the encryted package
            If Not (Me.MailSender = "") Then
                Sign = "(Mivinix Secured Mail from " & Me.MailSender & ")" & Environment.NewLine
            Else
                Sign = "(Mivinix Secured Mail from unknow sender)" & Environment.NewLine
            End If
            If Not Me.IncludeDownloadPath = "" Then
                Sign &= Me.IncludeDownloadPath & Environment.NewLine
            End If
            If Not Me.IncludeDefaultText = "" Then
                Sign &= Me.IncludeDefaultText & Environment.NewLine
            End If
            ' The ciphertext sits directly between the start and end markers with no line breaks.
            ' This is what lets GetPureEncryptedText cut it out by marker positions alone. The
            ' package replaces TextToDecrypt, so DecryptionStart can run on it straight away.
            Me.TextToDecrypt = strProtocol(0) & Environment.NewLine & Sign & strProtocol(1) & rdEncryptText & strProtocol(2)
            StatusCrypt = ""
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Application.ProductName)
        End Try
    End Sub
    Private Sub DecryptText()
        Dim StatusCrypt As String
        StatusCrypt = ""
        Try
            Dim TextToDecryptTemp As String
            ' Only the text between the markers is decrypted. An empty result, from missing
            ' markers or an empty TextToDecrypt, ends the call and leaves TextToEncrypt unchanged.
            TextToDecryptTemp = GetPureEncryptedText()
            If TextToDecryptTemp.Length = 0 Then
                Exit Sub
            End If
            If Len(Me.EncryptionPassword) = 0 Then
                Exit Sub
            End If
            Dim EncryptionEngine As New cCrypt
            StatusCrypt = "Decrypting Data"
            ' The same fixed 256 that EncryptText uses, so packages built by this class use
            ' matching key sizes.
            EncryptionEngine.Decrypt(256, TextToDecryptTemp, Me.EncryptionPassword)
            StatusCrypt = "Converting Text"
            Me.TextToEncrypt = EncryptionEngine.DecryptedString
            StatusCrypt = ""
        Catch ex As Exception
            ' an empty text tells the caller that the package was not decrypted
            Me.TextToEncrypt = ""
            MsgBox(ex.Message, MsgBoxStyle.Critical, Application.ProductName)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' &amp;H10000 is 65536 characters. A shorter string is written back through the ByRef
    ''' argument; a longer one leaves the argument as it was and shows a notice instead.
    ''' </summary>
    Private Sub DisplayString(ByRef TheTextBox As String, ByVal TheString As String)
        Try
            If TheString.Length < &H10000 Then
                TheTextBox = TheString
            Else
                MessageBox.Show("Can not assign a String larger than 64k " & Environment.NewLine & _
                              "to the Text property of a TextBox control." & Environment.NewLine & _
                              "If you need to support Strings longer than 64k," & Environment.NewLine & _
                              "you can use a RichTextBox control instead.", _
                              Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Application.ProductName)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a hex dump of the first n bytes of data, with a gap before every k-th byte after the
    ''' first. For example, {&amp;H1F, &amp;HA0, &amp;H05} with k = 2 gives "1FA0  05".
    ''' </summary>
    Private Function HexDisplay(ByRef data() As Byte, ByRef n As Integer, ByRef k As Integer) As String
        Dim sreturn As String = String.Empty
        Try
            Dim nHexDigit As Integer
            Dim Bytes() As Byte
            Dim i As Integer, ptr As Integer

            ' Only zero-based arrays are converted; for any other array the result stays empty.
            If Not data.GetLowerBound(0) = 0 Then

                ' Array not zero-based.
            Else
                ' Resize the byte array.
                ReDim Bytes(((n * 4) - 1) + ((((n - 1) \ k) * 4)))
                ptr = 0

                For i = 0 To n - 1
                    ' insert a space every K bytes beginning before
                    ' the (K+1)th byte.
                    If (i Mod k) = 0 Then
                        If Not i = 0 Then
                            ' A gap is two space characters. Writing only the low byte at ptr and
                            ' ptr + 2 works because the high bytes keep the zero that ReDim gave
                            ' them, which forms little-endian UTF-16.
                            Bytes(ptr) = Asc(" ")
                            Bytes(ptr + 2) = Asc(" ")
                            ptr += 4
                        End If
                    End If

                    ' Convert the upper Nybble to an integer.
                    nHexDigit = data(i) \ &H10
                    ' Convert the integer to a hexadecimal digit.
                    If nHexDigit < 10 Then
                        ' Only the low byte of each UTF-16 character is set. Digits 0 to 9 map to
                        ' "0" to "9", and 10 to 15 map to "A" to "F".
                        Bytes(ptr) = CByte(nHexDigit + Asc("0"))
                    Else
                        Bytes(ptr) = CByte(nHexDigit + Asc("A") - 10)
                    End If

                    ' Convert the lower Nybble to an integer.
                    nHexDigit = data(i) And &HF   ' 0b00001111
                    ' Convert the integer to a hexadecimal digit.
                    If nHexDigit < 10 Then
                        ' The lower nibble is the second character of the pair, at ptr + 2.
                        Bytes(ptr + 2) = CByte(nHexDigit + Asc("0"))
                    Else
                        Bytes(ptr + 2) = CByte(nHexDigit + Asc("A") - 10)
                    End If

                    ' Bump the pointer.
                    ptr += 4
                Next i

                ' Array size should be exact.
                Debug.Assert(ptr = (Bytes.GetUpperBound(0) + 1))

                ' Convert to a String and display.
                sreturn = Encoding.Unicode.GetString(Bytes)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Application.ProductName)
        End Try
        HexDisplay = sreturn
    End Function
    Private Function GetPassword() As Byte()
        Try
            ' Gives the password as UTF-16 little-endian bytes, two per character, so "ab" becomes
            ' 61 00 62 00.
            GetPassword = Encoding.Unicode.GetBytes(Me.EncryptionPassword)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Application.ProductName)
        End Try
    End Function
  
    ''' <summary>
    ''' Parses hex text back into data and returns the number of bytes produced. Characters that are
    ''' not hex digits are skipped, so the gaps written by HexDisplay do not affect the result.
    ''' Digits are paired in the order they appear.
    ''' </summary>
    Private Function HexDisplayRev(ByRef TheString As String, ByRef data() As Byte) As Integer
        Dim ic As Integer
        ' This is the byte length of the UTF-16 text. Dividing it by 4 gives one output byte per
        ' two characters, the most the input could yield.
        Dim l1 As Integer = 2 * TheString.Length
        Try
            ' Convert the String to a byte array.
            Dim Bytes() As Byte = Encoding.Unicode.GetBytes(TheString)
            ReDim data(((l1 \ 4) - 1))

            Dim Digit As Integer, ptr As Integer, nHexDigit As Integer
            Digit = 0
            ptr = 0

            ' Get the bytes again.
            For nHexDigit = 0 To l1 - 1 Step 2
                ' Stepping by 2 reads only the low byte of each UTF-16 character, which is where
                ' the ASCII range used for hex digits lies.
                ic = Bytes(nHexDigit)
                Select Case ic
                    Case Asc("0") To Asc("9")
                        ' Digit contains the upper Nybble.
                        If Digit = 0 Then
                            ' The upper digit is kept as a character code, not a value. A nonzero
                            ' Digit therefore marks it as pending, and even "0" (code 48) counts
                            ' as pending.
                            Digit = ic
                        Else
                            ' Digit is now full.
                            data(ptr) = CByte((ic - Asc("0")) Or ((Digit - Asc("0")) * &H10))
                            ptr += 1
                            Digit = 0
                        End If
                    Case Asc("A") To Asc("F")
                        ' Digit contains the upper Nybble.
                        If Digit = 0 Then
                            ' Subtracting 7 moves "A" to "F" to codes 58 to 63. The final combine
                            ' then subtracts Asc("0") = 48, the same as for a decimal digit, and
                            ' gets 10 to 15.
                            Digit = ic - 7 ' A=65-7=58, etc.
                        Else
                            ' Digit is now full.
                            data(ptr) = CByte((ic - (Asc("A") - 10)) Or ((Digit - (Asc("0"))) * &H10))
                            ptr += 1
                            Digit = 0
                        End If
                    Case Asc("a") To Asc("f")
                        ' Digit contains the upper Nybble.
                        If Digit = 0 Then
                            ' The lowercase counterpart of the shift above: "a" (97) minus 39
                            ' gives 58, so a pending "a" later combines as 10.
                            Digit = ic - 39 ' a = 97 - 39 = 58, etc.
                        Else
                            ' Digit is now full.
                            data(ptr) = CByte((ic - (Asc("a") - 10)) Or ((Digit - (Asc("0"))) * &H10))
                            ptr += 1
                            Digit = 0
                        End If
                End Select
                ' Ignore all other characters.
            Next
            ' An odd digit left at the end is dropped, because only completed pairs advance ptr.
            ' The array is then trimmed to the pairs actually read, or set to Nothing when none
            ' were found.
            l1 = ptr

            ' Set the length of the result array.
            If l1 = 0 Then
                data = Nothing
            Else
                ReDim Preserve data(l1 - 1)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Application.ProductName)
        End Try
        HexDisplayRev = l1
    End Function
End Class
