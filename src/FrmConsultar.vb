' Lets the user choose a supplier code range and a date range, loads the matching documents
' through oDados.LerENFS and shows them in a Syncfusion grouping grid with one tickable column.
' Load centres the form and calls LimpaForm to set default filters. Bt_Atual_Click reads the
' filters, turns the dates into yyyy-MM-dd text and fetches a DataTable. When the table has rows,
' it adds a Boolean "Controlo" column and then calls ActGrelha followed by ActGrelhaCampos to set
' up the grid. The grid stays hidden until a query returns rows, and is hidden again on reset or
' on an empty result.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data.SqlClient
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports System.Linq
Imports Syncfusion.GridHelperClasses
Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms.Grid

Public Class FrmConsultar

    ''' <summary>
    ''' One data-access object is kept for the life of the form. Only Bt_Atual_Click uses it.
    ''' </summary>
    Dim oDados As New CL_Dados

#Region "FrmConsultar"

    Private Sub FrmConsultar_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Integer division centres the form in the screen's working area, which excludes the
        ' taskbar. For example, a working height of 1040 and a form height of 400 give Top = 520 -
        ' 200 = 320.
        Me.Top = (My.Computer.Screen.WorkingArea.Height \ 2) - (Me.Height \ 2)
        Me.Left = (My.Computer.Screen.WorkingArea.Width \ 2) - (Me.Width \ 2)

        Me.Icon = FrmMain.Icon
        ' KeyPreview lets FrmConsultar_KeyDown see Enter and Escape before the focused control
        ' handles them. Without it, the keyboard navigation below would not work.
        Me.KeyPreview = True

        Call LimpaForm()
    End Sub

    ''' <summary>
    ''' Resets the filters to their widest defaults and hides any previous results. Cancel calls it
    ''' as well as Load.
    ''' </summary>
    Sub LimpaForm()

        Tb_For_Ini.Text = ""
        ' An empty start code and a run of "z" as the end code are sent unchanged to LerENFS
        ' whenever the user leaves the supplier boxes untouched.
        Tb_For_Fim.Text = "zzzzzzzzz"

        ' Adds one day to the last day of the previous year, which gives the first day of the
        ' current year. The string is parsed by CDate under the current culture.
        dtp_PrData.Value = DateAdd(DateInterval.Day, 1, CDate("31-12-" & Year(Now) - 1))
        ' Now carries the time of day, but Bt_Atual_Click formats only the date part, so the time
        ' never reaches the query.
        dtp_UltData.Value = Now

        Grid.Visible = False
    End Sub

    Private Sub FrmConsultar_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' Enter is turned into Tab, so the user moves forward through the fields. SuppressKeyPress
        ' stops the focused control from also handling the Enter key.
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If

        ' Escape sends Shift+Tab, which moves focus back to the previous field instead of closing
        ' anything.
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
        End If

    End Sub

    Private Sub FrmConsultar_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' The close is never cancelled, so the form always closes without asking.
        e.Cancel = False
    End Sub

    ' Fornecedores
    Private Sub Bt_Lista_For_Ini_Click(sender As Object, e As EventArgs) Handles Bt_Lista_For_Ini.Click
        ' The lookup returns the chosen code, or empty text if nothing was picked.
        Dim oLista As New Cl_Listas
        Dim sCodigo As String = oLista.Fornecedores()

        ' String comparison with "" is true for any non-empty code. In VB a Nothing result
        ' compares as "", so it falls to the Else branch.
        If sCodigo > "" Then
            Me.Tb_For_Ini.Text = sCodigo.ToString
            Me.Tb_For_Ini.Select()
            ' After the box is filled and focused, the Tab moves on to the next field, just as if
            ' the user had typed the code and pressed Enter.
            SendKeys.Send("{TAB}")
        Else
            ' When no code is picked, focus returns to the box and its text stays as it was.
            Me.Tb_For_Ini.Select()
        End If

        oLista = Nothing
    End Sub

    ''' <summary>
    ''' Same flow as the start-code button, but it fills the end of the supplier range.
    ''' </summary>
    Private Sub Bt_Lista_For_Fim_Click(sender As Object, e As EventArgs) Handles Bt_Lista_For_Fim.Click
        Dim oLista As New Cl_Listas
        Dim sCodigo As String = oLista.Fornecedores()

        If sCodigo > "" Then
            Me.Tb_For_Fim.Text = sCodigo.ToString
            Me.Tb_For_Fim.Select()
            SendKeys.Send("{TAB}")
        Else
            Me.Tb_For_Fim.Select()
        End If

        oLista = Nothing
    End Sub

    ''' <summary>
    ''' Ctrl+L in the start-code box opens the same lookup as its button. The KeyEventArgs is passed
    ''' on as a plain EventArgs, which the click handler ignores.
    ''' </summary>
    Private Sub Tb_For_Ini_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_For_Ini.KeyUp
        Select Case e.KeyCode
            Case Keys.L
                If e.Control Then
                    Bt_Lista_For_Ini_Click(sender, e)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Ctrl+L in the end-code box opens the lookup for the end of the range.
    ''' </summary>
    Private Sub Tb_For_Fim_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_For_Fim.KeyUp
        Select Case e.KeyCode
            Case Keys.L
                If e.Control Then
                    Bt_Lista_For_Fim_Click(sender, e)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Restores the default filters, hides the grid and puts the cursor back on the first supplier
    ''' box.
    ''' </summary>
    Private Sub bt_cancelar_Click(sender As Object, e As EventArgs) Handles bt_cancelar.Click
        LimpaForm()
        Tb_For_Ini.Select()
    End Sub

    Private Sub bt_sair_Click(sender As Object, e As EventArgs) Handles bt_sair.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets the grid's look and what the user may change. Bt_Atual_Click passes (False, False,
    ''' True): rows can be edited but not added or removed, which is what lets the "Controlo"
    ''' checkbox be ticked.
    ''' </summary>
    Sub ActGrelha(ByVal bPodeAdicionar As Boolean, ByVal bPodeApagar As Boolean, ByVal bPodeEditar As Boolean)
        With Me.Grid
            .GridVisualStyles = GridVisualStyles.Office2016White

            .EnableAutoSize = True
            .Table.DefaultRecordRowHeight = 20
            .Table.DefaultColumnHeaderRowHeight = 20
            ' Turns off the grouping engine's counters for this grid.
            .AllowedOptimizations = Syncfusion.Grouping.EngineOptimizations.DisableCounters

            ' Only one row can be selected at a time, and it is shown in the selection colour.
            .TableOptions.ListBoxSelectionMode = SelectionMode.One
            .TableOptions.ListBoxSelectionColorOptions = GridListBoxSelectionColorOptions.ApplySelectionColor


            .TableDescriptor.AllowEdit = bPodeEditar
            .TableDescriptor.AllowNew = bPodeAdicionar
            .TableDescriptor.AllowRemove = bPodeApagar

            .TopLevelGroupOptions.ShowCaption = False
            .BorderStyle = BorderStyle.None
        End With

    End Sub

    ''' <summary>
    ''' Binds the table and sets up every column. It looks columns up by exact name, so the table
    ''' must contain TpDoc, Serie, Numero, Data, Terceiro, Nome, "Total Doc.", "Total Líq." and
    ''' Controlo, including the accent. DataSource is set first so that the column descriptors exist
    ''' before they are changed.
    ''' </summary>
    Sub ActGrelhaCampos(ByVal mydt As DataTable)
        With Me.Grid

            .DataSource = mydt
            .TableOptions.AllowSelection = GridSelectionFlags.AlphaBlend Or GridSelectionFlags.Row
            .TableOptions.AllowSortColumns = True

            .TableModel.Options.AlphaBlendSelectionColor = Color.BlueViolet
            .TopLevelGroupOptions.ShowCaption = False


            ' ******************************************************************************************************************
            ' * Filtros
            ' ******************************************************************************************************************
            Dim gridDynamicFilter As GridDynamicFilter = New GridDynamicFilter()
            ' WireGrid attaches the dynamic filter to this grid, and the filter bar shows it above
            ' the column headers.
            gridDynamicFilter.WireGrid(Me.Grid)
            .TopLevelGroupOptions.ShowFilterBar = True


            ' Set Columns allow filter
            Dim enumerator As GridColumnDescriptorCollectionEnumerator = .TableDescriptor.Columns.GetEnumerator()
            ' Turns on filtering for every bound column, including the added "Controlo" column.
            While enumerator.MoveNext
                Dim column As GridColumnDescriptor = enumerator.Current
                column.AllowFilter = True
            End While

            ' ******************************************************************************************************************
            ' * Tipo Doc.
            ' ******************************************************************************************************************
            .TableDescriptor.Columns("TpDoc").Width = 40
            .TableDescriptor.Columns("TpDoc").HeaderText = "TpDoc"
            .TableDescriptor.Columns("TpDoc").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("TpDoc").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Every data column is set to read-only, so "Controlo" is the only cell the user can
            ' change.
            .TableDescriptor.Columns("TpDoc").ReadOnly = True
            ' ******************************************************************************************************************
            ' * Serie
            ' ******************************************************************************************************************
            .TableDescriptor.Columns("Serie").Width = 50
            .TableDescriptor.Columns("Serie").HeaderText = "Serie"
            .TableDescriptor.Columns("Serie").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Serie").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Serie").ReadOnly = True
            ' ******************************************************************************************************************
            ' * Numero do Documento
            ' ******************************************************************************************************************
            .TableDescriptor.Columns("Numero").Width = 90
            .TableDescriptor.Columns("Numero").HeaderText = "Numero"
            .TableDescriptor.Columns("Numero").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Numero").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Numero").ReadOnly = True
            ' ******************************************************************************************************************
            ' * Data Doc.
            ' ******************************************************************************************************************
            .TableDescriptor.Columns("Data").Width = 80
            .TableDescriptor.Columns("Data").HeaderText = "Data"
            ' Dates are shown day-month-year, whatever the date format of the system.
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.Format = "dd-MM-yyyy"
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.ShowButtons = GridShowButtons.Show
            .TableDescriptor.Columns("Data").ReadOnly = True
            ' ******************************************************************************************************************
            ' * Terceiro
            ' ******************************************************************************************************************
            .TableDescriptor.Columns("Terceiro").Width = 80
            .TableDescriptor.Columns("Terceiro").HeaderText = "Terceiro"
            .TableDescriptor.Columns("Terceiro").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Terceiro").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Terceiro").ReadOnly = True

            ' ******************************************************************************************************************
            ' * Nome
            ' ******************************************************************************************************************
            .TableDescriptor.Columns("Nome").Width = 315
            .TableDescriptor.Columns("Nome").HeaderText = "Nome Fornecedor"
            .TableDescriptor.Columns("Nome").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Nome").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Nome").ReadOnly = True
            ' ******************************************************************************************************************
            ' * Total Doc.
            ' ******************************************************************************************************************
            .TableDescriptor.Columns("Total Doc.").Width = 80
            .TableDescriptor.Columns("Total Doc.").HeaderText = "Total Doc."
            .TableDescriptor.Columns("Total Doc.").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Total Doc.").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' The empty second section makes negative values use the first section's pattern. The
            ' blank third section makes zero totals show as empty cells.
            .TableDescriptor.Columns("Total Doc.").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;  "
            .TableDescriptor.Columns("Total Doc.").ReadOnly = True
            ' ******************************************************************************************************************
            ' * Total Liq.
            ' ******************************************************************************************************************
            .TableDescriptor.Columns("Total Líq.").Width = 80
            .TableDescriptor.Columns("Total Líq.").HeaderText = "Total Líq."
            .TableDescriptor.Columns("Total Líq.").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Total Líq.").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Total Líq.").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;  "
            .TableDescriptor.Columns("Total Líq.").ReadOnly = True
            ' ******************************************************************************************************************
            ' * Enviar
            ' ******************************************************************************************************************
            .TableDescriptor.Columns("Controlo").Width = 60
            .TableDescriptor.Columns("Controlo").HeaderText = "Enviar"
            .TableDescriptor.Columns("Controlo").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
            .TableDescriptor.Columns("Controlo").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Controlo").Appearance.AnyRecordFieldCell.CellType = GridCellTypeName.CheckBox
            .TableDescriptor.Columns("Controlo").Appearance.AnyRecordFieldCell.ValueMember = "Enviar"
            ' This column is editable because ActGrelha allows editing. In a new table its values
            ' start as DBNull until they are ticked.
            .TableDescriptor.Columns("Controlo").ReadOnly = False

        End With

    End Sub

    'Utilização da grelha
    Private Sub Bt_Atual_Click(sender As Object, e As EventArgs) Handles Bt_Atual.Click
        Dim mydt As DataTable
        ' The dates go to LerENFS as yyyy-MM-dd text, without the time of day.
        Dim sDPr As String = Format(dtp_PrData.Value, "yyyy-MM-dd")
        Dim sDUl As String = Format(dtp_UltData.Value, "yyyy-MM-dd")

        ' The supplier boxes are passed exactly as typed, with no trimming and no check that the
        ' start code is not after the end code.
        mydt = oDados.LerENFS(Tb_For_Ini.Text, Tb_For_Fim.Text, sDPr, sDUl)

        If mydt.Rows.Count > 0 Then

            ' *****************************************************************************************************
            ' * Criar coluna com controlo de selecção de linhas na grelha para efetuar o registo do que foi lançado
            ' *****************************************************************************************************
            mydt.Columns.Add("Controlo", GetType(Boolean))
            ' ActGrelha must run before ActGrelhaCampos, which binds the data and sets up the
            ' columns.
            Call ActGrelha(False, False, True)
            Call ActGrelhaCampos(mydt)
            Grid.Visible = True
        Else
            ' When there are no rows, the grid is hidden so that results from an earlier query are
            ' not left on screen.
            MsgBox("Não existe informação para as condições solicitadas!", MsgBoxStyle.Information, "EDI Fornecedores")
            Grid.Visible = False
        End If

    End Sub

#End Region


End Class
