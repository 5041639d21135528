Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Mivinix_SE_2012_NET
Imports Xunit

Public Class MivinixTests
    ''' <summary>
    ''' Returns the instance with the package in TextToDecrypt and the password still set, so a test
    ''' can decrypt at once or change the password first.
    ''' </summary>
    Private Shared Function Encrypted(ByVal text As String, ByVal password As String) As cMivinix
        Dim m As New cMivinix
        m.TextToEncrypt = text
        m.EncryptionPassword = password
        m.EncryptionStart()
        Return m
    End Function

    <Fact>
    Public Sub TextRoundTrip()
        ' The euro sign checks that non-ASCII text survives the round trip.
        Dim m As cMivinix = Encrypted("Hallo wereld €", "secret")
        m.TextToEncrypt = ""
        m.DecryptionStart()
        Assert.Equal("Hallo wereld €", m.TextToEncrypt)
    End Sub

    <Fact>
    Public Sub HeaderCarriesSenderPathAndText()
        Dim m As New cMivinix
        m.TextToEncrypt = "x"
        m.EncryptionPassword = "pw"
        m.MailSender = "ann"
        m.IncludeDownloadPath = "path"
        m.IncludeDefaultText = "default"
        m.EncryptionStart()
        Dim nl As String = Environment.NewLine
        ' Expected header: the mivinix marker, the sender in parentheses, the download path and
        ' the default text, each followed by Environment.NewLine, then the start marker.
        Assert.StartsWith("<< SECURED MAIL MIVINIX >>" & nl & "(Mivinix Secured Mail from ann)" & nl & "path" & nl & "default" & nl & "<!START!>", m.TextToDecrypt)
        Assert.EndsWith("<!END!>", m.TextToDecrypt)
    End Sub

    ' Answers each message box that opens while it lives, and keeps its text.
    Private NotInheritable Class MessageBoxes
        Implements IDisposable
        ''' <summary>
        ''' The internal form type that MessageBox shows, found by name through reflection; if the
        ''' name is missing this is Nothing and no form ever matches.
        ''' </summary>
        Private Shared ReadOnly BoxType As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm")
        ''' <summary>
        ''' A Windows Forms timer ticks through the message loop, so it still fires while a modal
        ''' message box runs its own loop.
        ''' </summary>
        Private ReadOnly Ticker As New Timer With {.Interval = 50}
        ''' <summary>
        ''' Keeps a box from being recorded twice when it is still open on a later tick.
        ''' </summary>
        Private ReadOnly Seen As New HashSet(Of Form)
        Public ReadOnly Texts As New List(Of String)

        Public Sub New()
            AddHandler Ticker.Tick, AddressOf Tick
            Ticker.Start()
        End Sub

        Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
            ' ToList copies OpenForms first, because closing a box changes that collection during
            ' the loop.
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If f.GetType() Is BoxType AndAlso f.Visible AndAlso Seen.Add(f) Then
                    Texts.Add(CStr(BoxType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                    ' Setting DialogResult ends the modal box, so the MessageBox call inside
                    ' cMivinix returns OK.
                    f.DialogResult = DialogResult.OK
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Ticker.Dispose()
        End Sub
    End Class

    <Fact>
    Public Sub WrongPasswordShowsKeypairErrorAndClearsText()
        Dim m As cMivinix = Encrypted("Hallo", "secret")
        m.EncryptionPassword = "other"
        Using boxes As New MessageBoxes
            m.DecryptionStart()
            Assert.StartsWith("Error in keypair", Assert.Single(boxes.Texts))
        End Using
        Assert.Equal("", m.TextToEncrypt)
    End Sub

    <Theory>
    <InlineData("", cMivinix.ErrorCodes.NoChars)>
    <InlineData("<!START!>x<!END!>", cMivinix.ErrorCodes.NoMivinixSign)>
    <InlineData("<< SECURED MAIL MIVINIX >>x<!END!>", cMivinix.ErrorCodes.NoStartSign)>
    <InlineData("<< SECURED MAIL MIVINIX >><!START!>x", cMivinix.ErrorCodes.NoEndSign)>
    <InlineData("<< secured mail mivinix >><!start!>x<!end!>", cMivinix.ErrorCodes.NoErrors)>
    Public Sub CheckIfIsEncryptedReportsEachOutcome(ByVal text As String, ByVal expected As cMivinix.ErrorCodes)
        Dim m As New cMivinix
        m.TextToDecrypt = text
        ' CheckIfIsEncrypted returns True only for NoErrors and stores the outcome in SyntaxError;
        ' the last row shows markers match regardless of case.
        Assert.Equal(expected = cMivinix.ErrorCodes.NoErrors, m.CheckIfIsEncrypted())
        Assert.Equal(expected, m.SyntaxError)
    End Sub

    <Fact>
    Public Sub FileRoundTripIsByteForByte()
        Dim original As String = Path.GetTempFileName()
        ' An upper bound of 10000 gives 10001 bytes, and seed 3 makes the content the same on
        ' every run.
        Dim data(10000) As Byte
        Call New Random(3).NextBytes(data)
        File.WriteAllBytes(original, data)
        Dim m As New cMivinix
        m.CheckFiles = True
        m.EncryptionPassword = "secret"
        m.FileToEncrypt = original
        m.FileToDecrypt = original & ".mvx"
        m.StartFileEncryption()
        Assert.NotEqual(data, File.ReadAllBytes(m.FileToDecrypt))
        m.FileToEncrypt = original & ".out"
        m.StartFileDecryption()
        Assert.Equal(data, File.ReadAllBytes(m.FileToEncrypt))

        ' a wrong password shows the error, leaves no output and releases both files
        m.EncryptionPassword = "other"
        Using boxes As New MessageBoxes
            m.StartFileDecryption()
            Assert.Single(boxes.Texts)
        End Using
        Assert.False(File.Exists(m.FileToEncrypt))
        ' FileShare.None throws if any handle to the encrypted file is still open, so this passing
        ' shows it was released.
        File.Open(m.FileToDecrypt, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
    End Sub

    <Theory>
    <InlineData("", "secret")>
    <InlineData("Hallo", "")>
    Public Sub EmptyTextOrPasswordLeavesOutputAsItWas(ByVal text As String, ByVal password As String)
        Dim m As New cMivinix
        m.TextToDecrypt = "before"
        m.TextToEncrypt = text
        m.EncryptionPassword = password
        m.EncryptionStart()
        ' Either an empty text or an empty password makes EncryptionStart leave TextToDecrypt as
        ' it was.
        Assert.Equal("before", m.TextToDecrypt)
    End Sub
End Class
