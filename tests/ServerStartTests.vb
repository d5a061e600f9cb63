Imports System.Reflection
Imports Xunit

Public Class ServerStartTests
    ''' <summary>
    ''' S1: frmMain starts as Sub Main starts it, here without a licence file: the window opens,
    ''' the dongle stand-in answers 401 and no realtime server is started; it closes.
    ''' </summary>
    <Fact>
    Public Sub Start_WithoutLicence_AsksTheDongleAndGoesNoFurther()
        Assert.False(IO.File.Exists("LicenseInfo.txt.cry"))
        Dim Main As New Server.frmMain
        Try
            Main.Show()
            Application.DoEvents()
            Assert.True(Main.Visible)

            Dim Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
            Dim Dris As Object = GetType(Server.frmMain).GetField("dris", Flags).GetValue(Main)
            Assert.Equal(401, Dris.GetType.GetField("ret_code").GetValue(Dris))
            Assert.Null(GetType(Server.frmMain).GetField("_RealtimeServer", Flags).GetValue(Main))
            Assert.DoesNotContain("Listening", Main.Text)
            ' File > Exit closes it.
            Main.MenuItem_Exit.PerformClick()
            Assert.True(Main.IsDisposed)
        Finally
            Main.Dispose()
        End Try
    End Sub
End Class
