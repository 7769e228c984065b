''' <summary>
''' Dialog that shows a computed identifier and enables its Ok button only while the typed key, read
''' as a number, equals the expected key passed in.
''' </summary>
Friend Class GetSecurity
    Private _CalcKey As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend Sub New(ByVal Id As String, ByVal CalcKey As Integer)
        InitializeComponent()
        TxtSecurityCode.Text = Id
        _CalcKey = CalcKey
    End Sub

    Private Sub TxtKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtKey.TextChanged
        Try
            Ok.Enabled = CDbl(TxtKey.Text) = _CalcKey
        Catch
            Ok.Enabled = False
        End Try
    End Sub

End Class
