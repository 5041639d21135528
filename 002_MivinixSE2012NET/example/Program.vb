Imports System
Imports System.IO
Imports Mivinix_SE_2012_NET

' Encrypts a text and a file with cMivinix, checks the package and decrypts both back.
Module Program
    Function Main(ByVal args() As String) As Integer
        ' Any argument count other than exactly three prints the usage line and returns exit code
        ' 1 before a cMivinix is created.
        If args.Length <> 3 Then
            Console.WriteLine("usage: MivinixExample <text> <password> <file>")
            Return 1
        End If
        Dim m As New cMivinix
        m.TextToEncrypt = args(0)
        m.EncryptionPassword = args(1)
        ' Sender, download path and default text are written into the package header ahead of the
        ' start marker, in that order.
        m.MailSender = "example@localhost"
        m.IncludeDownloadPath = "Download: file:///tmp/mivinix"
        m.IncludeDefaultText = "Secured with Mivinix"
        m.EncryptionStart()
        ' EncryptionStart puts the finished package into TextToDecrypt, not into TextToEncrypt.
        Console.WriteLine("Package:" & Environment.NewLine & m.TextToDecrypt)
        Console.WriteLine("CheckIfIsEncrypted: " & m.CheckIfIsEncrypted() & " (" & m.SyntaxError.ToString() & ")")
        ' Clearing the plaintext first shows that DecryptionStart writes the recovered text back
        ' into TextToEncrypt.
        m.TextToEncrypt = ""
        m.DecryptionStart()
        Console.WriteLine("Decrypted text: " & m.TextToEncrypt)

        m.CheckFiles = True
        m.FileToEncrypt = args(2)
        m.FileToDecrypt = args(2) & ".mvx"
        m.StartFileEncryption()
        Console.WriteLine("Encrypted file: " & m.FileToDecrypt & " (" & New FileInfo(m.FileToDecrypt).Length & " bytes)")
        ' File encryption reads FileToEncrypt and writes FileToDecrypt, and decryption runs the
        ' other way, so FileToEncrypt is pointed at a new ".out" path to keep the original file
        ' from being overwritten.
        m.FileToEncrypt = args(2) & ".out"
        m.StartFileDecryption()
        Console.WriteLine("Decrypted file: " & m.FileToEncrypt & " (" & New FileInfo(m.FileToEncrypt).Length & " bytes)")
        Return 0
    End Function
End Module
