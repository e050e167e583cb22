<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmConsultar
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Bt_Atual = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.dtp_UltData = New System.Windows.Forms.DateTimePicker()
        Me.dtp_PrData = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Bt_Lista_For_Fim = New System.Windows.Forms.Button()
        Me.Tb_For_Fim = New System.Windows.Forms.TextBox()
        Me.Bt_Lista_For_Ini = New System.Windows.Forms.Button()
        Me.Tb_For_Ini = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Grid = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl()
        Me.bt_cancelar = New System.Windows.Forms.Button()
        Me.bt_sair = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Bt_Atual)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.dtp_UltData)
        Me.GroupBox1.Controls.Add(Me.dtp_PrData)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Bt_Lista_For_Fim)
        Me.GroupBox1.Controls.Add(Me.Tb_For_Fim)
        Me.GroupBox1.Controls.Add(Me.Bt_Lista_For_Ini)
        Me.GroupBox1.Controls.Add(Me.Tb_For_Ini)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(911, 111)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'Bt_Atual
        '
        Me.Bt_Atual.Location = New System.Drawing.Point(827, 24)
        Me.Bt_Atual.Name = "Bt_Atual"
        Me.Bt_Atual.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Atual.TabIndex = 878
        Me.Bt_Atual.Text = "&Pesquisar"
        Me.Bt_Atual.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(246, 67)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(23, 20)
        Me.Label4.TabIndex = 877
        Me.Label4.Text = "a"
        '
        'dtp_UltData
        '
        Me.dtp_UltData.Checked = False
        Me.dtp_UltData.CustomFormat = "dd-MM-yyyy"
        Me.dtp_UltData.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_UltData.Location = New System.Drawing.Point(279, 67)
        Me.dtp_UltData.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtp_UltData.Name = "dtp_UltData"
        Me.dtp_UltData.Size = New System.Drawing.Size(92, 20)
        Me.dtp_UltData.TabIndex = 874
        '
        'dtp_PrData
        '
        Me.dtp_PrData.Checked = False
        Me.dtp_PrData.CustomFormat = "dd-MM-yyyy"
        Me.dtp_PrData.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_PrData.Location = New System.Drawing.Point(92, 67)
        Me.dtp_PrData.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtp_PrData.Name = "dtp_PrData"
        Me.dtp_PrData.Size = New System.Drawing.Size(92, 20)
        Me.dtp_PrData.TabIndex = 873
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(17, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 20)
        Me.Label3.TabIndex = 791
        Me.Label3.Text = "Datas"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(246, 31)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(23, 20)
        Me.Label2.TabIndex = 790
        Me.Label2.Text = "a"
        '
        'Bt_Lista_For_Fim
        '
        Me.Bt_Lista_For_Fim.CausesValidation = False
        Me.Bt_Lista_For_Fim.Location = New System.Drawing.Point(395, 27)
        Me.Bt_Lista_For_Fim.Name = "Bt_Lista_For_Fim"
        Me.Bt_Lista_For_Fim.Size = New System.Drawing.Size(21, 21)
        Me.Bt_Lista_For_Fim.TabIndex = 789
        Me.Bt_Lista_For_Fim.TabStop = False
        Me.Bt_Lista_For_Fim.Text = "..."
        Me.Bt_Lista_For_Fim.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Lista_For_Fim.UseVisualStyleBackColor = True
        '
        'Tb_For_Fim
        '
        Me.Tb_For_Fim.Location = New System.Drawing.Point(279, 27)
        Me.Tb_For_Fim.MaxLength = 15
        Me.Tb_For_Fim.Name = "Tb_For_Fim"
        Me.Tb_For_Fim.Size = New System.Drawing.Size(116, 20)
        Me.Tb_For_Fim.TabIndex = 788
        '
        'Bt_Lista_For_Ini
        '
        Me.Bt_Lista_For_Ini.CausesValidation = False
        Me.Bt_Lista_For_Ini.Location = New System.Drawing.Point(210, 27)
        Me.Bt_Lista_For_Ini.Name = "Bt_Lista_For_Ini"
        Me.Bt_Lista_For_Ini.Size = New System.Drawing.Size(21, 21)
        Me.Bt_Lista_For_Ini.TabIndex = 787
        Me.Bt_Lista_For_Ini.TabStop = False
        Me.Bt_Lista_For_Ini.Text = "..."
        Me.Bt_Lista_For_Ini.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Lista_For_Ini.UseVisualStyleBackColor = True
        '
        'Tb_For_Ini
        '
        Me.Tb_For_Ini.Location = New System.Drawing.Point(92, 27)
        Me.Tb_For_Ini.MaxLength = 15
        Me.Tb_For_Ini.Name = "Tb_For_Ini"
        Me.Tb_For_Ini.Size = New System.Drawing.Size(116, 20)
        Me.Tb_For_Ini.TabIndex = 785
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(17, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 20)
        Me.Label1.TabIndex = 786
        Me.Label1.Text = "Fornecedores"
        '
        'Grid
        '
        Me.Grid.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.Grid.BackColor = System.Drawing.SystemColors.Control
        Me.Grid.Location = New System.Drawing.Point(5, 125)
        Me.Grid.Name = "Grid"
        Me.Grid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GridSkinStyle
        Me.Grid.Size = New System.Drawing.Size(911, 435)
        Me.Grid.TabIndex = 813
        Me.Grid.Text = "GridGroupingControl1"
        Me.Grid.TopLevelGroupOptions.ShowAddNewRecordBeforeDetails = False
        Me.Grid.UseRightToLeftCompatibleTextBox = True
        Me.Grid.VersionInfo = "16.4460.0.42"
        Me.Grid.Visible = False
        '
        'bt_cancelar
        '
        Me.bt_cancelar.Location = New System.Drawing.Point(5, 572)
        Me.bt_cancelar.Name = "bt_cancelar"
        Me.bt_cancelar.Size = New System.Drawing.Size(75, 23)
        Me.bt_cancelar.TabIndex = 815
        Me.bt_cancelar.Text = "Ca&ncelar"
        Me.bt_cancelar.UseVisualStyleBackColor = True
        '
        'bt_sair
        '
        Me.bt_sair.CausesValidation = False
        Me.bt_sair.Location = New System.Drawing.Point(840, 572)
        Me.bt_sair.Name = "bt_sair"
        Me.bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.bt_sair.TabIndex = 816
        Me.bt_sair.Text = "&Sair"
        Me.bt_sair.UseVisualStyleBackColor = True
        '
        'FrmConsultar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(919, 601)
        Me.Controls.Add(Me.bt_cancelar)
        Me.Controls.Add(Me.bt_sair)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmConsultar"
        Me.Text = "Consultar Confirmação Encomenda"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Bt_Atual As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents dtp_UltData As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtp_PrData As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Bt_Lista_For_Fim As System.Windows.Forms.Button
    Friend WithEvents Tb_For_Fim As System.Windows.Forms.TextBox
    Friend WithEvents Bt_Lista_For_Ini As System.Windows.Forms.Button
    Friend WithEvents Tb_For_Ini As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
    Friend WithEvents bt_cancelar As System.Windows.Forms.Button
    Friend WithEvents bt_sair As System.Windows.Forms.Button
End Class
