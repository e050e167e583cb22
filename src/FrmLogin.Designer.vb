<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmLogin
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lb_Utilizador = New System.Windows.Forms.Label()
        Me.Tb_Utilizador = New System.Windows.Forms.TextBox()
        Me.lb_Password = New System.Windows.Forms.Label()
        Me.Tb_Password = New System.Windows.Forms.TextBox()
        Me.Bt_Ok = New System.Windows.Forms.Button()
        Me.Bt_Cancelar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lb_Utilizador
        '
        Me.lb_Utilizador.Location = New System.Drawing.Point(12, 15)
        Me.lb_Utilizador.Name = "lb_Utilizador"
        Me.lb_Utilizador.Size = New System.Drawing.Size(80, 20)
        Me.lb_Utilizador.TabIndex = 0
        Me.lb_Utilizador.Text = "Utilizador"
        '
        'Tb_Utilizador
        '
        Me.Tb_Utilizador.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.Tb_Utilizador.Location = New System.Drawing.Point(98, 12)
        Me.Tb_Utilizador.MaxLength = 9
        Me.Tb_Utilizador.Name = "Tb_Utilizador"
        Me.Tb_Utilizador.Size = New System.Drawing.Size(150, 20)
        Me.Tb_Utilizador.TabIndex = 1
        '
        'lb_Password
        '
        Me.lb_Password.Location = New System.Drawing.Point(12, 45)
        Me.lb_Password.Name = "lb_Password"
        Me.lb_Password.Size = New System.Drawing.Size(80, 20)
        Me.lb_Password.TabIndex = 2
        Me.lb_Password.Text = "Password"
        '
        'Tb_Password
        '
        Me.Tb_Password.Location = New System.Drawing.Point(98, 42)
        Me.Tb_Password.MaxLength = 8
        Me.Tb_Password.Name = "Tb_Password"
        Me.Tb_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Tb_Password.Size = New System.Drawing.Size(150, 20)
        Me.Tb_Password.TabIndex = 3
        '
        'Bt_Ok
        '
        Me.Bt_Ok.Location = New System.Drawing.Point(92, 78)
        Me.Bt_Ok.Name = "Bt_Ok"
        Me.Bt_Ok.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Ok.TabIndex = 4
        Me.Bt_Ok.Text = "&Entrar"
        Me.Bt_Ok.UseVisualStyleBackColor = True
        '
        'Bt_Cancelar
        '
        Me.Bt_Cancelar.CausesValidation = False
        Me.Bt_Cancelar.Location = New System.Drawing.Point(173, 78)
        Me.Bt_Cancelar.Name = "Bt_Cancelar"
        Me.Bt_Cancelar.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Cancelar.TabIndex = 5
        Me.Bt_Cancelar.Text = "Ca&ncelar"
        Me.Bt_Cancelar.UseVisualStyleBackColor = True
        '
        'FrmLogin
        '
        Me.AcceptButton = Me.Bt_Ok
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Bt_Cancelar
        Me.ClientSize = New System.Drawing.Size(262, 115)
        Me.Controls.Add(Me.lb_Utilizador)
        Me.Controls.Add(Me.Tb_Utilizador)
        Me.Controls.Add(Me.lb_Password)
        Me.Controls.Add(Me.Tb_Password)
        Me.Controls.Add(Me.Bt_Ok)
        Me.Controls.Add(Me.Bt_Cancelar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EDI Fornecedores - Login"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lb_Utilizador As Windows.Forms.Label
    Friend WithEvents Tb_Utilizador As Windows.Forms.TextBox
    Friend WithEvents lb_Password As Windows.Forms.Label
    Friend WithEvents Tb_Password As Windows.Forms.TextBox
    Friend WithEvents Bt_Ok As Windows.Forms.Button
    Friend WithEvents Bt_Cancelar As Windows.Forms.Button
End Class
