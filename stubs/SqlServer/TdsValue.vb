' Stands in for Microsoft SQL Server: the TDS encoding of parameter values (read) and of result columns (written).
Imports System.Globalization
Imports System.IO
Imports System.Numerics
Imports System.Text

''' <summary>
''' Encodes and decodes values in SQL Server's TDS wire format. Read takes an RPC parameter's
''' TYPE_INFO and value and moves pos past both. Write emits one column value of a ROW token. SQL
''' Server accepts every TDS parameter type, but this stub's Read throws error 50000 for any type
''' code outside its Select list.
''' </summary>
Friend Enum Col
    Int
    BigInt
    Bit
    Float
    Dec
    DateTime
    Text
    Binary
End Enum

Friend Module TdsValue
    Private ReadOnly Day0 As New Date(1900, 1, 1)

    Private Function Slice(b As Byte(), pos As Integer, n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Array.Copy(b, pos, r, 0, n)
        Return r
    End Function

    ' Reads an RPC parameter's TYPE_INFO and value at pos.
    Public Function Read(b As Byte(), ByRef pos As Integer) As Object
        Dim t = b(pos), len = 0, scale As Byte = 0
        pos += 1
        Select Case t
            Case &H30, &H32 : len = 1
            Case &H34 : len = 2
            Case &H38, &H3A, &H3B, &H7A : len = 4
            Case &H3C, &H3D, &H3E, &H7F : len = 8
            Case &H24, &H26, &H68, &H6D, &H6E, &H6F : len = b(pos + 1) : pos += 2
            Case &H6A, &H6C : scale = b(pos + 2) : len = b(pos + 3) : pos += 4
            Case &HA5, &HAD, &HA7, &HAF, &HE7, &HEF
                Dim max = BitConverter.ToUInt16(b, pos)
                pos += If(t = &HA5 OrElse t = &HAD, 2, 7)
                Dim data As Byte() = Nothing
                If max = &HFFFF Then
                    If BitConverter.ToUInt64(b, pos) = ULong.MaxValue Then
                        pos += 8
                    Else
                        pos += 8
                        Dim m As New MemoryStream
                        Do
                            Dim n = BitConverter.ToInt32(b, pos) : pos += 4
                            If n = 0 Then Exit Do
                            m.Write(b, pos, n) : pos += n
                        Loop
                        data = m.ToArray()
                    End If
                Else
                    Dim n = BitConverter.ToUInt16(b, pos) : pos += 2
                    If n <> &HFFFF Then data = Slice(b, pos, n) : pos += n
                End If
                If data Is Nothing Then Return DBNull.Value
                If t = &HA5 OrElse t = &HAD Then Return data
                Return If(t >= &HE7, Encoding.Unicode.GetString(data), Encoding.Latin1.GetString(data))
            Case Else
                Throw New SqlServerError(50000, "Parameter type 0x" & t.ToString("X2") & " is not supported here.")
        End Select
        If len = 0 Then Return DBNull.Value
        Dim v = Slice(b, pos, len)
        pos += len
        Select Case t
            Case &H32, &H68 : Return v(0) <> 0
            Case &H3B, &H3E, &H6D : Return If(len = 4, CDbl(BitConverter.ToSingle(v, 0)), BitConverter.ToDouble(v, 0))
            Case &H3C, &H7A, &H6E
                Return If(len = 4, BitConverter.ToInt32(v, 0), (CLng(BitConverter.ToInt32(v, 0)) << 32) Or BitConverter.ToUInt32(v, 4)) / 10000D
            Case &H3A, &H3D, &H6F
                If len = 4 Then Return Day0.AddDays(BitConverter.ToUInt16(v, 0)).AddMinutes(BitConverter.ToUInt16(v, 2))
                Return Day0.AddDays(BitConverter.ToInt32(v, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(v, 4) * 10 / 3.0))
            Case &H6A, &H6C
                Return New Decimal(BitConverter.ToInt32(v, 1), BitConverter.ToInt32(v, 5), BitConverter.ToInt32(v, 9), v(0) = 0, scale)
            Case &H24 : Return New Guid(v).ToString()
            Case Else
                Select Case len
                    Case 1 : Return CInt(v(0))
                    Case 2 : Return CInt(BitConverter.ToInt16(v, 0))
                    Case 4 : Return BitConverter.ToInt32(v, 0)
                    Case Else : Return BitConverter.ToInt64(v, 0)
                End Select
        End Select
    End Function

    Public Function Text(v As Object) As String
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    ' A string handed to a date or number parameter is taken as SQL Server (us_english) takes it.
    Public Function AsSqlServerWould(v As Object, dataType As String) As Object
        If Not TypeOf v Is String Then Return v
        Dim s = CStr(v).Trim(), d As Date
        Select Case dataType
            Case "datetime", "date", "timestamp"
                If s = "" Then Return Day0
                If Date.TryParse(s, CultureInfo.GetCultureInfo("en-US"), DateTimeStyles.None, d) Then Return d
            Case "int", "bigint", "smallint", "tinyint", "mediumint", "decimal", "double", "float"
                If s = "" Then Return 0
        End Select
        Return v
    End Function

    Private Sub Plp(w As BinaryWriter, data As Byte())
        w.Write(CLng(data.Length))
        If data.Length > 0 Then w.Write(data.Length) : w.Write(data)
        w.Write(0)
    End Sub

    ' Writes one column value of a ROW token.
    Public Sub Write(w As BinaryWriter, kind As Col, size As Integer, scale As Byte, v As Object)
        If kind = Col.DateTime AndAlso Date.MinValue.Equals(v) Then v = Day0 ' the zero date that '' became
        ' This stub sends a datetime before 1753 as NULL. SQL Server's datetime type cannot hold
        ' such a date, so SQL Server fails the conversion with an error instead of returning NULL.
        If v Is Nothing OrElse (kind = Col.DateTime AndAlso CDate(v) < New Date(1753, 1, 1)) Then
            Select Case kind
                Case Col.Text, Col.Binary
                    If size = &HFFFF Then w.Write(ULong.MaxValue) Else w.Write(UShort.MaxValue)
                Case Else : w.Write(CByte(0))
            End Select
            Return
        End If
        Select Case kind
            Case Col.Int : w.Write(CByte(4)) : w.Write(Convert.ToInt32(v))
            Case Col.BigInt : w.Write(CByte(8)) : w.Write(Convert.ToInt64(v))
            Case Col.Bit : w.Write(CByte(1)) : w.Write(CByte(If(Convert.ToBoolean(v), 1, 0)))
            Case Col.Float : w.Write(CByte(8)) : w.Write(Convert.ToDouble(v))
            Case Col.Dec
                Dim d = Decimal.Round(CDec(v), scale)
                Dim bits = Decimal.GetBits(d)
                Dim m = (New BigInteger(CUInt(bits(2) And &HFFFFFFFFL)) << 64) Or (New BigInteger(CUInt(bits(1) And &HFFFFFFFFL)) << 32) Or New BigInteger(CUInt(bits(0) And &HFFFFFFFFL))
                m *= BigInteger.Pow(10, scale - ((bits(3) >> 16) And 255))
                Dim mb(15) As Byte
                Dim raw = m.ToByteArray()
                Array.Copy(raw, mb, Math.Min(16, raw.Length))
                w.Write(CByte(17)) : w.Write(CByte(If(d < 0, 0, 1))) : w.Write(mb)
            Case Col.DateTime
                Dim d = CDate(v)
                Dim ticks = CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                Dim days = CInt((d.Date - Day0).TotalDays)
                If ticks >= 25920000 Then ticks = 0 : days += 1
                w.Write(CByte(8)) : w.Write(days) : w.Write(CUInt(ticks))
            Case Else
                Dim data = If(kind = Col.Binary, CType(v, Byte()), Encoding.Unicode.GetBytes(Text(v)))
                If size = &HFFFF Then Plp(w, data) Else w.Write(CUShort(data.Length)) : w.Write(data)
        End Select
    End Sub
End Module
