Imports System.Text

Public Class frmAbout

    ''' <summary>
    ''' The caller sets this before showing the form. It is read only when the info text is rebuilt
    ''' on activation or show.
    ''' </summary>
    Public PlcVersionNr As String

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Ok.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles both Activated and Shown, so the text is rebuilt on first display and again whenever
    ''' the form regains focus, such as after a message box closes. Each run also empties TextBox4,
    ''' which discards any code the user typed.
    ''' </summary>
    Private Sub frmAbout_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated, MyBase.Shown
        Dim RndInt As Integer
        Dim Rnd_4chars As String
        Dim InstallationId As String
        Dim IdString As String
        Dim RandomString As String

        TextBox1.Text = "Trending (Client), version " + Application.ProductVersion + vbNewLine + _
                                    "Northwind Machine Works" + vbNewLine + _
                                    "Sampletown - Netherlands" + vbNewLine + _
                                    "Copyrights 2005/2013, All rights reserved." + vbNewLine + _
                                    "Dongle: " + Dongle_Name + vbNewLine + _
                                    "Roasting Hrs: " + RoastingHrs1.ToString("F1") + vbNewLine + _
                                    "PLC versionNr: " + PlcVersionNr + vbNewLine + vbNewLine
        TextBox1.SelectionLength = 0

        InstallationId = LogServices.FileCrypter.GetInstallation_ID_by_PhysDrive()
        ' CInt rounds the hours to the nearest whole number, with .5 going to the even number, and
        ' D4 pads the result to four digits. For example, 12.6 hours gives 13, which becomes 0013.
        RndInt = CInt(RoastingHrs1)
        Rnd_4chars = RndInt.ToString("D4")
        IdString = ""
        RandomString = ""
        'Convert strings to hex strings
        LogServices.FileCrypter.StringToHex(InstallationId, IdString)
        LogServices.FileCrypter.StringToHex(Rnd_4chars, RandomString)


        ' The request code shown to the user is the hex form of the padded hours, then an X, then
        ' the decimal hash code of the hex installation ID.
        TextBox3.Text = RandomString + "X" + IdString.GetHashCode.ToString
        TextBox4.Text = ""
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        System.Diagnostics.Process.Start("http://www.vendor.example")
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        System.Diagnostics.Process.Start("http://www.manufacturer.example")
    End Sub

    Private Sub Btn_Release_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Release.Click
        Dim RecvCode As String
        Dim CodeWithHash As String
        Dim CodeWithHashHex As String
        Dim InstId As String
        Dim InstIdHex As String

        ' The button stays disabled until Timer1 ticks once, so release attempts cannot be
        ' repeated faster than the timer interval.
        Btn_Release.Enabled = False
        Timer1.Enabled = True

        'Check user entered release code
        RecvCode = TextBox4.Text
        CodeWithHash = ""
        CodeWithHashHex = ""
        'Convert string to hex string
        LogServices.FileCrypter.StringToHex(TextBox3.Text, CodeWithHash)
        'Mirror the hex string
        LogServices.FileCrypter.MirrorString(CodeWithHash, CodeWithHashHex)

        ' The entered text must exactly and case-sensitively equal the TextBox3 code after
        ' StringToHex followed by MirrorString.
        If RecvCode = CodeWithHashHex Then
            'Make release code
            InstId = LogServices.FileCrypter.GetInstallation_ID_by_PhysDrive()
            InstIdHex = ""
            LogServices.FileCrypter.StringToHex(InstId, InstIdHex)
            ' The hex installation ID is written to Release.txt, overwriting any existing file.
            ' That file is then encrypted with the default key into Release.cry and deleted, so
            ' only the encrypted file remains.
            My.Computer.FileSystem.WriteAllText(LogServices.FileCrypter.HwReleaseFolder + "Release.txt", InstIdHex, False, Encoding.ASCII)
            LogServices.FileCrypter.EncryptFile(LogServices.FileCrypter.HwReleaseFolder + "Release.txt", _
                         LogServices.FileCrypter.DefaultCryptkey(), _
                         LogServices.FileCrypter.HwReleaseFolder + "Release.cry")
            My.Computer.FileSystem.DeleteFile(LogServices.FileCrypter.HwReleaseFolder + "Release.txt")
            MsgBox("Successfully released, please restart.", MsgBoxStyle.Information)
        Else
            ' The literal DELETE is tested only after the code comparison fails, and it removes
            ' Release.cry.
            If RecvCode = "DELETE" Then
                'Delete release code
                My.Computer.FileSystem.DeleteFile(LogServices.FileCrypter.HwReleaseFolder + "Release.cry")
                MsgBox("Releasecode is DELETED", MsgBoxStyle.Exclamation)
            Else
                MsgBox("Releasecode is incorrect, please try again", MsgBoxStyle.Exclamation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-enables the release button and stops the timer, which ends the pause started in
    ''' Btn_Release_Click after a single tick.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Btn_Release.Enabled = True
        Timer1.Enabled = False
    End Sub
End Class
