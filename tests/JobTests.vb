Public Class JobTests
    Implements IClassFixture(Of StandIn)
    Private ReadOnly S As StandIn
    Private ReadOnly Pd As PolyData.PolyData

    Public Sub New(ByVal S As StandIn)
        Me.S = S
        Pd = S.Pd
    End Sub

    <Fact>
    Public Sub Job01_ConnectsFromConnectionString()
        Assert.Equal("127.0.0.1," & S.Port, Pd.Server)
        Assert.Equal("TEST", Pd.DataBase)
        Assert.Equal("dbo", Pd.User)
        Assert.Equal("dbo", Pd.Domain)
        Assert.Equal("secret", Pd.PassWord)
        Assert.False(Pd.WinCnx)
        Assert.False(Pd.ExportDataForbidden)
    End Sub
End Class
