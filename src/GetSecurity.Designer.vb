Partial Class GetSecurity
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
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Ok As System.Windows.Forms.Button
    Friend WithEvents TxtSecurityCode As System.Windows.Forms.TextBox
    Private WithEvents TxtKey As System.Windows.Forms.TextBox
    Friend WithEvents BtnDemo As System.Windows.Forms.Button
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents Tp As System.Windows.Forms.ToolTip
    Friend WithEvents Annuler As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GetSecurity))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TxtSecurityCode = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxtKey = New System.Windows.Forms.TextBox()
        Me.Ok = New System.Windows.Forms.Button()
        Me.Annuler = New System.Windows.Forms.Button()
        Me.BtnDemo = New System.Windows.Forms.Button()
        Me.Tp = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Info
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(306, 24)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Votre poste n'a pas de clé de licence"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(0, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(306, 64)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Vous pouvez obtenir une clé de licence en contactant Logiciels Exemple au 01.23." & _
            "45.67.89, ou envoyez l'identifiant ainsi que le code par courriel à l'adresse : l" & _
            "icence@editeur.example"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 23)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Code Personnel"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtSecurityCode
        '
        Me.TxtSecurityCode.Location = New System.Drawing.Point(112, 96)
        Me.TxtSecurityCode.Name = "TxtSecurityCode"
        Me.TxtSecurityCode.ReadOnly = True
        Me.TxtSecurityCode.Size = New System.Drawing.Size(184, 20)
        Me.TxtSecurityCode.TabIndex = 4
        Me.TxtSecurityCode.TabStop = False
        Me.TxtSecurityCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 23)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Clé de licence"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtKey
        '
        Me.TxtKey.Location = New System.Drawing.Point(112, 128)
        Me.TxtKey.Name = "TxtKey"
        Me.TxtKey.Size = New System.Drawing.Size(184, 20)
        Me.TxtKey.TabIndex = 6
        Me.TxtKey.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Ok
        '
        Me.Ok.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ok.BackColor = System.Drawing.Color.Transparent
        Me.Ok.CausesValidation = False
        Me.Ok.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Ok.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Ok.Enabled = False
        Me.Ok.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Ok.ForeColor = System.Drawing.Color.Black
        Me.Ok.Image = CType(resources.GetObject("Ok.Image"), System.Drawing.Image)
        Me.Ok.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Ok.Location = New System.Drawing.Point(112, 158)
        Me.Ok.Name = "Ok"
        Me.Ok.Size = New System.Drawing.Size(104, 24)
        Me.Ok.TabIndex = 17
        Me.Ok.TabStop = False
        Me.Ok.Text = "Valider la Clé"
        Me.Ok.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Ok.UseVisualStyleBackColor = False
        '
        'Annuler
        '
        Me.Annuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Annuler.BackColor = System.Drawing.Color.Transparent
        Me.Annuler.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Annuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Annuler.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Annuler.ForeColor = System.Drawing.Color.Black
        Me.Annuler.Image = CType(resources.GetObject("Annuler.Image"), System.Drawing.Image)
        Me.Annuler.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Annuler.Location = New System.Drawing.Point(224, 158)
        Me.Annuler.Name = "Annuler"
        Me.Annuler.Size = New System.Drawing.Size(72, 24)
        Me.Annuler.TabIndex = 18
        Me.Annuler.TabStop = False
        Me.Annuler.Text = "Annuler"
        Me.Annuler.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Annuler.UseVisualStyleBackColor = False
        '
        'BtnDemo
        '
        Me.BtnDemo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDemo.BackColor = System.Drawing.Color.Transparent
        Me.BtnDemo.CausesValidation = False
        Me.BtnDemo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BtnDemo.DialogResult = System.Windows.Forms.DialogResult.Retry
        Me.BtnDemo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnDemo.ForeColor = System.Drawing.Color.Black
        Me.BtnDemo.Image = CType(resources.GetObject("BtnDemo.Image"), System.Drawing.Image)
        Me.BtnDemo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnDemo.Location = New System.Drawing.Point(3, 158)
        Me.BtnDemo.Name = "BtnDemo"
        Me.BtnDemo.Size = New System.Drawing.Size(101, 24)
        Me.BtnDemo.TabIndex = 19
        Me.BtnDemo.TabStop = False
        Me.BtnDemo.Text = "Version Démo"
        Me.BtnDemo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Tp.SetToolTip(Me.BtnDemo, "Version de démonstration valable 60 jours.")
        Me.BtnDemo.UseVisualStyleBackColor = False
        '
        'GetSecurity
        '
        Me.AcceptButton = Me.Ok
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Khaki
        Me.CancelButton = Me.Annuler
        Me.ClientSize = New System.Drawing.Size(306, 194)
        Me.Controls.Add(Me.BtnDemo)
        Me.Controls.Add(Me.Annuler)
        Me.Controls.Add(Me.Ok)
        Me.Controls.Add(Me.TxtKey)
        Me.Controls.Add(Me.TxtSecurityCode)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "GetSecurity"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Polymorphe 2.0 - Enregistrement Licence"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
