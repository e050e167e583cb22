<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmMain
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
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.Mn_Utilizadores = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_Fornecedores = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_Config = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_Consultar = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_DatasEntrega = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_Sair = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Mn_Utilizadores, Me.Mn_Fornecedores, Me.Mn_Config, Me.Mn_Consultar, Me.Mn_DatasEntrega, Me.Mn_Sair})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(784, 24)
        Me.MenuStrip1.TabIndex = 0
        '
        'Mn_Utilizadores
        '
        Me.Mn_Utilizadores.Name = "Mn_Utilizadores"
        Me.Mn_Utilizadores.Text = "&Utilizadores"
        '
        'Mn_Fornecedores
        '
        Me.Mn_Fornecedores.Name = "Mn_Fornecedores"
        Me.Mn_Fornecedores.Text = "&Fornecedores"
        '
        'Mn_Config
        '
        Me.Mn_Config.Name = "Mn_Config"
        Me.Mn_Config.Text = "&Configuração SFTP"
        '
        'Mn_Consultar
        '
        Me.Mn_Consultar.Name = "Mn_Consultar"
        Me.Mn_Consultar.Text = "&Encomendas"
        '
        'Mn_DatasEntrega
        '
        Me.Mn_DatasEntrega.Name = "Mn_DatasEntrega"
        Me.Mn_DatasEntrega.Text = "&Datas de Entrega"
        '
        'Mn_Sair
        '
        Me.Mn_Sair.Name = "Mn_Sair"
        Me.Mn_Sair.Text = "&Sair"
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 461)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EDI Fornecedores"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As Windows.Forms.MenuStrip
    Friend WithEvents Mn_Utilizadores As Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_Fornecedores As Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_Config As Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_Consultar As Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_DatasEntrega As Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_Sair As Windows.Forms.ToolStripMenuItem
End Class
