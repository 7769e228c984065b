''' <summary>
''' Exposes the text typed into Mt as a read-only password.
''' </summary>
Public Class Pwd_Form

    Public ReadOnly Property Pwd() As String
        Get
            Return Mt.Text
        End Get
    End Property
End Class
