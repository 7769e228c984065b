Imports Microsoft.Win32

''' <summary>
''' Connection dialog whose controls mirror values in a registry key. LoadData must run first, since
''' it sets the key that Ok_Click writes back. ConnectionString stays empty until
''' BuildConnectionString has run with both a server and a database.
''' </summary>
Friend Class SQLConnect
    Private _Key As RegistryKey
    Private _ConnectionString As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend Sub LoadData(ByVal Key As RegistryKey)
        _Key = Key
        TxtServer.Text = Key.GetValue("Server", "")
        TxtDataBase.Text = Key.GetValue("DataBase", "")
        TxtUser.Text = Key.GetValue("User", "")
        TxtPassword.Text = Key.GetValue("Password", "")
        ' SetValue stores a Boolean as the text "True" or "False", which this assignment converts
        ' back; a missing value gives False.
        ChkIntegrated.Checked = Key.GetValue("IntegratedSecurity", False)
        ChkDisconnected.Checked = Key.GetValue("Disconnected", False)
        ChkLowDebit.Checked = Key.GetValue("LowDebit", False)
        ChkTactile.Checked = Key.GetValue("Tactile", False)
        ChkDemo.Checked = Key.GetValue("Demo", False)
        ChkAutoLoad.Checked = Key.GetValue("AutoLoad", False)
        ' With AutoLoad the string is built during loading, so ConnectionString can be read
        ' without the user pressing OK.
        If ChkAutoLoad.Checked Then BuildConnectionString()
    End Sub

    Private Sub BuildConnectionString()
        If TxtServer.Text = "" Or TxtDataBase.Text = "" Then
            _ConnectionString = ""
        Else
            ' With integrated security, server S, database D and no user or password, this gives
            ' Integrated Security=SSPI;data source=S;initial catalog=D;user id=. The password part
            ' is left out when the password is empty.
            _ConnectionString = IIf(ChkIntegrated.Checked, "Integrated Security=SSPI;", "") + "data source=" + TxtServer.Text + ";initial catalog=" + TxtDataBase.Text + ";user id=" + TxtUser.Text + IIf(TxtPassword.Text = "", "", ";password=" + TxtPassword.Text)
        End If
    End Sub

    Private Sub Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ok.Click
        BuildConnectionString()
        ' Without a server or a database nothing is saved, and the registry keeps its earlier
        ' values.
        If _ConnectionString = "" Then Exit Sub
        _Key.SetValue("Server", TxtServer.Text)
        _Key.SetValue("DataBase", TxtDataBase.Text)
        _Key.SetValue("User", TxtUser.Text)
        _Key.SetValue("Password", TxtPassword.Text)
        _Key.SetValue("IntegratedSecurity", ChkIntegrated.Checked)
        _Key.SetValue("Disconnected", ChkDisconnected.Checked)
        _Key.SetValue("LowDebit", ChkLowDebit.Checked)
        _Key.SetValue("Tactile", ChkTactile.Checked)
        _Key.SetValue("Demo", ChkDemo.Checked)
        _Key.SetValue("AutoLoad", ChkAutoLoad.Checked)
    End Sub

    Friend ReadOnly Property ConnectionString As String
        Get
            Return _ConnectionString
        End Get
    End Property
    Friend ReadOnly Property AutoLoad As Boolean
        Get
            Return ChkAutoLoad.Checked
        End Get
    End Property
    Friend ReadOnly Property Disconnected As Boolean
        Get
            Return ChkDisconnected.Checked
        End Get
    End Property
    Friend ReadOnly Property LowDebit As Boolean
        Get
            Return ChkLowDebit.Checked
        End Get
    End Property
    Friend ReadOnly Property Tactile As Boolean
        Get
            Return ChkTactile.Checked
        End Get
    End Property
    Friend ReadOnly Property Demo As Boolean
        Get
            Return ChkDemo.Checked
        End Get
    End Property
End Class
