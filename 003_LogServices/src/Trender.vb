' Holds one trend definition loaded from the trenddef table, together with its live actual and
' setpoint values; the shared colTrenders list is available for collecting instances. The
' constructor runs a single query through the caller's command, replacing that command's text, and
' leaves the fields at their defaults if no row matches. Actual records the time of every real
' value change in LastValueChange.
Imports System.Data.SQLite
Public Class Trender
    Private mActual As Double
    Private mSetpoint As Double
    Public Id As Integer
    Public Description As String
    Public MaxDev As Double
    Public Type As DatabaseDefs.PenTypes
    Public mpt_tag_id As Integer
    Public mpt_tag_id_setp As Integer
    Public eng_ratio As Double
    Public eng_units As String

    Public LastValueChange As Date


    Public Shared colTrenders As New ArrayList ' collection containing trendDef

    'DbResources:
    Private DbReader1 As SQLiteDataReader

    Public Sub New(ByVal DbCmd As SQLiteCommand, ByVal TrendId As Integer)

        DbCmd.CommandText = "SELECT trend_desc,mpt_tag_id,max_dev,trend_type,mpt_tag_id_setp,eng_ratio,eng_units" & _
                                    " FROM trenddef WHERE id=" & TrendId.ToString

        DbReader1 = DbCmd.ExecuteReader()
        If DbReader1.Read() Then
            Me.Id = TrendId
            Me.Description = DbReader1.GetString(0)
            Me.mpt_tag_id = DbReader1.GetInt32(1)
            Me.MaxDev = DbReader1.GetDouble(2)
            Me.Type = DbReader1.GetInt32(3)
            Me.mpt_tag_id_setp = DbReader1.GetInt32(4)
            Me.eng_ratio = DbReader1.GetDouble(5)
            Me.eng_units = DbReader1.GetString(6)
        End If
        DbReader1.Close()

        ' This early fixed date marks that Actual has not changed since construction.
        Me.LastValueChange = #1/1/1980#

    End Sub

    Public Property Setpoint() As Double
        Get
            Return Me.mSetpoint
        End Get
        Set(ByVal value As Double)
            mSetpoint = value

        End Set
    End Property

    Public Property Actual() As Double
        Get
            Return Me.mActual
        End Get
        Set(ByVal value As Double)
            ' Only a different value updates LastValueChange, so writing the same value again
            ' leaves the timestamp unchanged.
            If Me.mActual <> value Then
                Me.mActual = value
                Me.LastValueChange = Now
            End If
        End Set
    End Property


End Class
