Partial Class SQLConnect
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TxtServer As System.Windows.Forms.TextBox
    Friend WithEvents TxtDataBase As System.Windows.Forms.TextBox
    Friend WithEvents TxtUser As System.Windows.Forms.TextBox
    Friend WithEvents TxtPassword As System.Windows.Forms.TextBox
    Friend WithEvents ChkIntegrated As System.Windows.Forms.CheckBox
    Friend WithEvents ChkAutoLoad As System.Windows.Forms.CheckBox
    Friend WithEvents ChkDisconnected As System.Windows.Forms.CheckBox
    Friend WithEvents ChkLowDebit As System.Windows.Forms.CheckBox
    Friend WithEvents ChkTactile As System.Windows.Forms.CheckBox
    Friend WithEvents ChkDemo As System.Windows.Forms.CheckBox
    Friend WithEvents Ok As System.Windows.Forms.Button
    Friend WithEvents Annuler As System.Windows.Forms.Button
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TxtServer = New System.Windows.Forms.TextBox()
        Me.TxtDataBase = New System.Windows.Forms.TextBox()
        Me.TxtUser = New System.Windows.Forms.TextBox()
        Me.TxtPassword = New System.Windows.Forms.TextBox()
        Me.ChkIntegrated = New System.Windows.Forms.CheckBox()
        Me.ChkAutoLoad = New System.Windows.Forms.CheckBox()
        Me.ChkDisconnected = New System.Windows.Forms.CheckBox()
        Me.ChkLowDebit = New System.Windows.Forms.CheckBox()
        Me.ChkTactile = New System.Windows.Forms.CheckBox()
        Me.ChkDemo = New System.Windows.Forms.CheckBox()
        Me.Ok = New System.Windows.Forms.Button()
        Me.Annuler = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Serveur"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtServer
        '
        Me.TxtServer.Location = New System.Drawing.Point(120, 16)
        Me.TxtServer.Name = "TxtServer"
        Me.TxtServer.Size = New System.Drawing.Size(176, 20)
        Me.TxtServer.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Base de données"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtDataBase
        '
        Me.TxtDataBase.Location = New System.Drawing.Point(120, 44)
        Me.TxtDataBase.Name = "TxtDataBase"
        Me.TxtDataBase.Size = New System.Drawing.Size(176, 20)
        Me.TxtDataBase.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 20)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Utilisateur"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtUser
        '
        Me.TxtUser.Location = New System.Drawing.Point(120, 72)
        Me.TxtUser.Name = "TxtUser"
        Me.TxtUser.Size = New System.Drawing.Size(176, 20)
        Me.TxtUser.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 100)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 20)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Mot de passe"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtPassword
        '
        Me.TxtPassword.Location = New System.Drawing.Point(120, 100)
        Me.TxtPassword.Name = "TxtPassword"
        Me.TxtPassword.Size = New System.Drawing.Size(176, 20)
        Me.TxtPassword.TabIndex = 7
        Me.TxtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        '
        'ChkIntegrated
        '
        Me.ChkIntegrated.Location = New System.Drawing.Point(8, 128)
        Me.ChkIntegrated.Name = "ChkIntegrated"
        Me.ChkIntegrated.Size = New System.Drawing.Size(140, 20)
        Me.ChkIntegrated.TabIndex = 8
        Me.ChkIntegrated.Text = "Sécurité intégrée"
        '
        'ChkAutoLoad
        '
        Me.ChkAutoLoad.Location = New System.Drawing.Point(150, 128)
        Me.ChkAutoLoad.Name = "ChkAutoLoad"
        Me.ChkAutoLoad.Size = New System.Drawing.Size(140, 20)
        Me.ChkAutoLoad.TabIndex = 9
        Me.ChkAutoLoad.Text = "Connexion automatique"
        '
        'ChkDisconnected
        '
        Me.ChkDisconnected.Location = New System.Drawing.Point(8, 152)
        Me.ChkDisconnected.Name = "ChkDisconnected"
        Me.ChkDisconnected.Size = New System.Drawing.Size(140, 20)
        Me.ChkDisconnected.TabIndex = 10
        Me.ChkDisconnected.Text = "Déconnecté"
        '
        'ChkLowDebit
        '
        Me.ChkLowDebit.Location = New System.Drawing.Point(150, 152)
        Me.ChkLowDebit.Name = "ChkLowDebit"
        Me.ChkLowDebit.Size = New System.Drawing.Size(140, 20)
        Me.ChkLowDebit.TabIndex = 11
        Me.ChkLowDebit.Text = "Bas débit"
        '
        'ChkTactile
        '
        Me.ChkTactile.Location = New System.Drawing.Point(8, 176)
        Me.ChkTactile.Name = "ChkTactile"
        Me.ChkTactile.Size = New System.Drawing.Size(140, 20)
        Me.ChkTactile.TabIndex = 12
        Me.ChkTactile.Text = "Tactile"
        '
        'ChkDemo
        '
        Me.ChkDemo.Location = New System.Drawing.Point(150, 176)
        Me.ChkDemo.Name = "ChkDemo"
        Me.ChkDemo.Size = New System.Drawing.Size(140, 20)
        Me.ChkDemo.TabIndex = 13
        Me.ChkDemo.Text = "Démo"
        '
        'Ok
        '
        Me.Ok.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Ok.Location = New System.Drawing.Point(144, 208)
        Me.Ok.Name = "Ok"
        Me.Ok.Size = New System.Drawing.Size(72, 24)
        Me.Ok.TabIndex = 14
        Me.Ok.Text = "Ok"
        '
        'Annuler
        '
        Me.Annuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Annuler.Location = New System.Drawing.Point(224, 208)
        Me.Annuler.Name = "Annuler"
        Me.Annuler.Size = New System.Drawing.Size(72, 24)
        Me.Annuler.TabIndex = 15
        Me.Annuler.Text = "Annuler"
        '
        'SQLConnect
        '
        Me.AcceptButton = Me.Ok
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.Annuler
        Me.ClientSize = New System.Drawing.Size(306, 242)
        Me.Controls.Add(Me.Annuler)
        Me.Controls.Add(Me.Ok)
        Me.Controls.Add(Me.ChkDemo)
        Me.Controls.Add(Me.ChkTactile)
        Me.Controls.Add(Me.ChkLowDebit)
        Me.Controls.Add(Me.ChkDisconnected)
        Me.Controls.Add(Me.ChkAutoLoad)
        Me.Controls.Add(Me.ChkIntegrated)
        Me.Controls.Add(Me.TxtPassword)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TxtUser)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TxtDataBase)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtServer)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "SQLConnect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Polymorphe 2.0 - Connexion"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
