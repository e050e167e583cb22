' Opens a pick list over a table of users, suppliers or articles and returns the Código of the row
' the user picks. Each function fetches its table, gives a Lista its title and width, prepares it
' with the data, sizes the first two columns and then reads the record that Lista_Mostra returns.
' Cancel, an empty pick and any exception all end in an empty string, so callers cannot tell them
' apart.
Imports Geral
Imports Syncfusion

Public Class Cl_Listas

    Public Function Utilizadores() As String

        Dim oPesqRapida As New Cl_Utilizadores
        Dim oDs As New DataTable
        Dim sPesquisa As String = String.Empty
        Dim oLinha As Grouping.Record
        'Objectos
        Dim oLista As New Lista

        Try

            ' The table must hold a column named Código, since the picked record is read by that
            ' name; the Catch turns a failure there into an empty result.
            oDs = oPesqRapida.Lista(False)

            'Configura lista
            oLista.Titulo = "Lista de Utilizadores"
            ' All three lists use this width; the two columns set below take 100 + 350 = 450 of
            ' it.
            oLista.LarguraDaJanela = 503
            oLista.Lista_Prepara(oDs)
            ' Columns are set by position, so a table with fewer than two columns throws here and
            ' the function returns an empty string.
            oLista.Grelha.TableDescriptor.Columns(0).Width = 100
            oLista.Grelha.TableDescriptor.Columns(1).Width = 350

            'Se carregar em cima duma linha da lista
            oLinha = oLista.Lista_Mostra

            'Se estiver linhas 
            If IsNothing(oLinha) Then
                sPesquisa = ""
            Else
                'Se não carregou em cancelar
                sPesquisa = oLinha.GetValue("Código").ToString
            End If

        Catch ex As Exception
            sPesquisa = ""
        End Try

        oLista = Nothing
        oPesqRapida = Nothing

        Return sPesquisa

    End Function

    ''' <summary>
    ''' Declared without As, so the result is typed Object, though it holds the String built below.
    ''' </summary>
    Public Function Fornecedores()

        Dim cDados As New CL_Dados
        Dim oDs As New DataTable
        Dim sPesquisa As String = String.Empty
        Dim oLinha As Grouping.Record
        'Objectos
        Dim oLista As New Lista

        Try

            oDs = cDados.ListaForn()
            'Configura lista
            oLista.Titulo = "Lista de Fornecedores"
            oLista.LarguraDaJanela = 503
            oLista.Lista_Prepara(oDs)
            oLista.Grelha.TableDescriptor.Columns(0).Width = 100
            oLista.Grelha.TableDescriptor.Columns(1).Width = 350
            'Se carregar em cima duma linha da lista
            oLinha = oLista.Lista_Mostra
            'Se estiver linhas 
            If IsNothing(oLinha) Then
                sPesquisa = ""
            Else
                'Se não carregou em cancelar
                sPesquisa = oLinha.GetValue("Código").ToString
            End If

        Catch ex As Exception
            sPesquisa = ""
        End Try

        oLista = Nothing
        cDados = Nothing

        Return sPesquisa


    End Function

    Public Function Artigos()

        Dim cDados As New CL_Dados
        Dim oDs As New DataTable
        Dim sPesquisa As String = String.Empty
        Dim oLinha As Grouping.Record
        'Objectos
        Dim oLista As New Lista

        Try

            oDs = cDados.ListaArtigos()
            'Configura lista
            oLista.Titulo = "Lista de Artigos"
            oLista.LarguraDaJanela = 503
            oLista.Lista_Prepara(oDs)
            oLista.Grelha.TableDescriptor.Columns(0).Width = 100
            oLista.Grelha.TableDescriptor.Columns(1).Width = 350

            'Se carregar em cima duma linha da lista
            oLinha = oLista.Lista_Mostra

            'Se estiver linhas 
            If IsNothing(oLinha) Then
                sPesquisa = ""
            Else
                'Se não carregou em cancelar
                sPesquisa = oLinha.GetValue("Código").ToString
            End If

        Catch ex As Exception
            sPesquisa = ""
        End Try

        oLista = Nothing
        cDados = Nothing

        Return sPesquisa


    End Function


End Class
