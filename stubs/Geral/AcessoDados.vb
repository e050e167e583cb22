' Stand-in for the maker's common library Geral (not served by any registry): data access through
' System.Data.SqlClient with the connection string the caller sets.
Public Class AcessoDados

    Public Property ConectionString As String = String.Empty

    Public Function DataTable_Get(ByVal sSql As String) As DataTable
        Dim dt As New DataTable
        Using da As New SqlDataAdapter(sSql, ConectionString)
            da.Fill(dt)
        End Using
        Return dt
    End Function

    ''' <summary>
    ''' Writes the added, changed and deleted rows of dt back to the table that sSql reads.
    ''' </summary>
    Public Function DataTable_Set(ByVal dt As DataTable, ByVal sSql As String) As Boolean
        Try
            Using da As New SqlDataAdapter(sSql, ConectionString)
                Using cb As New SqlCommandBuilder(da)
                    da.Update(dt)
                End Using
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function ExecutaSql(ByVal sSql As String) As Boolean
        Try
            Using cn As New SqlConnection(ConectionString)
                cn.Open()
                Using cmd As New SqlCommand(sSql, cn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs every statement in one transaction: all of them or none.
    ''' </summary>
    Public Function ExecutaSqlEmTransacao(ByVal lista As List(Of String)) As Boolean
        Using cn As New SqlConnection(ConectionString)
            cn.Open()
            Using tr As SqlTransaction = cn.BeginTransaction()
                Try
                    For Each sSql As String In lista
                        Using cmd As New SqlCommand(sSql, cn, tr)
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    tr.Commit()
                    Return True
                Catch ex As Exception
                    tr.Rollback()
                    Return False
                End Try
            End Using
        End Using
    End Function

End Class
