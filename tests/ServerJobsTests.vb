Imports System.IO
Imports LogServices
Imports Server
Imports Xunit

Public Class ServerJobsTests
    ''' <summary>S2 and S3: the database installed and opened, and a logger tab per roaster.</summary>
    <Fact>
    Public Sub BehindLicence_InstallsTheDatabaseAndOpensATabPerRoaster()
        ServerHarness.ConfigureRoasters({Common.tCpuType.S7_1200, Common.tCpuType.Moeller_ME})
        Dim Main As frmMain = ServerHarness.StartBehindLicence()
        Try
            Assert.Contains("Database created.", Main.ToolStripStatusLabel3.Text)
            Assert.True(DbConnectionOpen)
            Assert.Equal(2, Main.TabControl1.TabPages.Count)
            DbCommand1.CommandText = "SELECT COUNT(*) FROM devices"
            Assert.Equal(2L, DbCommand1.ExecuteScalar())
        Finally
            ServerHarness.Stop_(Main)
        End Try
        Assert.False(DbConnectionOpen)
    End Sub
End Class
