Namespace Controls
    ''' <summary>
    ''' A combo box entry that carries a number and shows its text.
    ''' </summary>
    Public Class clsComboBoxItem
        Public ID As Integer
        Private mText As String

        Public Sub New(ByVal ID As Integer, ByVal Text As String)
            Me.ID = ID
            mText = Text
        End Sub

        Public Overrides Function ToString() As String
            Return mText
        End Function
    End Class
End Namespace
