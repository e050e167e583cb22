<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmFornecedores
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Bt_Atual = New System.Windows.Forms.Button()
        Me.Bt_Lista_For_Fim = New System.Windows.Forms.Button()
        Me.Tb_For_Fim = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Bt_Lista_For_Ini = New System.Windows.Forms.Button()
        Me.Tb_For_Ini = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.bt_cancelar = New System.Windows.Forms.Button()
        Me.bt_sair = New System.Windows.Forms.Button()
        Me.Bt_Conf = New System.Windows.Forms.Button()
        Me.Grid = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl()
        Me.bt_Marcar = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Bt_Atual)
        Me.GroupBox1.Controls.Add(Me.Bt_Lista_For_Fim)
        Me.GroupBox1.Controls.Add(Me.Tb_For_Fim)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Bt_Lista_For_Ini)
        Me.GroupBox1.Controls.Add(Me.Tb_For_Ini)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(667, 95)
        Me.GroupBox1.TabIndex = 782
        Me.GroupBox1.TabStop = False
        '
        'Bt_Atual
        '
        Me.Bt_Atual.Location = New System.Drawing.Point(582, 12)
        Me.Bt_Atual.Name = "Bt_Atual"
        Me.Bt_Atual.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Atual.TabIndex = 788
        Me.Bt_Atual.Text = "&Atualizar"
        Me.Bt_Atual.UseVisualStyleBackColor = True
        '
        'Bt_Lista_For_Fim
        '
        Me.Bt_Lista_For_Fim.CausesValidation = False
        Me.Bt_Lista_For_Fim.Location = New System.Drawing.Point(200, 57)
        Me.Bt_Lista_For_Fim.Name = "Bt_Lista_For_Fim"
        Me.Bt_Lista_For_Fim.Size = New System.Drawing.Size(21, 21)
        Me.Bt_Lista_For_Fim.TabIndex = 787
        Me.Bt_Lista_For_Fim.TabStop = False
        Me.Bt_Lista_For_Fim.Text = "..."
        Me.Bt_Lista_For_Fim.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Lista_For_Fim.UseVisualStyleBackColor = True
        '
        'Tb_For_Fim
        '
        Me.Tb_For_Fim.Location = New System.Drawing.Point(82, 58)
        Me.Tb_For_Fim.MaxLength = 15
        Me.Tb_For_Fim.Name = "Tb_For_Fim"
        Me.Tb_For_Fim.Size = New System.Drawing.Size(116, 20)
        Me.Tb_For_Fim.TabIndex = 786
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(7, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 20)
        Me.Label2.TabIndex = 785
        Me.Label2.Text = "Forn.  Final"
        '
        'Bt_Lista_For_Ini
        '
        Me.Bt_Lista_For_Ini.CausesValidation = False
        Me.Bt_Lista_For_Ini.Location = New System.Drawing.Point(200, 22)
        Me.Bt_Lista_For_Ini.Name = "Bt_Lista_For_Ini"
        Me.Bt_Lista_For_Ini.Size = New System.Drawing.Size(21, 21)
        Me.Bt_Lista_For_Ini.TabIndex = 784
        Me.Bt_Lista_For_Ini.TabStop = False
        Me.Bt_Lista_For_Ini.Text = "..."
        Me.Bt_Lista_For_Ini.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Lista_For_Ini.UseVisualStyleBackColor = True
        '
        'Tb_For_Ini
        '
        Me.Tb_For_Ini.Location = New System.Drawing.Point(82, 23)
        Me.Tb_For_Ini.MaxLength = 15
        Me.Tb_For_Ini.Name = "Tb_For_Ini"
        Me.Tb_For_Ini.Size = New System.Drawing.Size(116, 20)
        Me.Tb_For_Ini.TabIndex = 782
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(7, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 20)
        Me.Label1.TabIndex = 783
        Me.Label1.Text = "Forn.  Inicial"
        '
        'bt_cancelar
        '
        Me.bt_cancelar.Location = New System.Drawing.Point(87, 575)
        Me.bt_cancelar.Name = "bt_cancelar"
        Me.bt_cancelar.Size = New System.Drawing.Size(75, 23)
        Me.bt_cancelar.TabIndex = 784
        Me.bt_cancelar.Text = "Ca&ncelar"
        Me.bt_cancelar.UseVisualStyleBackColor = True
        '
        'bt_sair
        '
        Me.bt_sair.CausesValidation = False
        Me.bt_sair.Location = New System.Drawing.Point(597, 575)
        Me.bt_sair.Name = "bt_sair"
        Me.bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.bt_sair.TabIndex = 785
        Me.bt_sair.Text = "&Sair"
        Me.bt_sair.UseVisualStyleBackColor = True
        '
        'Bt_Conf
        '
        Me.Bt_Conf.Location = New System.Drawing.Point(5, 575)
        Me.Bt_Conf.Name = "Bt_Conf"
        Me.Bt_Conf.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Conf.TabIndex = 783
        Me.Bt_Conf.Text = "&Confirmar"
        Me.Bt_Conf.UseVisualStyleBackColor = True
        '
        'Grid
        '
        Me.Grid.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.Grid.BackColor = System.Drawing.SystemColors.Control
        Me.Grid.Location = New System.Drawing.Point(5, 106)
        Me.Grid.Name = "Grid"
        Me.Grid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus
        Me.Grid.Size = New System.Drawing.Size(667, 455)
        Me.Grid.TabIndex = 811
        Me.Grid.Text = "GridGroupingControl1"
        Me.Grid.TopLevelGroupOptions.ShowAddNewRecordBeforeDetails = False
        Me.Grid.UseRightToLeftCompatibleTextBox = True
        Me.Grid.VersionInfo = "16.4460.0.42"
        Me.Grid.Visible = False
        '
        'bt_Marcar
        '
        Me.bt_Marcar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Marcar.Location = New System.Drawing.Point(587, 52)
        Me.bt_Marcar.Name = "bt_Marcar"
        Me.bt_Marcar.Size = New System.Drawing.Size(75, 40)
        Me.bt_Marcar.TabIndex = 893
        Me.bt_Marcar.Text = "&Marcar"
        Me.bt_Marcar.UseVisualStyleBackColor = True
        '
        'FrmFornecedores
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(683, 610)
        Me.Controls.Add(Me.bt_Marcar)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.bt_cancelar)
        Me.Controls.Add(Me.bt_sair)
        Me.Controls.Add(Me.Bt_Conf)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFornecedores"
        Me.Text = "Configurações de Fornecedor"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As Windows.Forms.GroupBox
    Friend WithEvents Bt_Lista_For_Fim As Windows.Forms.Button
    Friend WithEvents Tb_For_Fim As Windows.Forms.TextBox
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents Bt_Lista_For_Ini As Windows.Forms.Button
    Friend WithEvents Tb_For_Ini As Windows.Forms.TextBox
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents bt_cancelar As Windows.Forms.Button
    Friend WithEvents bt_sair As Windows.Forms.Button
    Friend WithEvents Bt_Conf As Windows.Forms.Button
    Friend WithEvents Grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
    Friend WithEvents Bt_Atual As Windows.Forms.Button
    Friend WithEvents bt_Marcar As Windows.Forms.Button
End Class
