' Stand-in for SQL Server: one client connection speaking TDS 7.4 (MS-TDS) the way Mono's
' System.Data.SqlClient does. PRELOGIN answers encryption NOT_SUP (no TLS) and MARS off (the client
' then sends plain TDS, no SMP headers), LOGIN7 checks USER/PASSWORD when set, RPC runs a stored
' procedure by name with its typed parameters, SQL_BATCH runs plain SQL. Results go back as
' COLMETADATA, ROW and DONE tokens; failures as ERROR tokens.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

Public Class TdsSession
    Private Const TYPE_INTN As Byte = &H26, TYPE_FLTN As Byte = &H6D, TYPE_MONEYN As Byte = &H6E
    Private Const TYPE_NVARCHAR As Byte = &HE7, TYPE_VARBINARY As Byte = &HA5
    ' SQL_Latin1_General_CP1_CI_AS: LCID 0x0409, flags 0xD0, sort id 52.
    Private Shared ReadOnly Collation() As Byte = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly Ansi As Encoding = Encoding.GetEncoding(1252)

    Private ReadOnly m_oClient As TcpClient
    Private ReadOnly m_oStream As NetworkStream
    Private ReadOnly m_oEngine As SqlEngine
    Private ReadOnly m_sUser, m_sPwd As String
    Private m_iPacketSize As Integer = 4096

    Public Sub New(ByVal oClient As TcpClient, ByVal oEngine As SqlEngine, ByVal sUser As String, ByVal sPwd As String)
        m_oClient = oClient
        m_oStream = oClient.GetStream()
        m_oEngine = oEngine
        m_sUser = sUser
        m_sPwd = sPwd
    End Sub

    Public Sub Run()
        Try
            Do
                Dim iType As Byte
                Dim bMsg() As Byte = ReadMessage(iType)
                If bMsg Is Nothing Then Exit Do
                Select Case iType
                    Case &H12 : SendPreLogin()
                    Case &H10 : If Not Login(bMsg) Then Exit Do
                    Case &H3 : Execute(bMsg, True)
                    Case &H1 : Execute(bMsg, False)
                    ' Each request is answered in full before the next message is read, so an
                    ' attention cancels nothing, where SQL Server stops the running request.
                    Case &H6 ' attention: acknowledge
                        Dim w As New BinaryWriter(New MemoryStream)
                        WriteDone(w, &HFD, &H20, 0)
                        Send(w)
                    ' A begin, commit or rollback changes nothing here, since SqlEngine commits
                    ' every batch and procedure on its own; SQL Server would honour it.
                    Case Else ' transaction manager and the rest: accepted, nothing done
                        Dim w As New BinaryWriter(New MemoryStream)
                        WriteDone(w, &HFD, 0, 0)
                        Send(w)
                End Select
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        Finally
            m_oClient.Close()
        End Try
    End Sub

#Region "Packets"
    ''' <summary>Reads the packets of one message (until the EOM status bit); Nothing when the client closed.</summary>
    Private Function ReadMessage(ByRef iType As Byte) As Byte()
        Dim oMsg As New MemoryStream
        Do
            Dim bHdr() As Byte = ReadExact(8)
            If bHdr Is Nothing Then Return Nothing
            iType = bHdr(0)
            Dim iLen As Integer = (CInt(bHdr(2)) << 8) Or bHdr(3)
            Dim bBody() As Byte = ReadExact(iLen - 8)
            If bBody Is Nothing Then Return Nothing
            oMsg.Write(bBody, 0, bBody.Length)
            If (bHdr(1) And 1) = 1 Then Return oMsg.ToArray()
        Loop
    End Function

    Private Function ReadExact(ByVal iCount As Integer) As Byte()
        Dim b(iCount - 1) As Byte
        Dim iDone As Integer = 0
        While iDone < iCount
            Dim n As Integer = m_oStream.Read(b, iDone, iCount - iDone)
            If n <= 0 Then Return Nothing
            iDone += n
        End While
        Return b
    End Function

    ''' <summary>Sends the writer's bytes as a tabular-result message split into packets.</summary>
    Private Sub Send(ByVal w As BinaryWriter, Optional ByVal iType As Byte = 4)
        Dim bData() As Byte = CType(w.BaseStream, MemoryStream).ToArray()
        Dim iChunk As Integer = m_iPacketSize - 8
        Dim iPos As Integer = 0
        Dim iPacket As Integer = 1
        Do
            Dim n As Integer = Math.Min(iChunk, bData.Length - iPos)
            Dim bLast As Boolean = iPos + n >= bData.Length
            Dim bPkt(n + 7) As Byte
            bPkt(0) = iType
            bPkt(1) = CByte(If(bLast, 1, 0))
            bPkt(2) = CByte((n + 8) >> 8) : bPkt(3) = CByte((n + 8) And &HFF)
            ' Bytes 4 and 5 are the SPID, so every connection reports 51, where SQL Server gives
            ' each its own.
            bPkt(5) = 51
            bPkt(6) = CByte(iPacket And &HFF)
            Array.Copy(bData, iPos, bPkt, 8, n)
            m_oStream.Write(bPkt, 0, bPkt.Length)
            iPos += n
            iPacket += 1
            If bLast Then Exit Do
        Loop
    End Sub
#End Region

#Region "Login"
    Private Sub SendPreLogin()
        ' Options: VERSION (15.0.2000), ENCRYPTION = NOT_SUP, INSTOPT = 0, MARS = 0, terminator.
        Dim bData() As Byte = {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                               15, 0, 7, &HD0, 0, 0, 2, 0, 0}
        Dim w As New BinaryWriter(New MemoryStream)
        w.Write(bData)
        Send(w)
    End Sub

    Private Function Login(ByVal b() As Byte) As Boolean
        Dim iPacket As Integer = BitConverter.ToInt32(b, 8)
        If iPacket >= 512 AndAlso iPacket <= 32767 Then m_iPacketSize = iPacket
        Dim sUser As String = LoginString(b, 40, False)
        Dim sPwd As String = LoginString(b, 44, True)
        Dim sDb As String = LoginString(b, 68, False)
        Dim w As New BinaryWriter(New MemoryStream)
        ' With USER empty any name and password log in, where SQL Server checks every login.
        If m_sUser <> "" AndAlso (sUser <> m_sUser OrElse sPwd <> m_sPwd) Then
            WriteError(w, 18456, 14, "Login failed for user '" & sUser & "'.")
            WriteDone(w, &HFD, 2, 0)
            Send(w)
            Return False
        End If
        ' LOGINACK: interface 1, TDS 7.4 (big-endian), program name, program version 15.0.2000.
        Dim sProg As String = "Microsoft SQL Server"
        w.Write(CByte(&HAD))
        w.Write(CUShort(1 + 4 + 1 + sProg.Length * 2 + 4))
        w.Write(CByte(1))
        w.Write(New Byte() {&H74, 0, 0, 4})
        WriteBVarChar(w, sProg)
        w.Write(New Byte() {15, 0, 7, &HD0})
        WriteEnvString(w, 1, If(sDb = "", "master", sDb), "master")
        ' Collation (type 7): new value 5 bytes, old value empty.
        w.Write(CByte(&HE3)) : w.Write(CUShort(1 + 1 + 5 + 1)) : w.Write(CByte(7))
        w.Write(CByte(5)) : w.Write(Collation) : w.Write(CByte(0))
        WriteEnvString(w, 4, m_iPacketSize.ToString, m_iPacketSize.ToString)
        WriteDone(w, &HFD, 0, 0)
        Send(w)
        Return True
    End Function

    ''' <summary>A LOGIN7 string from its offset/length pair at iAt; passwords are un-scrambled (XOR 0xA5, then nibbles swapped).</summary>
    Private Shared Function LoginString(ByVal b() As Byte, ByVal iAt As Integer, ByVal bPassword As Boolean) As String
        Dim iOff As Integer = BitConverter.ToUInt16(b, iAt)
        Dim iLen As Integer = BitConverter.ToUInt16(b, iAt + 2) * 2
        Dim bStr(iLen - 1) As Byte
        Array.Copy(b, iOff, bStr, 0, iLen)
        If bPassword Then
            For i As Integer = 0 To iLen - 1
                Dim x As Integer = bStr(i) Xor &HA5
                bStr(i) = CByte(((x And &HF) << 4) Or (x >> 4))
            Next
        End If
        Return Encoding.Unicode.GetString(bStr)
    End Function

    Private Shared Sub WriteEnvString(ByVal w As BinaryWriter, ByVal iType As Byte, ByVal sNew As String, ByVal sOld As String)
        w.Write(CByte(&HE3))
        w.Write(CUShort(1 + 1 + sNew.Length * 2 + 1 + sOld.Length * 2))
        w.Write(iType)
        WriteBVarChar(w, sNew)
        WriteBVarChar(w, sOld)
    End Sub
#End Region

#Region "Requests"
    ''' <summary>Runs an RPC message (one or more procedure calls) or a SQL batch and sends the results.</summary>
    Private Sub Execute(ByVal b() As Byte, ByVal bRpc As Boolean)
        Dim r As New BinaryReader(New MemoryStream(b))
        Dim w As New BinaryWriter(New MemoryStream)
        ' ALL_HEADERS: total length includes its own 4 bytes.
        Dim iHeaders As Integer = r.ReadInt32()
        r.BaseStream.Position = iHeaders
        Try
            If Not bRpc Then
                Dim sSQL As String = Encoding.Unicode.GetString(r.ReadBytes(CInt(b.Length - iHeaders)))
                ' The batch runs as SQLite SQL, so T-SQL that SQLite rejects fails with error
                ' 50000.
                WriteResults(w, m_oEngine.RunBatch(sSQL), False, True)
            Else
                Do
                    Dim sProc As String
                    Dim iNameLen As Integer = r.ReadUInt16()
                    If iNameLen = &HFFFF Then
                        ' A call by procedure ID, such as 10 for sp_executesql, is looked up as
                        ' procs/#10.sql rather than run as SQL Server's built-in procedure.
                        sProc = "#" & r.ReadUInt16()
                    Else
                        sProc = Encoding.Unicode.GetString(r.ReadBytes(iNameLen * 2))
                    End If
                    r.ReadUInt16() ' option flags
                    Dim htParams As New Dictionary(Of String, Object)
                    While r.BaseStream.Position < b.Length AndAlso b(CInt(r.BaseStream.Position)) <> &HFF AndAlso b(CInt(r.BaseStream.Position)) <> &H80
                        Dim sName As String = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
                        ' The output flag is ignored and no RETURNVALUE token is ever sent, so
                        ' output parameters get no value from the server, unlike SQL Server.
                        r.ReadByte() ' status flags
                        htParams(SqlEngine.ParamKey(sName)) = ReadParamValue(r)
                    End While
                    Dim bMore As Boolean = r.BaseStream.Position < b.Length
                    WriteResults(w, m_oEngine.RunProc(sProc, htParams), True, Not bMore)
                    If Not bMore Then Exit Do
                    r.ReadByte() ' batch separator
                Loop
            End If
        Catch ex As Exception
            Dim iNumber As Integer = If(TypeOf ex Is SqlStandInException, CType(ex, SqlStandInException).Number, 50000)
            WriteError(w, iNumber, 16, ex.Message)
            WriteDone(w, If(bRpc, &HFE, &HFD), 2, 0)
        End Try
        Send(w)
    End Sub

    ''' <summary>Reads TYPE_INFO and the value of one RPC parameter.</summary>
    Private Shared Function ReadParamValue(ByVal r As BinaryReader) As Object
        Dim iType As Byte = r.ReadByte()
        Select Case iType
            Case &H30 : Return CInt(r.ReadByte())                 ' INT1
            Case &H32 : Return CInt(r.ReadByte())                 ' BIT
            Case &H34 : Return CInt(r.ReadInt16())                ' INT2
            Case &H38 : Return r.ReadInt32()                      ' INT4
            Case &H7F : Return r.ReadInt64()                      ' INT8
            Case &H3B : Return CDbl(r.ReadSingle())               ' FLT4
            Case &H3E : Return r.ReadDouble()                     ' FLT8
            Case &H7A : Return r.ReadInt32() / 10000D             ' MONEY4
            Case &H3C : Return ReadMoney8(r)                      ' MONEY
            Case &H26, &H68, &H6D, &H6E, &H6A, &H6C, &H24        ' INTN BITN FLTN MONEYN DECIMALN NUMERICN GUID
                r.ReadByte()
                Dim iScale As Integer = 0
                If iType = &H6A OrElse iType = &H6C Then r.ReadByte() : iScale = r.ReadByte()
                Dim iLen As Integer = r.ReadByte()
                If iLen = 0 Then Return Nothing
                Select Case iType
                    Case &H6D : Return If(iLen = 4, CDbl(r.ReadSingle()), r.ReadDouble())
                    Case &H6E : Return If(iLen = 4, r.ReadInt32() / 10000D, ReadMoney8(r))
                    Case &H6A, &H6C
                        Dim bNeg As Boolean = r.ReadByte() = 0
                        Dim bMag(15) As Byte
                        r.Read(bMag, 0, iLen - 1)
                        Return New Decimal(BitConverter.ToInt32(bMag, 0), BitConverter.ToInt32(bMag, 4), BitConverter.ToInt32(bMag, 8), bNeg, CByte(iScale))
                    Case &H24 : Return New Guid(r.ReadBytes(16)).ToString
                    Case Else
                        Select Case iLen
                            Case 1 : Return CInt(r.ReadByte())
                            Case 2 : Return CInt(r.ReadInt16())
                            Case 4 : Return r.ReadInt32()
                            Case Else : Return r.ReadInt64()
                        End Select
                End Select
            Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD          ' (N)VARCHAR, (N)CHAR, VARBINARY, BINARY
                Dim iMax As Integer = r.ReadUInt16()
                ' These five bytes are the collation, and they are skipped: VARCHAR, CHAR and TEXT
                ' are always decoded as code page 1252, not by that collation as SQL Server does.
                If iType <> &HA5 AndAlso iType <> &HAD Then r.ReadBytes(5)
                Dim bData() As Byte
                If iMax = &HFFFF Then
                    bData = ReadPlp(r)
                Else
                    Dim iLen As Integer = r.ReadUInt16()
                    bData = If(iLen = &HFFFF, Nothing, r.ReadBytes(iLen))
                End If
                If bData Is Nothing Then Return Nothing
                Select Case iType
                    Case &HA7 : Return Ansi.GetString(bData)
                    Case &HAF : Return Ansi.GetString(bData).TrimEnd()
                    Case &HE7 : Return Encoding.Unicode.GetString(bData)
                    Case &HEF : Return Encoding.Unicode.GetString(bData).TrimEnd()
                    Case Else : Return bData
                End Select
            Case &H22, &H23, &H63                             ' IMAGE, TEXT, NTEXT
                r.ReadInt32()
                If iType <> &H22 Then r.ReadBytes(5)
                Dim iLen As Integer = r.ReadInt32()
                If iLen = -1 Then Return Nothing
                Dim bData() As Byte = r.ReadBytes(iLen)
                Select Case iType
                    Case &H23 : Return Ansi.GetString(bData)
                    Case &H63 : Return Encoding.Unicode.GetString(bData)
                    Case Else : Return bData
                End Select
            Case Else
                ' DATETIME, DATETIMN and the newer date and time types are not handled, so such a
                ' parameter fails the call with 8016, where SQL Server accepts it.
                Throw New SqlStandInException(8016, "Parameter type 0x" & iType.ToString("X2") & " is not supported by the stand-in.")
        End Select
    End Function

    Private Shared Function ReadMoney8(ByVal r As BinaryReader) As Decimal
        Dim iHigh As Long = r.ReadInt32()
        Dim iLow As Long = r.ReadUInt32()
        Return ((iHigh << 32) Or iLow) / 10000D
    End Function

    Private Shared Function ReadPlp(ByVal r As BinaryReader) As Byte()
        Dim iTotal As ULong = r.ReadUInt64()
        If iTotal = ULong.MaxValue Then Return Nothing
        Dim oData As New MemoryStream
        Do
            Dim iChunk As Integer = r.ReadInt32()
            If iChunk = 0 Then Exit Do
            oData.Write(r.ReadBytes(iChunk), 0, iChunk)
        Loop
        Return oData.ToArray()
    End Function
#End Region

#Region "Results"
    ''' <summary>Writes each result set, then (for a procedure) RETURNSTATUS 0 and DONEPROC, else a final DONE.</summary>
    Private Shared Sub WriteResults(ByVal w As BinaryWriter, ByVal alResults As List(Of SqlResult), ByVal bProc As Boolean, ByVal bLast As Boolean)
        ' SqlEngine keeps no result for a statement without columns, so affected-row counts of
        ' UPDATE, INSERT or DELETE are never sent, unlike SQL Server without SET NOCOUNT ON.
        For i As Integer = 0 To alResults.Count - 1
            Dim oRes As SqlResult = alResults(i)
            Dim bTypes() As Byte = ColumnTypes(oRes)
            w.Write(CByte(&H81))
            w.Write(CUShort(oRes.Names.Count))
            For c As Integer = 0 To oRes.Names.Count - 1
                w.Write(0UI)           ' user type
                w.Write(CUShort(1))    ' flags: nullable
                w.Write(bTypes(c))
                Select Case bTypes(c)
                    Case TYPE_INTN, TYPE_FLTN, TYPE_MONEYN : w.Write(CByte(8))
                    Case TYPE_NVARCHAR : w.Write(CUShort(&HFFFF)) : w.Write(Collation)
                    Case TYPE_VARBINARY : w.Write(CUShort(&HFFFF))
                End Select
                WriteBVarChar(w, If(oRes.Names(c), ""))
            Next
            For Each oRow As Object() In oRes.Rows
                w.Write(CByte(&HD1))
                For c As Integer = 0 To oRow.Length - 1
                    WriteValue(w, bTypes(c), oRow(c))
                Next
            Next
            Dim bMoreFollow As Boolean = bProc OrElse i < alResults.Count - 1 OrElse Not bLast
            WriteDone(w, If(bProc, &HFF, &HFD), &H10 Or If(bMoreFollow, 1, 0), oRes.Rows.Count)
        Next
        If bProc Then
            ' The return status is always 0, where SQL Server sends the value of the procedure's
            ' RETURN.
            w.Write(CByte(&H79)) : w.Write(0)
            WriteDone(w, &HFE, If(bLast, 0, 1), 0)
        ElseIf alResults.Count = 0 Then
            WriteDone(w, &HFD, If(bLast, 0, 1), 0)
        End If
    End Sub

    ''' <summary>
    ''' A column's TDS type from its values (whole numbers BIGINT, Decimal MONEY, other numbers FLOAT,
    ''' bytes VARBINARY(MAX), text NVARCHAR(MAX); mixed numbers take the wider) or, with no value, from
    ''' the declared SQLite type.
    ''' </summary>
    Private Shared Function ColumnTypes(ByVal oRes As SqlResult) As Byte()
        Dim bTypes(oRes.Names.Count - 1) As Byte
        For c As Integer = 0 To bTypes.Length - 1
            Dim iRank As Integer = 0 ' 1 INTN, 2 MONEYN, 3 FLTN, 4 VARBINARY, 5 NVARCHAR
            For Each oRow As Object() In oRes.Rows
                Dim v As Object = oRow(c)
                If v Is Nothing OrElse IsDBNull(v) Then Continue For
                Dim iThis As Integer = 5
                If TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte OrElse TypeOf v Is Boolean Then
                    iThis = 1
                ElseIf TypeOf v Is Decimal Then
                    iThis = 2
                ElseIf TypeOf v Is Double OrElse TypeOf v Is Single Then
                    iThis = 3
                ElseIf TypeOf v Is Byte() Then
                    iThis = 4
                End If
                iRank = If(iRank = 0 OrElse (iThis <= 3 AndAlso iRank <= 3), Math.Max(iRank, iThis), If(iThis = iRank, iThis, 5))
            Next
            If iRank = 0 Then
                Dim sDecl As String = oRes.DeclTypes(c)
                iRank = If(sDecl.Contains("INT"), 1, If(sDecl.Contains("MONEY"), 2, If(sDecl.Contains("FLOA") OrElse sDecl.Contains("DOUB") OrElse sDecl.Contains("REAL"), 3, If(sDecl.Contains("BLOB"), 4, 5))))
            End If
            ' Only bigint, money, float, nvarchar(max) and varbinary(max) are ever sent, so a
            ' column SQL Server would type as int, bit, datetime or varchar reaches the client as
            ' one of these.
            bTypes(c) = {TYPE_NVARCHAR, TYPE_INTN, TYPE_MONEYN, TYPE_FLTN, TYPE_VARBINARY, TYPE_NVARCHAR}(iRank)
        Next
        Return bTypes
    End Function

    Private Shared Sub WriteValue(ByVal w As BinaryWriter, ByVal iType As Byte, ByVal v As Object)
        Dim bNull As Boolean = v Is Nothing OrElse IsDBNull(v)
        Select Case iType
            Case TYPE_INTN
                If bNull Then w.Write(CByte(0)) Else w.Write(CByte(8)) : w.Write(Convert.ToInt64(v))
            Case TYPE_FLTN
                If bNull Then w.Write(CByte(0)) Else w.Write(CByte(8)) : w.Write(Convert.ToDouble(v))
            Case TYPE_MONEYN
                If bNull Then
                    w.Write(CByte(0))
                Else
                    Dim iMoney As Long = CLng(Math.Round(Convert.ToDecimal(v) * 10000D))
                    w.Write(CByte(8)) : w.Write(CInt(iMoney >> 32)) : w.Write(CUInt(iMoney And &HFFFFFFFFL))
                End If
            Case Else
                If bNull Then
                    w.Write(ULong.MaxValue)
                Else
                    Dim bData() As Byte = If(iType = TYPE_VARBINARY, CType(v, Byte()), Encoding.Unicode.GetBytes(Convert.ToString(v)))
                    w.Write(CULng(bData.Length))
                    If bData.Length > 0 Then w.Write(bData.Length) : w.Write(bData)
                    w.Write(0)
                End If
        End Select
    End Sub

    Private Shared Sub WriteDone(ByVal w As BinaryWriter, ByVal iToken As Byte, ByVal iStatus As Integer, ByVal iCount As Long)
        w.Write(iToken)
        w.Write(CUShort(iStatus))
        w.Write(CUShort(0))
        w.Write(iCount)
    End Sub

    Private Shared Sub WriteError(ByVal w As BinaryWriter, ByVal iNumber As Integer, ByVal iClass As Byte, ByVal sMsg As String)
        Dim sServer As String = "SqlServerStandIn"
        w.Write(CByte(&HAA))
        w.Write(CUShort(4 + 1 + 1 + 2 + sMsg.Length * 2 + 1 + sServer.Length * 2 + 1 + 4))
        w.Write(iNumber)
        w.Write(CByte(1))
        w.Write(iClass)
        w.Write(CUShort(sMsg.Length))
        w.Write(Encoding.Unicode.GetBytes(sMsg))
        WriteBVarChar(w, sServer)
        w.Write(CByte(0))
        w.Write(0)
    End Sub

    Private Shared Sub WriteBVarChar(ByVal w As BinaryWriter, ByVal s As String)
        w.Write(CByte(s.Length))
        w.Write(Encoding.Unicode.GetBytes(s))
    End Sub
#End Region
End Class
