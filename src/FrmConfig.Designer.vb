<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmConfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.bt_sair = New System.Windows.Forms.Button()
        Me.Bt_Conf = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Tb_Host = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Tb_Remote_CENF = New System.Windows.Forms.TextBox()
        Me.Tb_Protocol = New System.Windows.Forms.TextBox()
        Me.Tb_Porta = New System.Windows.Forms.TextBox()
        Me.Tb_User = New System.Windows.Forms.TextBox()
        Me.Tb_Pass = New System.Windows.Forms.TextBox()
        Me.Tb_Remote_ENF = New System.Windows.Forms.TextBox()
        Me.Tb_Local_ENF = New System.Windows.Forms.TextBox()
        Me.Tb_Local_CENF = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'bt_sair
        '
        Me.bt_sair.CausesValidation = False
        Me.bt_sair.Location = New System.Drawing.Point(600, 353)
        Me.bt_sair.Name = "bt_sair"
        Me.bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.bt_sair.TabIndex = 907
        Me.bt_sair.Text = "&Sair"
        Me.bt_sair.UseVisualStyleBackColor = True
        '
        'Bt_Conf
        '
        Me.Bt_Conf.Location = New System.Drawing.Point(23, 353)
        Me.Bt_Conf.Name = "Bt_Conf"
        Me.Bt_Conf.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Conf.TabIndex = 900
        Me.Bt_Conf.Text = "&Confirmar"
        Me.Bt_Conf.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(20, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 20)
        Me.Label1.TabIndex = 783
        Me.Label1.Text = "Host"
        '
        'Tb_Host
        '
        Me.Tb_Host.Location = New System.Drawing.Point(115, 35)
        Me.Tb_Host.MaxLength = 0
        Me.Tb_Host.Name = "Tb_Host"
        Me.Tb_Host.Size = New System.Drawing.Size(560, 20)
        Me.Tb_Host.TabIndex = 782
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(20, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 20)
        Me.Label2.TabIndex = 788
        Me.Label2.Text = "Protocolo"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(20, 100)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 20)
        Me.Label3.TabIndex = 789
        Me.Label3.Text = "Porta"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(20, 135)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(69, 20)
        Me.Label4.TabIndex = 790
        Me.Label4.Text = "User"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(20, 170)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(69, 20)
        Me.Label5.TabIndex = 791
        Me.Label5.Text = "Password"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(20, 240)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 20)
        Me.Label6.TabIndex = 792
        Me.Label6.Text = "RemoteDir CENF"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(20, 205)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 20)
        Me.Label7.TabIndex = 793
        Me.Label7.Text = "RemoteDir ENF"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(20, 275)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 20)
        Me.Label8.TabIndex = 794
        Me.Label8.Text = "LocalDir ENF"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(20, 310)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 20)
        Me.Label9.TabIndex = 795
        Me.Label9.Text = "LocalDir CENF"
        '
        'Tb_Remote_CENF
        '
        Me.Tb_Remote_CENF.Location = New System.Drawing.Point(115, 240)
        Me.Tb_Remote_CENF.MaxLength = 0
        Me.Tb_Remote_CENF.Name = "Tb_Remote_CENF"
        Me.Tb_Remote_CENF.Size = New System.Drawing.Size(560, 20)
        Me.Tb_Remote_CENF.TabIndex = 803
        '
        'Tb_Protocol
        '
        Me.Tb_Protocol.Location = New System.Drawing.Point(115, 65)
        Me.Tb_Protocol.MaxLength = 10
        Me.Tb_Protocol.Name = "Tb_Protocol"
        Me.Tb_Protocol.Size = New System.Drawing.Size(421, 20)
        Me.Tb_Protocol.TabIndex = 797
        '
        'Tb_Porta
        '
        Me.Tb_Porta.Location = New System.Drawing.Point(115, 100)
        Me.Tb_Porta.MaxLength = 50
        Me.Tb_Porta.Name = "Tb_Porta"
        Me.Tb_Porta.Size = New System.Drawing.Size(421, 20)
        Me.Tb_Porta.TabIndex = 798
        '
        'Tb_User
        '
        Me.Tb_User.Location = New System.Drawing.Point(115, 135)
        Me.Tb_User.MaxLength = 0
        Me.Tb_User.Name = "Tb_User"
        Me.Tb_User.Size = New System.Drawing.Size(560, 20)
        Me.Tb_User.TabIndex = 799
        '
        'Tb_Pass
        '
        Me.Tb_Pass.Location = New System.Drawing.Point(115, 170)
        Me.Tb_Pass.MaxLength = 0
        Me.Tb_Pass.Name = "Tb_Pass"
        Me.Tb_Pass.Size = New System.Drawing.Size(560, 20)
        Me.Tb_Pass.TabIndex = 800
        '
        'Tb_Remote_ENF
        '
        Me.Tb_Remote_ENF.Location = New System.Drawing.Point(115, 205)
        Me.Tb_Remote_ENF.MaxLength = 0
        Me.Tb_Remote_ENF.Name = "Tb_Remote_ENF"
        Me.Tb_Remote_ENF.Size = New System.Drawing.Size(560, 20)
        Me.Tb_Remote_ENF.TabIndex = 801
        '
        'Tb_Local_ENF
        '
        Me.Tb_Local_ENF.Location = New System.Drawing.Point(115, 275)
        Me.Tb_Local_ENF.MaxLength = 0
        Me.Tb_Local_ENF.Name = "Tb_Local_ENF"
        Me.Tb_Local_ENF.Size = New System.Drawing.Size(560, 20)
        Me.Tb_Local_ENF.TabIndex = 805
        '
        'Tb_Local_CENF
        '
        Me.Tb_Local_CENF.Location = New System.Drawing.Point(115, 310)
        Me.Tb_Local_CENF.MaxLength = 0
        Me.Tb_Local_CENF.Name = "Tb_Local_CENF"
        Me.Tb_Local_CENF.Size = New System.Drawing.Size(560, 20)
        Me.Tb_Local_CENF.TabIndex = 807
        '
        'FrmConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(693, 385)
        Me.Controls.Add(Me.Tb_Local_CENF)
        Me.Controls.Add(Me.Tb_Local_ENF)
        Me.Controls.Add(Me.Tb_Remote_ENF)
        Me.Controls.Add(Me.Tb_Pass)
        Me.Controls.Add(Me.Tb_User)
        Me.Controls.Add(Me.Tb_Porta)
        Me.Controls.Add(Me.Tb_Protocol)
        Me.Controls.Add(Me.Tb_Remote_CENF)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.bt_sair)
        Me.Controls.Add(Me.Bt_Conf)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Tb_Host)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmConfig"
        Me.Text = "Configuração FTP"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bt_sair As System.Windows.Forms.Button
    Friend WithEvents Bt_Conf As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Tb_Host As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Tb_Remote_CENF As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Protocol As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Porta As System.Windows.Forms.TextBox
    Friend WithEvents Tb_User As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Pass As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Remote_ENF As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Local_ENF As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Local_CENF As TextBox
End Class
