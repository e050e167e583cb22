' A Windows form for setting which suppliers are active. The user enters a supplier code range,
' and Bt_Atual loads that range through oDados into a Syncfusion grouping grid that has a checkbox
' column. The user ticks rows one at a time, or flips every filtered row at once with bt_Marcar.
' Bt_Conf then walks the grid records and inserts or updates one active-flag row per supplier,
' after which LimpaForm resets the form. Bt_Conf and bt_Marcar only have data to act on after
' Bt_Atual has filled the grid.
Imports System.ComponentModel
Imports Syncfusion.GridHelperClasses

Public Class FrmFornecedores
    ''' <summary>
    ''' One data-access object per form instance, used both to read the grid contents and to write
    ''' the active flags back.
    ''' </summary>
    Private oDados As New CL_Dados

    Private Sub FrmFornecedores_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Integer division centres the form in the working area, e.g. an area 1040 high and a form
        ' 400 high gives 520 - 200 = 320.
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        Icon = FrmMain.Icon
        ' Lets the form's KeyDown see Enter and Escape before the focused control does.
        KeyPreview = True

        LimpaForm()
    End Sub
    Public Sub LimpaForm()
        Tb_For_Ini.Text = ""
        ' Bt_Atual passes these defaults unchanged to LerFornAtivos as the start and end codes.
        Tb_For_Fim.Text = "zzzzz"

        Grid.Visible = False
        ' The button caption also records the toggle state, and bt_Marcar_Click compares against
        ' this exact text, ampersand included.
        bt_Marcar.Text = "&Marcar Todos"
        Bt_Conf.Enabled = False

        Bt_Atual.BackColor = Color.DarkGray
        Bt_Atual.ForeColor = Color.White
        Bt_Conf.BackColor = Color.DarkGray
        Bt_Conf.ForeColor = Color.White
    End Sub

    Private Sub FrmFornecedores_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Enter moves focus forward like Tab and Escape moves it back like Shift+Tab. KeyData must
        ' match with no modifiers, and suppressing the key keeps the control from receiving it.
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
        End If
    End Sub

    Private Sub bt_sair_Click(sender As Object, e As EventArgs) Handles bt_sair.Click
        Close()
    End Sub
    Private Sub bt_cancelar_Click(sender As Object, e As EventArgs) Handles bt_cancelar.Click
        LimpaForm()
        Tb_For_Ini.Select()
    End Sub
    Private Sub FrmFornecedores_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Closing is never blocked.
        e.Cancel = False
    End Sub
    Private Sub Bt_Lista_For_Ini_Click(sender As Object, e As EventArgs) Handles Bt_Lista_For_Ini.Click
        Dim xlista As New Cl_Listas
        Dim xret As String = xlista.Fornecedores()
        ' Any non-empty code fills the field and tabs onward. An empty result leaves the field as
        ' it was and only refocuses it.
        If xret > "" Then
            Tb_For_Ini.Text = xret.ToString
            Tb_For_Ini.Select()
            SendKeys.Send("{TAB}")
        Else
            Tb_For_Ini.Select()
        End If
        xlista = Nothing
    End Sub

    Private Sub Bt_Lista_For_Fim_Click(sender As Object, e As EventArgs) Handles Bt_Lista_For_Fim.Click
        Dim xlista As New Cl_Listas
        Dim xret As String = xlista.Fornecedores()
        If xret > "" Then
            Tb_For_Fim.Text = xret.ToString
            Tb_For_Fim.Select()
            SendKeys.Send("{TAB}")
        Else
            Tb_For_Fim.Select()
        End If
        xlista = Nothing
    End Sub

    Private Sub Tb_For_Ini_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_For_Ini.KeyUp
        Select Case e.KeyCode
            Case Keys.L
                ' Ctrl+L in the start-code box opens the same supplier lookup as the button.
                If e.Control Then
                    Call Bt_Lista_For_Ini_Click(sender, e)
                End If
        End Select
    End Sub

    Private Sub Tb_For_Fim_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_For_Fim.KeyUp
        Select Case e.KeyCode
            Case Keys.L
                If e.Control Then
                    Call Bt_Lista_For_Fim_Click(sender, e)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Sets look and permissions. Bt_Atual passes edit-only, so users can tick checkboxes but
    ''' cannot add or remove rows.
    ''' </summary>
    Public Sub ActGrelha(ByVal bPodeAdicionar As Boolean, ByVal bPodeApagar As Boolean, ByVal bPodeEditar As Boolean)

        With Grid
            .GridVisualStyles = Syncfusion.Windows.Forms.GridVisualStyles.Office2016Colorful
            .EnableAutoSize = True
            .Table.DefaultRecordRowHeight = 20
            .Table.DefaultColumnHeaderRowHeight = 20
            .AllowedOptimizations = Syncfusion.Grouping.EngineOptimizations.DisableCounters
            .TableOptions.ListBoxSelectionMode = SelectionMode.One
            .TableOptions.ListBoxSelectionColorOptions = Syncfusion.Windows.Forms.Grid.Grouping.GridListBoxSelectionColorOptions.AlwaysBlue
            .TableDescriptor.AllowEdit = bPodeEditar
            .TableDescriptor.AllowNew = bPodeAdicionar
            .TableDescriptor.AllowRemove = bPodeApagar
            .TopLevelGroupOptions.ShowCaption = False
            .BorderStyle = BorderStyle.None

        End With

    End Sub
    ''' <summary>
    ''' Binds the table and relies on it having columns named Codigo, Nome and Ativo. A new dynamic
    ''' filter is wired every time this runs.
    ''' </summary>
    Public Sub ActGrelhaCampos(ByVal mydt As DataTable)


        With Grid
            .DataSource = mydt
            .TableOptions.AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Row Or Syncfusion.Windows.Forms.Grid.GridSelectionFlags.AlphaBlend
            .TableOptions.AllowSortColumns = True
            .TableModel.Options.AlphaBlendSelectionColor = Color.BlueViolet
            .TopLevelGroupOptions.ShowCaption = False
            'Enable Dynamic Filter
            Dim filter As GridDynamicFilter = New GridDynamicFilter()
            filter.WireGrid(Grid)
            .TopLevelGroupOptions.ShowFilterBar = True

            ' Columns exist only after DataSource is set, so filtering is enabled on each of them
            ' here rather than earlier.
            For Each col1 As Syncfusion.Windows.Forms.Grid.Grouping.GridColumnDescriptor In .TableDescriptor.Columns
                col1.AllowFilter = True
            Next

            '1
            .TableDescriptor.Columns("Codigo").Width = 140
            .TableDescriptor.Columns("Codigo").HeaderText = "Cod. Forn."
            .TableDescriptor.Columns("Codigo").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Codigo").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Codigo").ReadOnly = True

            '2
            .TableDescriptor.Columns("Nome").Width = 440
            .TableDescriptor.Columns("Nome").HeaderText = "Nome Fornecedor"
            .TableDescriptor.Columns("Nome").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Nome").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Nome").ReadOnly = True

            '3
            .TableDescriptor.Columns("Ativo").Width = 50
            .TableDescriptor.Columns("Ativo").HeaderText = "Ativo"
            .TableDescriptor.Columns("Ativo").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
            .TableDescriptor.Columns("Ativo").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Ativo").Appearance.AnyRecordFieldCell.CellType = Syncfusion.Windows.Forms.Grid.GridCellTypeName.CheckBox
            .TableDescriptor.Columns("Ativo").Appearance.AnyRecordFieldCell.ValueMember = "Ativo"
            ' Ativo is the only editable column, because Codigo and Nome are set read-only above.
            .TableDescriptor.Columns("Ativo").ReadOnly = False
        End With

    End Sub

    Private Sub Bt_Atual_Click(sender As Object, e As EventArgs) Handles Bt_Atual.Click
        Dim xTabela As DataTable = oDados.LerFornAtivos(Tb_For_Ini.Text, Tb_For_Fim.Text)


        ' The count check guarantees a first record exists for SetCurrent. An empty result hides
        ' the grid and disables Bt_Conf, so confirmation never runs on an empty grid.
        If xTabela.Rows.Count > 0 Then
            ActGrelha(False, False, True)
            ActGrelhaCampos(xTabela)
            'set visibility param of grid to true
            Grid.Visible = True
            Bt_Conf.Enabled = True
            Grid.Table.Records(0).SetCurrent()
        Else
            MsgBox("Não existe informação para as condições solicitadas!", MsgBoxStyle.Information, "EDI Fornecedores")
            Grid.Visible = False
            Bt_Conf.Enabled = False
        End If
    End Sub

    Private Sub bt_Marcar_Click(sender As Object, e As EventArgs) Handles bt_Marcar.Click
        Dim myrecord As Syncfusion.Grouping.Record
        Dim xy As Int16
        Dim XUpd As Boolean = False

        ' Only FilteredRecords, the rows that pass the filter bar, are changed, and rows hidden by
        ' the filter keep their values. If the filter leaves no rows, XUpd stays False and the
        ' caption does not flip.
        If bt_Marcar.Text = "&Marcar Todos" Then
            For xy = 0 To Grid.Table.FilteredRecords.Count - 1
                myrecord = Grid.Table.FilteredRecords(xy)
                myrecord.SetValue("Ativo", True)
                XUpd = True
            Next
            If XUpd = True Then bt_Marcar.Text = "&Desmarcar Todos"
        Else
            For xy = 0 To Grid.Table.FilteredRecords.Count - 1
                myrecord = Grid.Table.FilteredRecords(xy)
                myrecord.SetValue("Ativo", False)
                XUpd = True
            Next
            If XUpd = True Then bt_Marcar.Text = "&Marcar Todos"
        End If
    End Sub

    Private Sub Bt_Conf_Click(sender As Object, e As EventArgs) Handles Bt_Conf.Click
        Dim xTabelaAtivos As DataTable
        Dim myrecord As Syncfusion.Grouping.Record
        Dim xy As Int16
        Dim yNewRow As DataRow

        ' Walks Table.Records, not FilteredRecords as bt_Marcar does, reading each supplier's
        ' existing active-flag row by its code.
        For xy = 0 To Grid.Table.Records.Count - 1
            myrecord = Grid.Table.Records(xy)
            xTabelaAtivos = oDados.LerFornAtivo(myrecord.GetValue("Codigo"))
            If xTabelaAtivos.Rows.Count = 0 Then
                ' A code with no stored row gets a new row only when it is ticked. An unticked
                ' code with no row writes nothing, e.g. codes A (ticked, no row), B (unticked, no
                ' row) and C (has row) give one insert for A and one update for C.
                If myrecord.GetValue("Ativo") = "True" Then
                    yNewRow = xTabelaAtivos.NewRow
                    yNewRow("CodFornec") = myrecord.GetValue("Codigo")
                    yNewRow("Ativo") = True
                    xTabelaAtivos.Rows.Add(yNewRow)
                    oDados.Ativos_Insere(xTabelaAtivos)
                End If
            Else
                ' Every existing row is overwritten and updated, even when its flag has not
                ' changed. The flag is stored as the text of the grid value.
                xTabelaAtivos.Rows(0)("CodFornec") = myrecord.GetValue("Codigo")
                xTabelaAtivos.Rows(0)("Ativo") = myrecord.GetValue("Ativo").ToString
                oDados.Ativos_Atualiza(xTabelaAtivos, myrecord.GetValue("Codigo"))
            End If
        Next

        MsgBox("Operação concluída!", MsgBoxStyle.Information, "EDI Fornecedores")
        ' After saving, the grid is hidden and the range reset, so changing anything further needs
        ' a new load through Bt_Atual.
        Grid.Visible = False
        LimpaForm()
        Tb_For_Ini.Select()

    End Sub

End Class
