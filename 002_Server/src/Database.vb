' Keeps a working copy of the SQLite database in a destination folder in step with the file in a
' source folder, then opens and closes the shared connection on that copy. A side file,
' update.txt, stores the source file's last-write time; a copy is made when the working file is
' missing or when that stamp differs. DatabaseFile_ReInstall should run before OpenDbConnection,
' whose connection string points at the destination file. OpenDbConnection also binds the shared
' command to the connection, so later queries can run through it.
Imports System.Data.SQLite

Module Database
    Sub DatabaseFile_ReInstall(ByRef ActionsPerformed As String)
        '' Check whether database was previously open by a different version. If so, replace it.
        '' Purpose to copy database between installations of various version as part of the SW update

        Dim DbVerFile As String = "update.txt"

        Application.DoEvents()
        ' The source file's write time is read once and used by both branches, both to compare and
        ' to stamp.
        Dim DbDateTime As DateTime = My.Computer.FileSystem.GetFileInfo(LogServices.DatabaseDefs.DbSrcFolder & LogServices.DatabaseDefs.DbFile).LastWriteTime

        ' If database does not exist, copy the file and insert the update date in sorted form
        If My.Computer.FileSystem.FileExists(LogServices.DatabaseDefs.DbDstFolder & LogServices.DatabaseDefs.DbFile) = False Then
            My.Computer.FileSystem.CopyFile(LogServices.DatabaseDefs.DbSrcFolder & LogServices.DatabaseDefs.DbFile, LogServices.DatabaseDefs.DbDstFolder & LogServices.DatabaseDefs.DbFile)
            ' The stamp is always 14 digits, in the fixed positions that the parse below slices
            ' back out.
            My.Computer.FileSystem.WriteAllText(LogServices.DatabaseDefs.DbDstFolder & DbVerFile, DbDateTime.ToString("yyyyMMddHHmmss"), False)

            ActionsPerformed = "Database created. "

        Else
            ' Database exists, check the version in standard repository
            If My.Computer.FileSystem.FileExists(LogServices.DatabaseDefs.DbDstFolder & DbVerFile) Then
                ' This is reached only when the stamp file exists; without it, the existing
                ' database is kept and ActionsPerformed keeps the caller's value.
                Dim DateTimeStr As String : DateTimeStr = My.Computer.FileSystem.ReadAllText(LogServices.DatabaseDefs.DbDstFolder & DbVerFile)
                ' The fields are read by fixed position: year 0–3, month 4–5, day 6–7, hour 8–9,
                ' minute 10–11, second 12–13. Text that is shorter or not numeric throws here.
                Dim DateTimeFromFile As DateTime = New DateTime(CInt(DateTimeStr.Substring(0, 4)), CInt(DateTimeStr.Substring(4, 2)), CInt(DateTimeStr.Substring(6, 2)), CInt(DateTimeStr.Substring(8, 2)), CInt(DateTimeStr.Substring(10, 2)), CInt(DateTimeStr.Substring(12, 2)))
                ' The fraction of a second is dropped, so a second-resolution stamp can match;
                ' otherwise the values would almost never be equal and the file would be copied on
                ' every start.
                Dim DateTimeLatest As DateTime = New DateTime(DbDateTime.Year, DbDateTime.Month, DbDateTime.Day, DbDateTime.Hour, DbDateTime.Minute, DbDateTime.Second)
                If DateTimeLatest <> DateTimeFromFile Then
                    ' Any difference, older or newer, overwrites the working copy and discards
                    ' rows written to it since the last copy.
                    My.Computer.FileSystem.CopyFile(LogServices.DatabaseDefs.DbSrcFolder & LogServices.DatabaseDefs.DbFile, LogServices.DatabaseDefs.DbDstFolder & LogServices.DatabaseDefs.DbFile, True)
                    My.Computer.FileSystem.WriteAllText(LogServices.DatabaseDefs.DbDstFolder & DbVerFile, DbDateTime.ToString("yyyyMMddHHmmss"), False)

                    ActionsPerformed = "Database updated to newer version. "

                Else
                    ActionsPerformed = "Database continued. "

                End If
            End If
        End If
    End Sub

    Sub OpenDbConnection()
        Try
            GlobalsCommon.DbConnect1.ConnectionString = "Data Source= " & LogServices.DatabaseDefs.DbDstFolder & LogServices.DatabaseDefs.DbFile
            GlobalsCommon.DbConnect1.Open()

            GlobalsCommon.DbCommand1.Connection = GlobalsCommon.DbConnect1
            GlobalsCommon.DbConnectionOpen = True
            ' This is set only when Open succeeds; on failure the message box is shown and both
            ' flags keep their earlier values.
            LogServices.RegistryAccess.ServerOnline = 1
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Sub CloseDbConnection()
        GlobalsCommon.DbConnect1.Close()
        GlobalsCommon.DbConnectionOpen = False

    End Sub
End Module
