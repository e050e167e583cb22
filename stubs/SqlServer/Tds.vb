' Stand-in for Microsoft SQL Server (speaking TDS, handing the SQL to SQLite): the TDS types,
' tokens and values it reads and writes.

''' <summary>A result column or a parameter: its TDS type and, for a table column, where it comes from.</summary>
Public Class Col
    Public Name As String
    Public Kind As Byte       ' &H26 INTN, &H68 BITN, &H6D FLTN, &H6F DATETIMN, &HE7 NVARCHAR (others only come in)
    Public Size As Integer    ' value bytes; for NVARCHAR the maximum in bytes, &HFFFF = MAX
    Public Nullable As Boolean = True
    Public Table As String, Base As String, Key As Boolean
End Class

''' <summary>An RPC parameter as the client sent it.</summary>
Public Class Par
    Public Name As String, Output As Boolean, Col As Col, Value As Object
End Class

''' <summary>Builds the tokens of one answer.</summary>
Public Class Buf
    Inherits BinaryWriter
    Public Shared ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}
    Private Shared ReadOnly Epoch As New Date(1900, 1, 1)
    Public LastDone As Integer = -1

    Public Sub New()
        MyBase.New(New MemoryStream())
    End Sub

    ''' <summary>The answer, with "more follows" cleared in its last DONE.</summary>
    Public Function Bytes() As Byte()
        Flush()
        Dim b = CType(BaseStream, MemoryStream).ToArray()
        If LastDone >= 0 Then b(LastDone + 1) = CByte(b(LastDone + 1) And &HFE)
        Return b
    End Function

    Public Sub Txt(s As String)
        Write(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub BVar(s As String)
        Write(CByte(s.Length)) : Txt(s)
    End Sub
    Public Sub UsVar(s As String)
        Write(CUShort(s.Length)) : Txt(s)
    End Sub

    ''' <summary>A token whose body has a 2-byte length before it.</summary>
    Public Sub Tok(t As Byte, body As Buf)
        Dim b = body.Bytes()
        Write(t) : Write(CUShort(b.Length)) : Write(b)
    End Sub

    ''' <summary>DONE (&HFD), DONEPROC (&HFE) or DONEINPROC (&HFF); status 2 error, &H10 count valid.
    ''' Each says "more follows" (1) until Bytes() clears that in the last one.</summary>
    Public Sub Done(tok As Byte, status As Integer, cmd As Integer, count As Long)
        Flush() : LastDone = CInt(BaseStream.Position)
        Write(tok) : Write(CUShort(status Or 1)) : Write(CUShort(cmd)) : Write(count)
    End Sub

    Public Sub Err(number As Integer, msg As String)
        Dim b As New Buf
        b.Write(number) : b.Write(CByte(1)) : b.Write(CByte(16)) : b.UsVar(msg) : b.BVar("EDI") : b.BVar("") : b.Write(1)
        Tok(&HAA, b)
    End Sub

    Public Sub EnvTxt(type As Byte, nv As String, ov As String)
        Dim b As New Buf
        b.Write(type) : b.BVar(nv) : b.BVar(ov)
        Tok(&HE3, b)
    End Sub
    Public Sub EnvBin(type As Byte, nv As Byte(), ov As Byte())
        Dim b As New Buf
        b.Write(type) : b.Write(CByte(nv.Length)) : b.Write(nv) : b.Write(CByte(ov.Length)) : b.Write(ov)
        Tok(&HE3, b)
    End Sub

    ''' <summary>The fixed-length type SQL Server sends for a NOT NULL column of a nullable kind, or 0.</summary>
    Private Shared Function Fixed(c As Col) As Byte
        If c.Nullable Then Return 0
        Select Case c.Kind
            Case &H26 : Return CByte(If(c.Size = 8, &H7F, &H30 + Array.IndexOf({1, 2, 4}, c.Size) * 4))  ' INT1 INT2 INT4 INT8
            Case &H68 : Return &H32     ' BIT
            Case &H6D : Return &H3E     ' FLT8
            Case &H6F : Return &H3D     ' DATETIME
        End Select
        Return 0
    End Function

    Public Sub TypeInfo(c As Col)
        If Fixed(c) <> 0 Then Write(Fixed(c)) : Return
        Write(c.Kind)
        If c.Kind = &HE7 Then Write(CUShort(c.Size)) : Write(Collation) Else Write(CByte(c.Size))
    End Sub

    ''' <summary>COLMETADATA, then TABNAME and COLINFO when the client asked for browse information.</summary>
    Public Sub Columns(cols As List(Of Col), browse As Boolean)
        Write(CByte(&H81)) : Write(CUShort(cols.Count))
        For Each c In cols
            Write(0) : Write(CUShort(If(c.Nullable, 1, 0) Or If(c.Table Is Nothing, 0, 8))) : TypeInfo(c) : BVar(c.Name)
        Next
        If Not browse Then Return
        Dim tables = cols.Where(Function(c) c.Table IsNot Nothing).Select(Function(c) c.Table).Distinct(StringComparer.OrdinalIgnoreCase).ToList()
        Dim tn As New Buf, ci As New Buf
        For Each t In tables
            tn.Write(CByte(1)) : tn.UsVar(t)
        Next
        For i = 0 To cols.Count - 1
            Dim c = cols(i), n = tables.FindIndex(Function(t) String.Equals(t, c.Table, StringComparison.OrdinalIgnoreCase)) + 1
            Dim status = If(n = 0, 4, 0) Or If(c.Key, 8, 0) Or If(n > 0 AndAlso c.Base <> c.Name, &H20, 0)
            ci.Write(CByte(i + 1)) : ci.Write(CByte(n)) : ci.Write(CByte(status))
            If (status And &H20) <> 0 Then ci.BVar(c.Base)
        Next
        Tok(&HA4, tn) : Tok(&HA5, ci)
    End Sub

    Public Sub Row(cols As List(Of Col), values As Object())
        Write(CByte(&HD1))
        For i = 0 To cols.Count - 1
            Value(cols(i), values(i))
        Next
    End Sub

    ''' <summary>RETURNVALUE of an output parameter, typed as it came in.</summary>
    Public Sub RetVal(ordinal As Integer, p As Par, v As Object)
        Write(CByte(&HAC)) : Write(CUShort(ordinal)) : BVar(p.Name) : Write(CByte(1)) : Write(0) : Write(CUShort(0))
        TypeInfo(p.Col) : Value(p.Col, v)
    End Sub

    Public Sub Value(c As Col, v As Object)
        Dim isNull = v Is Nothing OrElse TypeOf v Is DBNull
        If c.Kind = &HE7 Then
            If isNull Then
                If c.Size = &HFFFF Then Write(-1L) Else Write(&HFFFFUS)
                Return
            End If
            Dim s = Text(v)
            If c.Size <> &HFFFF AndAlso s.Length * 2 > c.Size Then s = s.Substring(0, c.Size \ 2)
            Dim b = Encoding.Unicode.GetBytes(s)
            If c.Size <> &HFFFF Then Write(CUShort(b.Length)) : Write(b) : Return
            Write(CLng(b.Length))
            If b.Length > 0 Then Write(b.Length) : Write(b)
            Write(0)
            Return
        End If
        Dim bytes As Byte() = Nothing
        If Not isNull Then
            Try
                Select Case c.Kind
                    Case &H26 : bytes = BitConverter.GetBytes(Convert.ToInt64(v, CultureInfo.InvariantCulture)).Take(c.Size).ToArray()
                    Case &H68 : bytes = {CByte(If(If(TypeOf v Is String, Boolean.Parse(CStr(v)), Convert.ToDouble(v) <> 0), 1, 0))}
                    Case &H6D : bytes = BitConverter.GetBytes(Convert.ToDouble(v, CultureInfo.InvariantCulture))
                    Case &H6F
                        Dim d = If(TypeOf v Is Date, CDate(v), Date.Parse(CStr(v), CultureInfo.InvariantCulture))
                        bytes = BitConverter.GetBytes(CInt((d.Date - Epoch).TotalDays)).Concat(
                                BitConverter.GetBytes(CInt(Math.Round(d.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond)))).ToArray()
                End Select
            Catch
                bytes = Nothing   ' a value SQLite holds that does not fit the declared type goes as NULL
            End Try
        End If
        If Fixed(c) <> 0 Then
            Write(If(bytes, New Byte(c.Size - 1) {}))
        ElseIf bytes Is Nothing Then
            Write(CByte(0))
        Else
            Write(CByte(bytes.Length)) : Write(bytes)
        End If
    End Sub

    Public Shared Function Text(v As Object) As String
        If TypeOf v Is Double Then Return CDbl(v).ToString("R", CultureInfo.InvariantCulture)
        If TypeOf v Is Byte() Then Return Convert.ToHexString(CType(v, Byte()))
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function
End Class

''' <summary>Reads a client message: counts, text and RPC parameters.</summary>
Public Class Rd
    Public ReadOnly B As Byte()
    Public P As Integer

    Public Sub New(data As Byte(), start As Integer)
        B = data : P = start
    End Sub
    Public Function U8() As Byte
        P += 1 : Return B(P - 1)
    End Function
    Public Function U16() As Integer
        P += 2 : Return BitConverter.ToUInt16(B, P - 2)
    End Function
    Public Function I32() As Integer
        P += 4 : Return BitConverter.ToInt32(B, P - 4)
    End Function
    Public Function I64() As Long
        P += 8 : Return BitConverter.ToInt64(B, P - 8)
    End Function
    Public Function Bytes(n As Integer) As Byte()
        P += n : Return B.AsSpan(P - n, n).ToArray()
    End Function
    Public Function Txt(chars As Integer) As String
        P += chars * 2 : Return Encoding.Unicode.GetString(B, P - chars * 2, chars * 2)
    End Function

    ''' <summary>Name, status, TYPE_INFO and value of one RPC parameter.</summary>
    Public Function Param() As Par
        Dim p As New Par With {.Name = Txt(U8()), .Output = (U8() And 1) <> 0}
        Dim c As New Col With {.Name = p.Name, .Kind = U8()}
        p.Col = c
        Select Case c.Kind
            Case &H26, &H68, &H6D, &H6F, &H6E   ' INTN BITN FLTN DATETIMN MONEYN
                c.Size = U8()
                Dim n = U8()
                If n = 0 Then Return p
                Select Case c.Kind
                    Case &H26 : p.Value = If(n = 1, U8(), If(n = 2, CLng(BitConverter.ToInt16(Bytes(2), 0)), If(n = 4, I32(), I64())))
                    Case &H68 : p.Value = U8() <> 0
                    Case &H6D : p.Value = If(n = 4, CDbl(BitConverter.ToSingle(Bytes(4), 0)), BitConverter.ToDouble(Bytes(8), 0))
                    Case &H6E : p.Value = If(n = 4, I32() / 10000D, ((CLng(I32()) << 32) Or (I32() And &HFFFFFFFFL)) / 10000D)
                    Case Else
                        Dim day = If(n = 4, U16(), I32()), part = If(n = 4, U16() * 60L * 300, CLng(I32()))
                        p.Value = New Date(1900, 1, 1).AddDays(day).AddTicks(part * TimeSpan.TicksPerSecond \ 300)
                End Select
            Case &H6A, &H6C                     ' DECIMALN NUMERICN
                c.Size = U8() : U8()
                Dim scale = U8(), n = U8()
                If n = 0 Then Return p
                Dim positive = U8() = 1
                Dim d = CDec(New Numerics.BigInteger(Bytes(n - 1).Concat({CByte(0)}).ToArray())) / CDec(Math.Pow(10, scale))
                p.Value = If(positive, d, -d)
            Case &HE7, &HEF                     ' NVARCHAR NCHAR
                c.Size = U16() : Bytes(5)
                If c.Size <> &HFFFF Then
                    Dim n = U16()
                    If n <> &HFFFF Then p.Value = Txt(n \ 2)
                ElseIf I64() <> -1 Then         ' PLP chunks
                    Dim sb As New StringBuilder
                    Do
                        Dim n = I32()
                        If n = 0 Then Exit Do
                        sb.Append(Txt(n \ 2))
                    Loop
                    p.Value = sb.ToString()
                End If
            Case &H63                           ' NTEXT
                c.Size = I32() : Bytes(5)
                Dim n = I32()
                If n <> -1 Then p.Value = Txt(n \ 2)
            Case Else
                Throw New NotSupportedException("parameter type 0x" & c.Kind.ToString("X2"))
        End Select
        Return p
    End Function
End Class
