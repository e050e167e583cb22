<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDatasEntrega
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
        Me.Bt_Lista_Art_Fin = New System.Windows.Forms.Button()
        Me.Bt_Lista_Art_Ini = New System.Windows.Forms.Button()
        Me.Tb_Art_Fin = New System.Windows.Forms.TextBox()
        Me.Tb_Art_Ini = New System.Windows.Forms.TextBox()
        Me.Bt_Atual = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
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
        Me.GroupBox1.Controls.Add(Me.Bt_Lista_Art_Fin)
        Me.GroupBox1.Controls.Add(Me.Bt_Lista_Art_Ini)
        Me.GroupBox1.Controls.Add(Me.Tb_Art_Fin)
        Me.GroupBox1.Controls.Add(Me.Tb_Art_Ini)
        Me.GroupBox1.Controls.Add(Me.Bt_Atual)
        Me.GroupBox1.Controls.Add(Me.Label4)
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
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'Bt_Lista_Art_Fin
        '
        Me.Bt_Lista_Art_Fin.CausesValidation = False
        Me.Bt_Lista_Art_Fin.Location = New System.Drawing.Point(395, 66)
        Me.Bt_Lista_Art_Fin.Name = "Bt_Lista_Art_Fin"
        Me.Bt_Lista_Art_Fin.Size = New System.Drawing.Size(21, 21)
        Me.Bt_Lista_Art_Fin.TabIndex = 882
        Me.Bt_Lista_Art_Fin.TabStop = False
        Me.Bt_Lista_Art_Fin.Text = "..."
        Me.Bt_Lista_Art_Fin.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Lista_Art_Fin.UseVisualStyleBackColor = True
        '
        'Bt_Lista_Art_Ini
        '
        Me.Bt_Lista_Art_Ini.CausesValidation = False
        Me.Bt_Lista_Art_Ini.Location = New System.Drawing.Point(210, 66)
        Me.Bt_Lista_Art_Ini.Name = "Bt_Lista_Art_Ini"
        Me.Bt_Lista_Art_Ini.Size = New System.Drawing.Size(21, 21)
        Me.Bt_Lista_Art_Ini.TabIndex = 881
        Me.Bt_Lista_Art_Ini.TabStop = False
        Me.Bt_Lista_Art_Ini.Text = "..."
        Me.Bt_Lista_Art_Ini.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Lista_Art_Ini.UseVisualStyleBackColor = True
        '
        'Tb_Art_Fin
        '
        Me.Tb_Art_Fin.Location = New System.Drawing.Point(279, 67)
        Me.Tb_Art_Fin.MaxLength = 15
        Me.Tb_Art_Fin.Name = "Tb_Art_Fin"
        Me.Tb_Art_Fin.Size = New System.Drawing.Size(116, 20)
        Me.Tb_Art_Fin.TabIndex = 880
        '
        'Tb_Art_Ini
        '
        Me.Tb_Art_Ini.Location = New System.Drawing.Point(92, 67)
        Me.Tb_Art_Ini.MaxLength = 15
        Me.Tb_Art_Ini.Name = "Tb_Art_Ini"
        Me.Tb_Art_Ini.Size = New System.Drawing.Size(116, 20)
        Me.Tb_Art_Ini.TabIndex = 879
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
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(17, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 20)
        Me.Label3.TabIndex = 791
        Me.Label3.Text = "Artigos"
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
        Me.Grid.Location = New System.Drawing.Point(5, 126)
        Me.Grid.Name = "Grid"
        Me.Grid.ShowCurrentCellBorderBehavior = CType(4, Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder)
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
        Me.bt_cancelar.Location = New System.Drawing.Point(4, 572)
        Me.bt_cancelar.Name = "bt_cancelar"
        Me.bt_cancelar.Size = New System.Drawing.Size(75, 23)
        Me.bt_cancelar.TabIndex = 817
        Me.bt_cancelar.Text = "Ca&ncelar"
        Me.bt_cancelar.UseVisualStyleBackColor = True
        '
        'bt_sair
        '
        Me.bt_sair.CausesValidation = False
        Me.bt_sair.Location = New System.Drawing.Point(839, 572)
        Me.bt_sair.Name = "bt_sair"
        Me.bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.bt_sair.TabIndex = 818
        Me.bt_sair.Text = "&Sair"
        Me.bt_sair.UseVisualStyleBackColor = True
        '
        'FrmDatasEntrega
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
        Me.Name = "FrmDatasEntrega"
        Me.Text = "Consulta Datas Entrega"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Bt_Atual As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Bt_Lista_For_Fim As System.Windows.Forms.Button
    Friend WithEvents Tb_For_Fim As System.Windows.Forms.TextBox
    Friend WithEvents Bt_Lista_For_Ini As System.Windows.Forms.Button
    Friend WithEvents Tb_For_Ini As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
    Friend WithEvents Bt_Lista_Art_Fin As Button
    Friend WithEvents Bt_Lista_Art_Ini As Button
    Friend WithEvents Tb_Art_Fin As TextBox
    Friend WithEvents Tb_Art_Ini As TextBox
    Friend WithEvents bt_cancelar As System.Windows.Forms.Button
    Friend WithEvents bt_sair As System.Windows.Forms.Button
End Class
