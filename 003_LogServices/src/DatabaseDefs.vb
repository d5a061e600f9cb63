Imports System.IO

''' <summary>
''' Where the logging database lies: the Server ships it beside its program (DbSrcFolder) and
''' installs the working copy that the Server and the Client of one user share (DbDstFolder).
''' </summary>
Public Module DatabaseDefs
    Public DbSrcFolder As String = AppDomain.CurrentDomain.BaseDirectory
    Public DbDstFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "RoasterLog") & Path.DirectorySeparatorChar
    Public DbFile As String = "TrendLog.db3"

    ''' <summary>
    ''' trenddef.trend_type. The Client's work-order pen (trend_type 7) is an internal value that
    ''' the Server logs like the others.
    ''' </summary>
    Public Enum PenTypes As Integer
        PenSource_SYS = 1
        PenSource_RS232 = 3
        PenSource_DEVICEVALUE = 4
        PenSource_INTERNAL = 7
    End Enum

    ''' <summary>eventdef.event_type</summary>
    Public Enum EventTypes As Integer
        etBitOn = 1
        etCounter = 2
        etAlarm = 4
    End Enum
End Module
