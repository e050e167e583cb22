''' <summary>
''' Suppliers: FrmFornecedores loads a range, ticks the rows the filter bar leaves and writes
''' isi_EDIF_Forn.
''' </summary>
Public Class FornecedoresTests
    Implements IDisposable

    Private ReadOnly oAmbiente As New Ambiente
    ''' <summary>
    ''' One form per test, opened after login; Dispose closes it before the database is removed.
    ''' </summary>
    Private ReadOnly oForm As FrmFornecedores

    Public Sub New()
        Ambiente.Entrar("ADMIN", "admin")
        oForm = New FrmFornecedores
        oForm.Show()
    End Sub

    Private Sub Atualizar(ByVal sIni As String, ByVal sFim As String)
        oForm.Tb_For_Ini.Text = sIni
        oForm.Tb_For_Fim.Text = sFim
        ' Loads the suppliers whose codes lie between the two boxes and shows them in the grid.
        oForm.Bt_Atual.PerformClick()
    End Sub

    Private Function Confirmar() As List(Of String)
        ' Confirms with each message box answered OK and returns the messages' texts.
        Return Ambiente.Janelas(Sub() oForm.Bt_Conf.PerformClick(), AddressOf Ambiente.Aceitar)
    End Function

    Private Function Ativos() As String
        ' Lists every stored supplier as code=flag in code order, for example F001=True, so rows
        ' outside the loaded range, such as F006, show too.
        Return String.Join(",", oAmbiente.Consulta("SELECT CodFornec, EDI_ENF_Ativo FROM isi_EDIF_Forn ORDER BY CodFornec").Rows.Cast(Of DataRow).Select(Function(r) r(0) & "=" & r(1)))
    End Function

    <Fact>
    Public Sub Marcar_Todos_os_filtrados_e_Confirmar_insere_e_atualiza()
        Atualizar("F001", "F005")
        Assert.True(oForm.Grid.Visible)
        Assert.Equal(5, oForm.Grid.Table.Records.Count)
        Assert.Equal("Nome Fornecedor", oForm.Grid.TableDescriptor.Columns("Nome").HeaderText)

        ' The second filter-bar box keeps the rows whose value in that column contains Lda: 3 of
        ' the 5.
        oForm.Grid.Controls.OfType(Of TextBox)().ElementAt(1).Text = "Lda"
        Assert.Equal(3, oForm.Grid.Table.FilteredRecords.Count)
        oForm.bt_Marcar.PerformClick()
        Assert.Equal("&Desmarcar Todos", oForm.bt_Marcar.Text)

        Assert.Equal({"Operação concluída!"}, Confirmar())
        ' F006, outside the loaded range, keeps its flag after confirming.
        Assert.Equal("F001=True,F002=True,F003=True,F004=True,F006=True", Ativos())
        ' After confirming, the grid is hidden.
        Assert.False(oForm.Grid.Visible)
    End Sub

    <Fact>
    Public Sub Desmarcar_Todos_grava_zero_e_filtro_vazio_nao_muda_o_botao()
        Atualizar("F001", "F003")
        oForm.Grid.Controls.OfType(Of TextBox)().ElementAt(0).Text = "nada"
        oForm.bt_Marcar.PerformClick()
        Assert.Equal("&Marcar Todos", oForm.bt_Marcar.Text)

        oForm.Grid.Controls.OfType(Of TextBox)().ElementAt(0).Text = ""
        ' With the filter cleared, the two clicks tick all rows and then untick them, so the
        ' caption returns and F001 to F003 are written False.
        oForm.bt_Marcar.PerformClick()
        oForm.bt_Marcar.PerformClick()
        Assert.Equal("&Marcar Todos", oForm.bt_Marcar.Text)
        Confirmar()
        Assert.Equal("F001=False,F002=False,F003=False,F006=True", Ativos())
    End Sub

    <Fact>
    Public Sub Intervalo_vazio_da_a_mensagem_e_as_listas_dao_so_os_ativos()
        ' An empty range gives the message, hides the grid and disables Confirmar.
        Assert.Equal({"Não existe informação para as condições solicitadas!"}, Ambiente.Janelas(Sub() Atualizar("X1", "X2"), AddressOf Ambiente.Aceitar))
        Assert.False(oForm.Grid.Visible)
        Assert.False(oForm.Bt_Conf.Enabled)

        Dim lCodigos As New List(Of String)
        ' The handler records the pick list's codes before choosing F002; only active suppliers
        ' are listed, here F001 and F002.
        Ambiente.Janelas(Sub() oForm.Bt_Lista_For_Ini.PerformClick(),
                         Sub(f)
                             Dim oRegistos = f.Controls.OfType(Of Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl)().First().Table.Records
                             lCodigos.AddRange(Enumerable.Range(0, oRegistos.Count).Select(Function(i) CStr(oRegistos(i).GetValue("Código"))))
                             Ambiente.Escolher("F002")(f)
                         End Sub)
        Assert.Equal({"F001", "F002"}, lCodigos)
        Assert.Equal("F002", oForm.Tb_For_Ini.Text)
        Ambiente.Janelas(Sub() oForm.Bt_Lista_For_Fim.PerformClick(), Ambiente.Escolher("F001"))
        Assert.Equal("F001", oForm.Tb_For_Fim.Text)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oForm.Dispose()
        oAmbiente.Dispose()
    End Sub

End Class
