Option Explicit On
Option Strict On
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Public Class cCrypt
    ''' defining two read only public variables for retrieving the generated string
    Private EncryptedString_ As String
    Private DecryptedString_ As String
#Region "Constructor"
    Public Sub New()
    End Sub
#End Region
#Region "Encryption"
    '''This procedure is the encryption function. It takes three parameters,
    '''the key size, string to encrypt and the password to lock the text
    Public Sub Encrypt(ByVal AESKeySize As Integer, ByVal DecryptedString As String, ByVal Password As String)
        Try
            Dim Rijndael As AesManaged
            Dim CryptoTransform As CryptoStream
            Dim InputBuffer() As Byte
            Dim DeriveBytes As Rfc2898DeriveBytes
            Dim SaltBytes() As Byte
            Dim MS As MemoryStream
            ' defines the array of salt bytes
            SaltBytes = Encoding.UTF8.GetBytes("SALT_PLACEHOLDER")
            ' generates a series of key bytes from the constructor password and the salt bytes
            DeriveBytes = New Rfc2898DeriveBytes(Password, SaltBytes)
            ' initializes a new instance of the AesManaged encyrption algorithm
            Rijndael = New AesManaged

            ' the key size is set to the user selected key size
            Rijndael.KeySize = AESKeySize
            ' the block size is set to a fixed 128 bit block size
            Rijndael.BlockSize = 128
            ' the stream encryption type is assigned the key bytes and IV size.
            ' again, the key size and block sizes are divided by 8 to turn bits into bytes.
            Rijndael.Key = DeriveBytes.GetBytes(Rijndael.KeySize \ 8)
            Rijndael.IV = DeriveBytes.GetBytes(Rijndael.BlockSize \ 8)
            ' creates a new instance of a memory buffer.
            MS = New MemoryStream
            ' creates a new instance of a CryptoStream Class
            ' by teh CalL to the instance of the AesManaged classes CreateEncryptor Method
            CryptoTransform = New CryptoStream(MS, Rijndael.CreateEncryptor, CryptoStreamMode.Write)
            InputBuffer = Encoding.UTF8.GetBytes(DecryptedString)
            ' starts the encryption process. The input buffer is submitted to the CryptoStream.
            ' the input and output is passed to the created memory buffer MS
            ' here, the crypto stream proses the buffer data and allocates memory in the memory bytes as needed
            CryptoTransform.Write(InputBuffer, 0, InputBuffer.Length)
            ' closes and flushes the crypto stream buffers
            CryptoTransform.FlushFinalBlock()
            CryptoTransform.Close()
            ' the byte data is encoded to a string using MIME base-64 encoding and placed in the corrosponding string
            EncryptedString_ = Convert.ToBase64String(MS.ToArray)
            MS.Close()
            Rijndael.Clear()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Application.ProductName)
        End Try
    End Sub
#End Region
#Region "Decryption"
    ''' <summary>
    ''' This procedure is the decryption function
    ''' </summary>
    ''' <param name="AESKeySize">Must be identical with the encrypt procedure</param>
    ''' <param name="EncryptedString">Active text to decrypt</param>
    ''' <param name="Password">Must be identical with the encrypt procedure if not invalid massage</param>
    ''' <remarks>This procedure will be called in cMivinix.vb</remarks>
    Public Sub Decrypt(ByVal AESKeySize As Integer, ByVal EncryptedString As String, ByVal Password As String)
        Dim RijndaelManaged As AesManaged
        Dim CryptoTransform As CryptoStream
        Dim DeriveBytes As Rfc2898DeriveBytes
        Dim SaltBytes() As Byte
        Dim MS As MemoryStream
        ' defines the array of salt bytes
        SaltBytes = Encoding.UTF8.GetBytes("SALT_PLACEHOLDER")
        ' generates a series of key bytes from the constructor password and the salt bytes
        DeriveBytes = New Rfc2898DeriveBytes(Password, SaltBytes)
        ' initializes a new instance of the AesManaged encyrption algorithm
        RijndaelManaged = New AesManaged
        ' the key size is set to the user selected key size
        RijndaelManaged.KeySize = AESKeySize
        ' the block size is set to a fixed 128 bit block size
        RijndaelManaged.BlockSize = 128
        ' the stream encryption type is assigned the key bytes and IV size.
        RijndaelManaged.Key = DeriveBytes.GetBytes(RijndaelManaged.KeySize \ 8)
        RijndaelManaged.IV = DeriveBytes.GetBytes(RijndaelManaged.BlockSize \ 8)
        ' creates a new instance of a memory buffer.
        MS = New MemoryStream
        ' creates a new instance of a CryptoStream Class
        ' by teh CalL to the instance of the AesManaged classes CreateDecryptor Method
        CryptoTransform = New CryptoStream(MS, RijndaelManaged.CreateDecryptor, CryptoStreamMode.Write)
        Try
            Dim InputBuffer() As Byte
            InputBuffer = Convert.FromBase64String(EncryptedString)
            ' starts the decryption process. The input buffer is submitted to the CryptoStream.
            ' the input and output is passed to the created memory buffer MS
            ' here, the crypto stream proses the buffer data and allocates memory in the memory bytes as needed
            CryptoTransform.Write(InputBuffer, 0, InputBuffer.Length)
            ' closes and flushes the crypto stream buffers
            CryptoTransform.FlushFinalBlock()
            CryptoTransform.Close()
            ' the byte data is encoded to a string using UTF-8 encoding and placed in the corrosponding string
            DecryptedString_ = Encoding.UTF8.GetString(MS.ToArray)
            MS.Close()
            RijndaelManaged.Clear()
        Catch ex As Exception
            Throw New CryptographicException("Error in keypair using Mivinix SE Protocol, remote protocol is not correct!", ex)
        End Try
    End Sub
#End Region
#Region "File En-Decryption"
    ''' <summary>
    ''' This procedure is for files encrypt and decrypt. Its the same procedure as the functions above
    ''' </summary>
    ''' <param name="strInputFile">Filename to decrypt or encrypt</param>
    ''' <param name="strOutputFile">Returned Filename to decrypt or encrypt</param>
    ''' <param name="AESKeySize">Must be identical on destination side</param>
    ''' <param name="Password">Must be identical on destination side</param>
    ''' <param name="Direction">Encrypt, Decrypt procedure</param>
    ''' <remarks>This procedure will be called in cMivinix.vb</remarks>
    Public Enum CryptoAction
        ActionEncrypt = 1
        ActionDecrypt = 2
    End Enum

    Public Sub EncryptOrDecryptFile(ByVal strInputFile As String, ByVal strOutputFile As String,
                                    ByVal AESKeySize As Integer, ByVal Password As String, ByVal Direction As CryptoAction)
        Dim RijndaelManaged As AesManaged
        Dim CryptoTransform As CryptoStream = Nothing
        Dim FSInput As FileStream = Nothing
        Dim FSOutput As FileStream = Nothing
        Dim DeriveBytes As Rfc2898DeriveBytes
        Dim SaltBytes() As Byte
        Dim Data() As Byte
        Dim bytesRead As Integer
        Dim Length As Long
        Dim Position As Long

        Try
            FSInput = New FileStream(strInputFile, FileMode.Open, FileAccess.Read)
            FSOutput = New FileStream(strOutputFile, FileMode.OpenOrCreate, FileAccess.Write)
            FSOutput.SetLength(0)
            ReDim Data(4096)
            Position = 0
            Length = FSInput.Length

            ' defines the array of salt bytes
            SaltBytes = Encoding.UTF8.GetBytes("SALT_PLACEHOLDER")

            ' generates a series of key bytes from the constructor password and the salt bytes
            DeriveBytes = New Rfc2898DeriveBytes(Password, SaltBytes)

            ' initializes a new instance of the AesManaged encyrption algorithm
            RijndaelManaged = New AesManaged

            ' the key size is set to the user selected key size
            RijndaelManaged.KeySize = AESKeySize

            ' the block size is set to a fixed 128 bit block size
            RijndaelManaged.BlockSize = 128

            ' the stream encryption type is assigned the key bytes and IV size.
            ' again, the key size and block sizes are divided by 8 to turn bits into bytes.
            RijndaelManaged.Key = DeriveBytes.GetBytes(RijndaelManaged.KeySize \ 8)
            RijndaelManaged.IV = DeriveBytes.GetBytes(RijndaelManaged.BlockSize \ 8)

            Select Case Direction
                Case CryptoAction.ActionEncrypt
                    ' creates a new instance of a CryptoStream Class
                    ' by teh CalL to the instance of the AesManaged classes CreateEncryptor Method
                    ' the input and output stream sources are also proviced with the FSoutput file buffer
                    CryptoTransform = New CryptoStream(FSOutput, RijndaelManaged.CreateEncryptor(RijndaelManaged.Key, RijndaelManaged.IV), CryptoStreamMode.Write)
                Case CryptoAction.ActionDecrypt
                    ' creates a new instance of a CryptoStream Class
                    ' by teh CalL to the instance of the AesManaged classes CreateDecryptor Method
                    ' the input and output stream sources are also proviced with the FSoutput file buffer
                    CryptoTransform = New CryptoStream(FSOutput, RijndaelManaged.CreateDecryptor(RijndaelManaged.Key, RijndaelManaged.IV), CryptoStreamMode.Write)
            End Select
            ' performs the encryption/decryption
            ' the logic is similar to the string encryption/decryption, except that file buffer are used instead os string buffers
            While Position < Length
                ' reads the data from the input file buffer into the memory buffer
                ' submits the memory buffer as the input for the CryptoStream
                ' the memory buffer is read into the output file buffer using output parameters od crypto stream write call
                bytesRead = FSInput.Read(Data, 0, 4096)
                CryptoTransform.Write(Data, 0, bytesRead)
                Position += bytesRead
            End While
            ' closes and flushes the crypto stream buffers
            CryptoTransform.Close()
            RijndaelManaged.Clear()

        Catch ex As Exception
            ' a failed run leaves no partial output file behind, and the caller is told
            If FSOutput IsNot Nothing Then
                FSOutput.Close()
                File.Delete(strOutputFile)
            End If
            Throw
        Finally
            ' closes the input and output buffer streams, also when the run fails
            If FSInput IsNot Nothing Then FSInput.Close()
            If FSOutput IsNot Nothing Then FSOutput.Close()
        End Try
    End Sub
#End Region
#Region "Properties"
    ''' <summary>
    ''' This value are the read only values from strings above
    ''' This value must be called to get the value from the encrypt proc
    ''' </summary>
    ''' <value>Public text from 'EncryptedString'</value>
    ''' <returns>Return the encrypt value</returns>
    Public ReadOnly Property EncryptedString() As String
        Get
            Return EncryptedString_
        End Get
    End Property
    Public ReadOnly Property DecryptedString() As String
        Get
            Return DecryptedString_
        End Get
    End Property
#End Region
End Class
