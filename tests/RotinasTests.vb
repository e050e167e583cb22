''' <summary>
''' The conversions sending uses on the port and the document key, and KillFic, which clears the
''' local file before it is written again.
''' </summary>
Public Class RotinasTests

    <Fact>
    Public Sub TransformaEm_da_zero_ou_vazio_ao_que_nao_converte()
        Assert.Equal(2222, TransformaEmInteiro("2222"))
        Assert.Equal(0, TransformaEmInteiro("porta"))
        Assert.Equal(0, TransformaEmInteiro(DBNull.Value))
        Assert.Equal(2, TransformaEmInteiro(2.5))
        Assert.Equal(4, TransformaEmInteiro(3.5))
        Assert.Equal(0L, TransformaEmLong("99999999999999999999"))
        Assert.Equal("", TransformaEmString(DBNull.Value))
        Assert.Equal(Date.MinValue, TransformaEmData(DBNull.Value))
    End Sub

    <Fact>
    Public Sub KillFic_apaga_o_ficheiro_e_aceita_o_que_falta()
        Dim sFic As String = Path.GetTempFileName()
        KillFic(sFic)
        Assert.False(File.Exists(sFic))
        KillFic(sFic)
    End Sub

End Class
