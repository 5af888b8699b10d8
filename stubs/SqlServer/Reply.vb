' Part of the stand-in SQL Server (see Program.vb): the TDS tokens of a reply, sent in packets.
Friend Class Reply
    Private Const PacketSize As Integer = 4096
    Private ReadOnly buffer As New MemoryStream
    Private ReadOnly writer As New BinaryWriter(buffer)

    Public Sub Bytes(ParamArray ByVal values As Byte())
        writer.Write(values)
    End Sub

    Private Sub ByteText(ByVal text As String)
        writer.Write(CByte(text.Length))
        writer.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    ''' <summary>
    ''' Always names the same program and sends fixed version bytes, and no ENVCHANGE token follows.
    ''' SQL Server reports its own name and version, and on login it also sends database, language
    ''' and packet-size changes.
    ''' </summary>
    Public Sub LoginAck()
        Dim name As String = "Stand-in SQL Server"
        writer.Write(CByte(&HAD))
        writer.Write(CUShort(10 + 2 * name.Length))
        Bytes(1, &H74, 0, 0, 4)
        ByteText(name)
        Bytes(8, 0, 0, 0)
    End Sub

    Public Sub Done(ByVal status As UShort, ByVal rows As Long)
        writer.Write(CByte(&HFD))
        writer.Write(status)
        writer.Write(CUShort(&HC1))
        writer.Write(rows)
    End Sub

    Public Sub ErrorMessage(ByVal message As String)
        Dim server As String = Environment.MachineName
        writer.Write(CByte(&HAA))
        writer.Write(CUShort(4 + 1 + 1 + 2 + 2 * message.Length + 1 + 2 * server.Length + 1 + 4))
        writer.Write(50000)
        Bytes(1, 16)
        writer.Write(CUShort(message.Length))
        writer.Write(Encoding.Unicode.GetBytes(message))
        ByteText(server)
        ByteText("")
        writer.Write(1)
    End Sub

    ''' <summary>
    ''' One result set: whole numbers go as bigint, other numbers as float, blobs as varbinary(max)
    ''' and all else as nvarchar(max).
    ''' </summary>
    Public Sub Result(ByVal reader As SqliteDataReader)
        Dim rows As New List(Of Object())
        While reader.Read()
            Dim values(reader.FieldCount - 1) As Object
            reader.GetValues(values)
            rows.Add(values)
        End While

        Dim kinds(reader.FieldCount - 1) As Char
        writer.Write(CByte(&H81))
        writer.Write(CUShort(reader.FieldCount))
        For column As Integer = 0 To reader.FieldCount - 1
            kinds(column) = ColumnKind(rows, column)
            writer.Write(0UI)
            writer.Write(CUShort(1))
            Select Case kinds(column)
                Case "i"c : Bytes(&H26, 8)
                Case "f"c : Bytes(&H6D, 8)
                Case "b"c : Bytes(&HA5, &HFF, &HFF)
                Case Else : Bytes(&HE7, &HFF, &HFF, 9, 4, &HD0, 0, &H34)
            End Select
            ByteText(reader.GetName(column))
        Next

        For Each values As Object() In rows
            writer.Write(CByte(&HD1))
            For column As Integer = 0 To values.Length - 1
                Dim value As Object = values(column)
                If kinds(column) = "i"c Or kinds(column) = "f"c Then
                    If IsDBNull(value) Then
                        writer.Write(CByte(0))
                    Else
                        writer.Write(CByte(8))
                        If kinds(column) = "i"c Then writer.Write(Convert.ToInt64(value)) Else writer.Write(Convert.ToDouble(value))
                    End If
                ElseIf IsDBNull(value) Then
                    writer.Write(ULong.MaxValue)
                Else
                    Dim data As Byte() = If(kinds(column) = "b"c, CType(value, Byte()), _
                        Encoding.Unicode.GetBytes(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)))
                    writer.Write(CULng(data.Length))
                    If data.Length > 0 Then
                        writer.Write(data.Length)
                        writer.Write(data)
                    End If
                    writer.Write(0)
                End If
            Next
        Next
        Done(&H11, rows.Count)
    End Sub

    ''' <summary>
    ''' Column types come from the values returned, not from declared types. SELECT 1 is sent as
    ''' bigint, which the client reads as Int64, where SQL Server sends int. A column with only
    ''' NULLs, or with no rows, becomes nvarchar(max).
    ''' </summary>
    Private Shared Function ColumnKind(ByVal rows As List(Of Object()), ByVal column As Integer) As Char
        Dim kind As Char = Nothing
        For Each values As Object() In rows
            Dim valueKind As Char
            Select Case Type.GetTypeCode(values(column).GetType())
                Case TypeCode.DBNull : Continue For
                Case TypeCode.Int64, TypeCode.Int32, TypeCode.Int16, TypeCode.Byte, TypeCode.Boolean : valueKind = "i"c
                Case TypeCode.Double, TypeCode.Single : valueKind = "f"c
                Case Else : valueKind = If(TypeOf values(column) Is Byte(), "b"c, "s"c)
            End Select
            If kind = Nothing OrElse kind = valueKind Then
                kind = valueKind
            ElseIf "if".Contains(kind) And "if".Contains(valueKind) Then
                kind = "f"c
            Else
                Return "s"c
            End If
        Next
        Return If(kind = Nothing, "s"c, kind)
    End Function

    ''' <summary>Sends the reply in packets of type 4, the last one marked end of message.</summary>
    Public Sub Send(ByVal stream As Stream)
        Dim data As Byte() = buffer.ToArray()
        Dim offset As Integer = 0
        Dim packet As Byte = 1
        Do
            Dim size As Integer = Math.Min(PacketSize - 8, data.Length - offset)
            Dim last As Boolean = offset + size = data.Length
            Dim total As Integer = size + 8
            stream.Write(New Byte() {4, CByte(If(last, 1, 0)), CByte(total \ 256), CByte(total Mod 256), 0, 0, packet, 0}, 0, 8)
            stream.Write(data, offset, size)
            offset += size
            packet = CByte((packet + 1) Mod 256)
        Loop Until offset = data.Length
    End Sub
End Class
