<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helper: a fresh copy of the seed served by the SQL Server stand-in on a free port, the ini
''' next to the exe pointing at it, the login as Program.Main does it, and the windows a path opens.
''' </summary>
Public Class Ambiente
    Implements IDisposable

    Public Shared ReadOnly Pasta As String = Path.GetDirectoryName(GetType(Ambiente).Assembly.Location)
    Public Shared ReadOnly Raiz As String = Path.GetFullPath(Path.Combine(Pasta, "..", "..", "..", ".."))
    Public Shared ReadOnly Ini As String = Path.Combine(Pasta, "EDIForn.ini")
    Public ReadOnly Ficheiro As String = Path.Combine(Path.GetTempPath(), "edi-" & Guid.NewGuid().ToString("N") & ".db")
    Private ReadOnly oServidor As Process

    Public Sub New()
        Dim oPorta As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        oPorta.Start()
        Dim iPorta As Integer = CType(oPorta.LocalEndpoint, Net.IPEndPoint).Port
        oPorta.Stop()
        Dim sDll As String = Path.Combine(Raiz, "stubs", "SqlServer", "bin", "Release", "net10.0", "SqlServer.dll")
        oServidor = Process.Start(New ProcessStartInfo("dotnet", """" & sDll & """ """ & Ficheiro & """ " & iPorta) With {
                                  .UseShellExecute = False, .RedirectStandardOutput = True})
        Do Until oServidor.StandardOutput.ReadLine().Contains("listening")
        Loop
        File.WriteAllText(Ini, "[BaseDados]" & vbLf & "Servidor=127.0.0.1," & iPorta & vbLf & "Utilizador=sa" & vbLf &
                          "Password=edi" & vbLf & "BaseDados=EDI" & vbLf & "[Diversos]" & vbLf & "Controlo=chave de teste" & vbLf)
    End Sub

    ''' <summary>
    ''' FrmLogin as Program.Main shows it, with this code and password typed and Entrar pressed.
    ''' </summary>
    Public Shared Function Entrar(ByVal sCodigo As String, ByVal sPassword As String, Optional ByVal lMensagens As List(Of String) = Nothing) As FrmLogin
        Dim oLogin As New FrmLogin
        oLogin.PodeSeguir = False
        oLogin.Show()
        oLogin.Tb_Utilizador.Text = sCodigo
        oLogin.Tb_Password.Text = sPassword
        Dim lTextos As List(Of String) = Janelas(Sub() oLogin.Bt_Ok.PerformClick(), AddressOf Aceitar)
        If lMensagens IsNot Nothing Then lMensagens.AddRange(lTextos)
        oLogin.Close()
        Return oLogin
    End Function

    Public Function Consulta(ByVal sSql As String) As DataTable
        Return New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString}.DataTable_Get(sSql)
    End Function

    ''' <summary>
    ''' Runs acção; every window it opens meanwhile (message box, pick list, screen) goes to trata,
    ''' which must close it. Returns the texts of the message boxes, in order.
    ''' </summary>
    Public Shared Function Janelas(ByVal acção As Action, ByVal trata As Action(Of Form)) As List(Of String)
        Dim lAntes As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList()
        Dim lTextos As New List(Of String)
        Dim oRelogio As New Timer With {.Interval = 150}
        AddHandler oRelogio.Tick, Sub()
                                      For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                          If lAntes.Contains(f) OrElse Not f.Visible Then Continue For
                                          lAntes.Add(f)
                                          Dim oTexto = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                          If oTexto IsNot Nothing Then lTextos.Add(oTexto.GetValue(f))
                                          trata(f)
                                      Next
                                  End Sub
        oRelogio.Start()
        Try
            acção()
            Application.DoEvents()
        Finally
            oRelogio.Dispose()
        End Try
        Return lTextos
    End Function

    ''' <summary>
    ''' Answers a message box with OK or Yes.
    ''' </summary>
    Public Shared Sub Aceitar(ByVal f As Form)
        Dim oBotoes = f.GetType().GetField("msgbox_buttons", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        f.DialogResult = If(oBotoes IsNot Nothing AndAlso oBotoes.GetValue(f) = MessageBoxButtons.YesNo, DialogResult.Yes, DialogResult.OK)
    End Sub

    ''' <summary>
    ''' Chooses the row of a pick list whose Código is sCodigo and presses Enter on it.
    ''' </summary>
    Public Shared Function Escolher(ByVal sCodigo As String) As Action(Of Form)
        Return Sub(f)
                   Dim oGrelha = f.Controls.OfType(Of Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl)().First()
                   Dim oRegistos = oGrelha.Table.Records
                   Enumerable.Range(0, oRegistos.Count).Select(Function(i) oRegistos(i)).First(Function(r) r.GetValue("Código") = sCodigo).SetCurrent()
                   GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oGrelha, {New KeyEventArgs(Keys.Enter)})
               End Sub
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        oServidor.Kill()
        oServidor.WaitForExit()
        SqlConnection.ClearAllPools()
        File.Delete(Ficheiro)
    End Sub

End Class
