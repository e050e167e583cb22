' Stand-in for the maker's common library Geral (not served by any registry): the pick list, a
' modal window holding a grid; a double click or Enter on a row chooses it, Escape or closing
' the window chooses nothing.
Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.Grouping

Public Class Lista
    Public Property Titulo As String = ""
    Public Property LarguraDaJanela As Integer = 500
    Public Property Grelha As GridGroupingControl

    Public Sub Lista_Prepara(ByVal tabela As DataTable)
        Grelha = New GridGroupingControl With {.Dock = DockStyle.Fill}
        Grelha.TableDescriptor.AllowEdit = False
        Grelha.TableDescriptor.AllowNew = False
        Grelha.TableDescriptor.AllowRemove = False
        Grelha.TableOptions.AllowSelection = GridSelectionFlags.Row
        Grelha.DataSource = tabela
    End Sub

    ''' <summary>Shows the list and returns the chosen row's record, or Nothing.</summary>
    Public Function Lista_Mostra() As Record
        Dim escolha As Record = Nothing
        Using f As New Form With {.Text = Titulo, .Width = LarguraDaJanela, .Height = 400, .KeyPreview = True,
                .StartPosition = FormStartPosition.CenterScreen, .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
            Dim escolher = Sub()
                               escolha = Grelha.Table.CurrentRecord
                               If escolha IsNot Nothing Then f.DialogResult = DialogResult.OK
                           End Sub
            AddHandler Grelha.KeyDown, Sub(s, e)
                                           If e.KeyCode = Keys.Enter Then escolher() : e.Handled = True
                                           If e.KeyCode = Keys.Escape Then f.DialogResult = DialogResult.Cancel : e.Handled = True
                                       End Sub
            AddHandler f.KeyDown, Sub(s, e)
                                      If e.KeyCode = Keys.Escape Then f.DialogResult = DialogResult.Cancel
                                  End Sub
            AddHandler Grelha.DoubleClick, Sub()
                                               If Grelha.HitTest(Grelha.PointToClient(Control.MousePosition).X, Grelha.PointToClient(Control.MousePosition).Y).Type <> DataGridViewHitTestType.ColumnHeader Then escolher()
                                           End Sub
            AddHandler f.Shown, Sub()
                                    f.Activate()
                                    Grelha.Focus()
                                    If Grelha.Table.FilteredRecords.Count > 0 Then Grelha.Table.FilteredRecords(0).SetCurrent()
                                End Sub
            f.Controls.Add(Grelha)
            f.ShowDialog()
            f.Controls.Remove(Grelha)
        End Using
        Return escolha
    End Function
End Class
