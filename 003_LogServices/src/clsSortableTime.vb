''' <summary>
''' A point in time that sorts as a number: yyyyMMddHHmmssfff, put into SQL as a literal.
''' </summary>
Public Class clsSortableTime
    Private Const FORMAT As String = "yyyyMMddHHmmssfff"
    Private mDT As Date

    ''' <summary>
    ''' A non-empty timestamp string wins over the date.
    ''' </summary>
    Public Sub New(ByVal Time As Date, ByVal TimeStamp As String)
        mDT = Time
        If Not String.IsNullOrEmpty(TimeStamp) Then TS = TimeStamp
    End Sub

    Public Property DT() As Date
        Get
            Return mDT
        End Get
        Set(ByVal value As Date)
            mDT = value
        End Set
    End Property

    Public Property TS() As String
        Get
            Return mDT.ToString(FORMAT, Globalization.CultureInfo.InvariantCulture)
        End Get
        Set(ByVal value As String)
            ' A stamp that is no time (0, as an open session's end) keeps the date.
            If Val(value) = 0 Then Exit Property
            mDT = Date.ParseExact(value.PadRight(FORMAT.Length, "0"c), FORMAT, Globalization.CultureInfo.InvariantCulture)
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return TS
    End Function
End Class
