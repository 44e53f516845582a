' Keeps an in-memory, per-client store of limit data: one morning limit record for each client,
' plus any number of day limit requests, each of which can carry a cheque image. Loaders first
' fill the store from lists of initial limits and requests. After that, single requests,
' approvals, morning-limit changes and cheque images update it in place, and the getters read back
' either the morning record or the requests. The GetMax getters combine the two: the most recently
' approved nonzero value of a field wins, and otherwise the morning value is used. Every public
' member wraps its work in Try/Catch, mostly logging through ErrorLog, and falls back to a default
' result or no change instead of throwing.
Imports LimitStructure
Imports LimitStructure.mdlStructureServer
Imports ClassLibrary
Imports ClassLibrary.mdlCommon

''' <summary>
''' Layout of the store: the outer key is the client code string, and its value is an inner
''' Hashtable. In that inner table, integer key 0 holds the client's InitLimitData and every other
''' key is a client request ID holding a DayReqWithChqImage. Readers that walk requests skip key 0
''' by testing CInt(Key) &lt;&gt; 0, and morning-record readers go straight to key 0, so a request
''' must never be stored under ID 0.
''' </summary>
Public Class clsLimitReqs
    ''' <summary>
    ''' Shared by every member. Inner tables are held by reference, so a change made to a table
    ''' fetched from here already takes effect before the re-assignment lines that follow such
    ''' changes.
    ''' </summary>
    Dim m_htLimitReqs As New Hashtable
    ''' <summary>
    ''' Loads morning records. Each InitLimits in the list carries a Data array, and each entry is
    ''' stored under key 0 of its client's table. This replaces any earlier morning record but
    ''' leaves that client's requests untouched. A client seen for the first time gets a new table
    ''' holding only key 0.
    ''' </summary>
    Public Sub AddInitialLimit(ByVal alInitLimit As ArrayList)
        Try
            Dim m_stInitLimit As InitLimits
            For iCount As Integer = 0 To alInitLimit.Count - 1
                m_stInitLimit = CType(alInitLimit(iCount), InitLimits)
                For kCount As Integer = 0 To m_stInitLimit.Data.GetUpperBound(0)
                    Dim sClientCode As String = m_stInitLimit.Data(kCount).ClientCode
                    ' The first entry whose client code is empty (or Nothing, which VB compares
                    ' equal to "") ends the scan of this Data array only; the next InitLimits in
                    ' the list is still read. An exception stops the whole load, and the entries
                    ' stored before it stay.
                    If sClientCode = "" Then Exit For
                    If m_htLimitReqs.Contains(sClientCode) = True Then
                        Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                        If htLimit.Contains(0) = True Then
                            htLimit.Item(0) = m_stInitLimit.Data(kCount)
                        Else
                            htLimit.Add(0, m_stInitLimit.Data(kCount))
                        End If
                        m_htLimitReqs.Item(sClientCode) = htLimit
                    Else
                        Dim htLimit As New Hashtable
                        htLimit.Add(0, m_stInitLimit.Data(kCount))
                        m_htLimitReqs.Add(sClientCode, htLimit)
                    End If
                Next
            Next
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads a batch of day requests, filing each entry under its client code and ClientReqID. For
    ''' a request already stored, only LimitReq is replaced, so a cheque image already attached to
    ''' it is kept.
    ''' </summary>
    Public Sub AddLimitReq(ByVal alLimitReq As ArrayList)
        Try
            Dim m_stLimitReq As RequestedLimits
            Dim m_stSaveLimitReq As DayReqWithChqImage
            For iCount As Integer = 0 To alLimitReq.Count - 1
                ' Nothing elements in the list are skipped rather than cast.
                If Not IsNothing(alLimitReq.Item(iCount)) Then
                    m_stLimitReq = CType(alLimitReq.Item(iCount), RequestedLimits)
                    For kCount As Integer = 0 To m_stLimitReq.Data.GetUpperBound(0)
                        Dim sClientCode As String = m_stLimitReq.Data(kCount).ClientCode
                        ' As in AddInitialLimit, an empty client code ends the scan of this Data
                        ' array only.
                        If sClientCode = "" Then Exit For
                        If m_htLimitReqs.Contains(sClientCode) = True Then
                            Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                            If htLimit.Contains(m_stLimitReq.Data(kCount).ClientReqID) = True Then
                                ' Read, change, write back: the stored record is taken out, its
                                ' LimitReq is swapped, and it is put back under the same ID, so
                                ' its ImageData survives the update.
                                m_stSaveLimitReq = CType(htLimit.Item(m_stLimitReq.Data(kCount).ClientReqID), DayReqWithChqImage)
                                m_stSaveLimitReq.LimitReq = m_stLimitReq.Data(kCount)
                                htLimit.Item(m_stLimitReq.Data(kCount).ClientReqID) = m_stSaveLimitReq
                            Else
                                Dim stReq As New DayReqWithChqImage
                                stReq.LimitReq = m_stLimitReq.Data(kCount)
                                htLimit.Add(m_stLimitReq.Data(kCount).ClientReqID, stReq)
                            End If
                            m_htLimitReqs.Item(sClientCode) = htLimit
                        Else
                            ' A client with no table yet gets one without a key 0 morning record.
                            ' Until AddInitialLimit supplies one, the morning-record getters
                            ' return their empty or 0 defaults for this client.
                            Dim htlimit As New Hashtable
                            Dim stReq As New DayReqWithChqImage
                            stReq.LimitReq = m_stLimitReq.Data(kCount)
                            htlimit.Add(m_stLimitReq.Data(kCount).ClientReqID, stReq)
                            m_htLimitReqs.Add(sClientCode, htlimit)
                        End If
                    Next
                End If
            Next
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stores a complete DayReqWithChqImage, image included, under the given client and request ID,
    ''' replacing any record already there. Unlike the other two overloads, it does not keep an
    ''' image that was attached earlier.
    ''' </summary>
    Public Sub AddLimitReq(ByVal sClientCode As String, ByVal iClReqID As Integer, ByVal stLimitReq As DayReqWithChqImage)
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                If htLimit.Contains(iClReqID) = True Then
                    htLimit.Item(iClReqID) = stLimitReq
                Else
                    htLimit.Add(iClReqID, stLimitReq)
                End If
                m_htLimitReqs.Item(sClientCode) = htLimit
            Else
                Dim htlimit As New Hashtable
                htlimit.Add(iClReqID, stLimitReq)
                m_htLimitReqs.Add(sClientCode, htlimit)
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Single-request form of the list overload. The client code and request ID are read from the
    ''' request itself. An existing record keeps its ImageData and only LimitReq changes, and an
    ''' unknown client gets a new table without a morning record.
    ''' </summary>
    Public Sub AddLimitReq(ByVal stLimitReq As ReqLimitData)
        Try
            Dim sClientCode As String = stLimitReq.ClientCode
            Dim iClReqID As Integer = stLimitReq.ClientReqID
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                If htLimit.Contains(iClReqID) = True Then
                    Dim stSaveLimitReq As DayReqWithChqImage = htLimit.Item(iClReqID)
                    stSaveLimitReq.LimitReq = stLimitReq
                    htLimit.Item(iClReqID) = stSaveLimitReq
                Else
                    Dim stReq As New DayReqWithChqImage
                    stReq.LimitReq = stLimitReq
                    htLimit.Add(iClReqID, stReq)
                End If
                m_htLimitReqs.Item(sClientCode) = htLimit
            Else
                Dim htLimit As New Hashtable
                Dim stReq As New DayReqWithChqImage
                stReq.LimitReq = stLimitReq
                htLimit.Add(iClReqID, stReq)
                m_htLimitReqs.Add(sClientCode, htLimit)
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies an approval result to a stored request. It copies over the remarks, the status, the
    ''' nine approved-limit fields, the approval time and the approver, while the requested amounts
    ''' and branch data stay as they were. An unknown client or request ID leaves the store
    ''' unchanged and writes no log entry.
    ''' </summary>
    Public Sub UpdateApprovedReq(ByVal stUpdatedReq As UpdateStatusHo)
        Try
            Dim sClientCode As String = stUpdatedReq.ClientCode
            Dim iClReqID As Integer = stUpdatedReq.ReqIDClient
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                If htLimit.Contains(iClReqID) = True Then
                    Dim stSaveLimitReq As DayReqWithChqImage = htLimit.Item(iClReqID)
                    stSaveLimitReq.LimitReq.HORemarks = stUpdatedReq.HORemarks
                    stSaveLimitReq.LimitReq.Status = stUpdatedReq.status
                    stSaveLimitReq.LimitReq.AppLimit.CashBuy = stUpdatedReq.AppLimit.CashBuy
                    stSaveLimitReq.LimitReq.AppLimit.CashSell = stUpdatedReq.AppLimit.CashSell
                    stSaveLimitReq.LimitReq.AppLimit.M2MLimitCash = stUpdatedReq.AppLimit.M2MLimitCash
                    stSaveLimitReq.LimitReq.AppLimit.M2MlimitFno = stUpdatedReq.AppLimit.M2MlimitFno
                    stSaveLimitReq.LimitReq.AppLimit.MarginValue = stUpdatedReq.AppLimit.MarginValue
                    stSaveLimitReq.LimitReq.AppLimit.MarginCash = stUpdatedReq.AppLimit.MarginCash
                    stSaveLimitReq.LimitReq.AppLimit.MarginFno = stUpdatedReq.AppLimit.MarginFno
                    stSaveLimitReq.LimitReq.AppLimit.FNOExposure = stUpdatedReq.AppLimit.FNOExposure
                    stSaveLimitReq.LimitReq.AppLimit.FNOOption = stUpdatedReq.AppLimit.FNOOption
                    ' A nonzero iAppDateTime is what the GetMax getters treat as approved, and it
                    ' also orders approvals among themselves. Setting it here is what makes these
                    ' AppLimit values count there.
                    stSaveLimitReq.LimitReq.iAppDateTime = stUpdatedReq.iAppDateTime
                    ' ApprovedBy is stored trimmed, because GetApprovedLimitReqsUSerIDWise and
                    ' GetDayAppAmt compare against it exactly.
                    stSaveLimitReq.LimitReq.ApprovedBy = stUpdatedReq.ApproveBy.Trim.ToString

                    ' Write-back so the edited record replaces the stored one under the same
                    ' request ID.
                    htLimit.Item(iClReqID) = stSaveLimitReq
                    m_htLimitReqs.Item(sClientCode) = htLimit
                Else
                End If
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the client's live inner table, not a copy. Callers therefore see key 0's
    ''' InitLimitData next to the DayReqWithChqImage requests, and any change they make alters the
    ''' store. An unknown client gives Nothing.
    ''' </summary>
    Public Function GetLimitReqs(ByVal sClientCode As String) As Hashtable
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Return m_htLimitReqs.Item(sClientCode)
            Else
                Return Nothing
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
            Return Nothing
        End Try
    End Function
    Public Function GetClientCodes() As String()
        Try
            ' With an empty store, Count - 1 is -1, which declares a zero-length array, so an
            ' empty array comes back rather than Nothing. Key order follows the Hashtable and is
            ' not sorted.
            Dim strArrClientCodes(m_htLimitReqs.Count - 1) As String
            m_htLimitReqs.Keys.CopyTo(strArrClientCodes, 0)
            Return strArrClientCodes
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
        Return New String() {}
    End Function
    ''' <summary>
    ''' Flattens every client's requests into one list of ReqLimitData, leaving out each key 0
    ''' morning record. Order follows the Hashtables and is unspecified, and cheque images are not
    ''' included.
    ''' </summary>
    Public Function GetAllLimits() As ArrayList
        Try
            Dim alLimitData As New ArrayList
            For Each dt As DictionaryEntry In m_htLimitReqs
                Dim htLimit As Hashtable = CType(dt.Value, Hashtable)
                For Each dtLimit As DictionaryEntry In htLimit
                    If CInt(dtLimit.Key) <> 0 Then
                        Dim stSaveLimitReq As DayReqWithChqImage = CType(dtLimit.Value, DayReqWithChqImage)
                        alLimitData.Add(stSaveLimitReq.LimitReq)
                    End If
                Next
            Next
            Return alLimitData
        Catch Ex As Exception
            ErrorLog(Ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Collects requests whose ApprovedBy equals the trimmed LoginId; only the approver name is
    ''' checked, not Status. ii is a found flag: with no match the result is Nothing rather than an
    ''' empty list, so callers must test for Nothing. Exceptions here also return Nothing, and they
    ''' are not logged.
    ''' </summary>
    Public Function GetApprovedLimitReqsUSerIDWise(ByVal LoginId As String) As ArrayList
        Try

            Dim alLimitData As New ArrayList
            Dim ii As Int16 = 0
            For Each dt As DictionaryEntry In m_htLimitReqs
                Dim htLimit As Hashtable = CType(dt.Value, Hashtable)
                For Each dtLimit As DictionaryEntry In htLimit
                    If CInt(dtLimit.Key) <> 0 Then
                        Dim stSaveLimitReq As DayReqWithChqImage = CType(dtLimit.Value, DayReqWithChqImage)
                        Dim ReqData As LimitStructure.mdlStructureServer.ReqLimitData = stSaveLimitReq.LimitReq
                        If ReqData.ApprovedBy = LoginId.Trim() Then
                            alLimitData.Add(ReqData)
                            ii = 1
                        End If
                    End If
                Next
            Next
            If ii = 1 Then
                Return alLimitData

            Else
                Return Nothing
            End If
        Catch Ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the set of branch names of clients that have at least one request, with each name
    ''' stored as both key and value. For example, clients A and B of branch X and client C of
    ''' branch Y, each with one request, give {X, Y}. A client with only a morning record adds
    ''' nothing.
    ''' </summary>
    Public Function GetAllDayReqBrForHo() As Hashtable
        Try
            Dim alLimitData As New ArrayList
            Dim htBranch As New Hashtable
            For Each dt As DictionaryEntry In m_htLimitReqs
                Dim htLimit As Hashtable = CType(dt.Value, Hashtable)
                For Each dtLimit As DictionaryEntry In htLimit
                    If CInt(dtLimit.Key) <> 0 Then
                        Dim stSaveLimitReq As DayReqWithChqImage = CType(dtLimit.Value, DayReqWithChqImage)

                        Dim ReqData As LimitStructure.mdlStructureServer.ReqLimitData = stSaveLimitReq.LimitReq
                        alLimitData.Add(ReqData)
                        ' GetBranchName looks the client up again for each request. A client
                        ' without a morning record yields String.Empty, which then enters the set
                        ' like a branch name. The Contains check stops Add from throwing on a
                        ' second request from the same branch.
                        If Not htBranch.Contains(GetBranchName(ReqData.ClientCode.ToString())) Then
                            htBranch.Add(GetBranchName(ReqData.ClientCode.ToString()), GetBranchName(ReqData.ClientCode.ToString()))
                        End If
                    End If
                Next
            Next

            Return htBranch
        Catch Ex As Exception
            ErrorLog(Ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same walk as GetAllDayReqBrForHo, but it collects client codes instead. A client appears
    ''' once however many requests it has, and clients with no request are left out.
    ''' </summary>
    Public Function GetAllDayReqClForHo() As Hashtable
        Try
            Dim alLimitData As New ArrayList
            Dim htClient As New Hashtable
            For Each dt As DictionaryEntry In m_htLimitReqs
                Dim htLimit As Hashtable = CType(dt.Value, Hashtable)
                For Each dtLimit As DictionaryEntry In htLimit
                    If CInt(dtLimit.Key) <> 0 Then
                        Dim stSaveLimitReq As DayReqWithChqImage = CType(dtLimit.Value, DayReqWithChqImage)
                        Dim ReqData As LimitStructure.mdlStructureServer.ReqLimitData = stSaveLimitReq.LimitReq
                        alLimitData.Add(ReqData)
                        If Not htClient.Contains(ReqData.ClientCode.ToString()) Then
                            htClient.Add(ReqData.ClientCode.ToString(), ReqData.ClientCode.ToString())
                        End If
                    End If
                Next
            Next

            Return htClient
        Catch Ex As Exception
            ErrorLog(Ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Morning-record getter: reads key 0 of the client's table. An unknown client gives
    ''' String.Empty directly, and a client without key 0 reaches the final Return and gets
    ''' String.Empty too.
    ''' </summary>
    Public Function GetBranchCode(ByVal sClientCode As String) As String
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                If htLimit.Contains(0) Then
                    Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = htLimit.Item(0)
                    Return stInitData.BranchCode
                End If
            Else
                Return String.Empty
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Same lookup as GetBranchCode, returning BranchName, with the same String.Empty defaults.
    ''' </summary>
    Public Function GetBranchName(ByVal sClientCode As String) As String
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                If htLimit.Contains(0) Then
                    Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = htLimit.Item(0)
                    Return stInitData.BranchName
                End If
            Else
                Return String.Empty
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' ClientGRP is turned to text with ToString. A missing client or morning record gives
    ''' String.Empty.
    ''' </summary>
    Public Function GetClientGroup(ByVal sClientCode As String) As String
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                If htLimit.Contains(0) Then
                    Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = htLimit.Item(0)
                    Return stInitData.ClientGRP.ToString
                End If
            Else
                Return String.Empty
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
            Return String.Empty
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Same as GetClientGroup, for ClientCategory.
    ''' </summary>
    Public Function GetClientCategory(ByVal sClientCode As String) As String
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                If htLimit.Contains(0) Then
                    Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = htLimit.Item(0)
                    Return stInitData.ClientCategory.ToString
                End If
            Else
                Return String.Empty
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
            Return String.Empty
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns the morning Holding as a Single after CLng, which rounds to a whole number with ties
    ''' going to the even value: 1234.6 gives 1235 and 2.5 gives 2. With no client or no morning
    ''' record, the function ends without a Return and so yields 0.
    ''' </summary>
    Public Function GetHolding(ByVal sClientCode As String) As Single
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                If htLimit.Contains(0) Then
                    Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = htLimit.Item(0)
                    Return CLng(stInitData.Holding)
                End If
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Function
    ''' <summary>
    ''' Same rounding and 0 default as GetHolding, applied to Ledger.
    ''' </summary>
    Public Function GetLedger(ByVal sClientCode As String) As Single
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                If htLimit.Contains(0) Then
                    Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = htLimit.Item(0)
                    Return CLng(stInitData.Ledger)
                End If
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try

    End Function

    ''' <summary>
    ''' Morning ClientName, or String.Empty when the client or its morning record is missing.
    ''' </summary>
    Public Function GetClientName(ByVal sClientCode As String) As String
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                If htLimit.Contains(0) Then
                    Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = htLimit.Item(0)
                    Return stInitData.ClientName
                End If
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Unlike most getters here, it trims the client code before lookup. Surrounding spaces in the
    ''' argument therefore do not cause a miss, provided the stored key itself has none.
    ''' </summary>
    Public Function GetGroupID(ByVal sClientCode As String) As String
        Try
            If m_htLimitReqs.Contains(sClientCode.Trim) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode.Trim)
                If htLimit.Contains(0) Then
                    Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = htLimit.Item(0)
                    Return stInitData.GroupID
                End If
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' This and the following deposit and margin getters read InitLimit of the morning record only,
    ''' with no rounding. They return 0 by falling off the end when the client or its morning record
    ''' is missing.
    ''' </summary>
    Public Function GetCashDepositAmt(ByVal sClientCode As String) As Single
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                If htLimit.Contains(0) Then
                    Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = htLimit.Item(0)
                    Return stInitData.InitLimit.DepositCash
                End If
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Function
    ''' <summary>
    ''' Morning DepositFno, 0 when absent.
    ''' </summary>
    Public Function GetFnoDepositAmt(ByVal sClientCode As String) As Single
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                If htLimit.Contains(0) Then
                    Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = htLimit.Item(0)
                    Return stInitData.InitLimit.DepositFno
                End If
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Function
    ''' <summary>
    ''' Morning DepositOpt, 0 when absent.
    ''' </summary>
    Public Function GetOptDepositAmt(ByVal sClientCode As String) As Single
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                If htLimit.Contains(0) Then
                    Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = htLimit.Item(0)
                    Return stInitData.InitLimit.DepositOpt
                End If
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the morning MarginCash, not an approved value; GetMaxMarginCash is the getter that
    ''' prefers a later approval.
    ''' </summary>
    Public Function GetAppMargin(ByVal sClientCode As String) As Single
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                If htLimit.Contains(0) Then
                    Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = htLimit.Item(0)
                    Return stInitData.InitLimit.MarginCash
                End If
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Function
    ''' <summary>
    ''' Returns the morning MarginFno; GetMaxMarginFno is the getter that prefers a later approval.
    ''' </summary>
    Public Function GetAppMarginFNO(ByVal sClientCode As String) As Single
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                If htLimit.Contains(0) Then
                    Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = htLimit.Item(0)
                    Return stInitData.InitLimit.MarginFno
                End If
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Function
    ''' <summary>
    ''' Returns the client's M2MLimitCash: the most recently approved nonzero value among segment E
    ''' requests, or the morning record's value when there is none. A request counts as approved
    ''' when its iAppDateTime is nonzero. The result goes through CLng, so it is rounded to a whole
    ''' number before becoming a Single.
    ''' </summary>
    Public Function GetMaxM2MLimitCash(ByVal sClientCode As String) As Single
        Dim m_sssort As New SortedList
        Dim m_iCount As Integer = 0
        Dim m_hshTable As New Hashtable
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                m_hshTable = m_htLimitReqs.Item(sClientCode)
                For Each dt As DictionaryEntry In m_hshTable
                    If CInt(dt.Key) <> 0 Then
                        Dim stSaveLimitReq As DayReqWithChqImage = CType(dt.Value, DayReqWithChqImage)
                        Dim m_stLimitReq As LimitStructure.mdlStructureServer.ReqLimitData = stSaveLimitReq.LimitReq
                        If m_stLimitReq.iAppDateTime <> 0 Then
                            If m_stLimitReq.AppLimit.M2MLimitCash <> 0 AndAlso m_stLimitReq.Segment = "E" Then
                                ' The sorted list is keyed by approval time, so its last entry
                                ' is the most recently approved value, not the largest. For
                                ' example, 50000 approved at 1000 and 30000 approved at 1200
                                ' returns 30000. Two approvals with the same time share one
                                ' entry, and the later one written is kept.
                                m_sssort.Item(m_stLimitReq.iAppDateTime) = m_stLimitReq.AppLimit.M2MLimitCash
                                ' m_iCount only works as a found flag; no count of matches is
                                ' kept.
                                m_iCount = 1
                            End If
                        End If
                    End If
                Next

            End If
            ' When no approved E request carried a value, the morning record at key 0 supplies the
            ' result.
            If m_iCount = 0 Then
                Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = m_hshTable.Item(0)
                Return CLng(stInitData.InitLimit.M2MLimitCash)
            Else
                Return CLng(m_sssort.GetByIndex(m_sssort.Count - 1))
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Same scheme as GetMaxM2MLimitCash, for M2MlimitFno, counting only segment C requests. For
    ''' example, approved C requests of 40000 at time 900 and 60000 at time 1100 give 60000, the
    ''' later one. With no approved C request, the morning M2MlimitFno is returned.
    ''' </summary>
    Public Function GetMaxM2MlimitFno(ByVal sClientCode As String) As Single
        Dim m_sssort As New SortedList
        Dim m_iCount As Integer = 0
        Dim m_hshTable As New Hashtable
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                m_hshTable = m_htLimitReqs.Item(sClientCode)
                For Each dt As DictionaryEntry In m_hshTable
                    If CInt(dt.Key) <> 0 Then
                        Dim stSaveLimitReq As DayReqWithChqImage = CType(dt.Value, DayReqWithChqImage)
                        Dim m_stLimitReq As LimitStructure.mdlStructureServer.ReqLimitData = stSaveLimitReq.LimitReq
                        If m_stLimitReq.iAppDateTime <> 0 Then
                            If m_stLimitReq.AppLimit.M2MlimitFno <> 0 AndAlso m_stLimitReq.Segment = "C" Then
                                m_sssort.Item(m_stLimitReq.iAppDateTime) = m_stLimitReq.AppLimit.M2MlimitFno
                                m_iCount = 1
                            End If
                        End If
                    End If
                Next
            End If
            If m_iCount = 0 Then
                Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = m_hshTable.Item(0)
                Return CLng(stInitData.InitLimit.M2MlimitFno)
            Else
                Return CLng(m_sssort.GetByIndex(m_sssort.Count - 1))
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Same scheme for FNOExposure, but with no segment filter, so an approved request of any
    ''' segment with a nonzero FNOExposure can set the result.
    ''' </summary>
    Public Function GetMaxFNOExposure(ByVal sClientCode As String) As Single
        Dim m_sssort As New SortedList
        Dim m_iCount As Integer = 0
        Dim m_hshTable As New Hashtable
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                m_hshTable = m_htLimitReqs.Item(sClientCode)
                For Each dt As DictionaryEntry In m_hshTable
                    If CInt(dt.Key) <> 0 Then
                        Dim stSaveLimitReq As DayReqWithChqImage = CType(dt.Value, DayReqWithChqImage)
                        Dim m_stLimitReq As LimitStructure.mdlStructureServer.ReqLimitData = stSaveLimitReq.LimitReq
                        If m_stLimitReq.iAppDateTime <> 0 Then
                            If m_stLimitReq.AppLimit.FNOExposure <> 0 Then
                                m_sssort.Item(m_stLimitReq.iAppDateTime) = m_stLimitReq.AppLimit.FNOExposure
                                m_iCount = 1
                            End If
                        End If
                    End If
                Next
            End If
            If m_iCount = 0 Then
                Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = m_hshTable.Item(0)
                Return CLng(stInitData.InitLimit.FNOExposure)
            Else
                Return CLng(m_sssort.GetByIndex(m_sssort.Count - 1))
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Same scheme for FNOOption, counting only segment O requests, with the morning FNOOption as
    ''' the fallback.
    ''' </summary>
    Public Function GetMaxFNOOption(ByVal sClientCode As String) As Single
        Dim m_sssort As New SortedList
        Dim m_iCount As Integer = 0
        Dim m_hshTable As New Hashtable
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                m_hshTable = m_htLimitReqs.Item(sClientCode)
                For Each dt As DictionaryEntry In m_hshTable
                    If CInt(dt.Key) <> 0 Then
                        Dim stSaveLimitReq As DayReqWithChqImage = CType(dt.Value, DayReqWithChqImage)
                        Dim m_stLimitReq As LimitStructure.mdlStructureServer.ReqLimitData = stSaveLimitReq.LimitReq
                        If m_stLimitReq.iAppDateTime <> 0 Then
                            If m_stLimitReq.AppLimit.FNOOption <> 0 AndAlso m_stLimitReq.Segment = "O" Then
                                m_sssort.Item(m_stLimitReq.iAppDateTime) = m_stLimitReq.AppLimit.FNOOption
                                m_iCount = 1
                            End If
                        End If
                    End If
                Next

            End If
            If m_iCount = 0 Then
                Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = m_hshTable.Item(0)
                Return CLng(stInitData.InitLimit.FNOOption)
            Else
                Return CLng(m_sssort.GetByIndex(m_sssort.Count - 1))
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Same scheme for MarginFno with no segment filter; it falls back to the morning MarginFno.
    ''' </summary>
    Public Function GetMaxMarginFno(ByVal sClientCode As String) As Single
        Dim m_sssort As New SortedList
        Dim m_iCount As Integer = 0
        Dim m_hshTable As New Hashtable
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                m_hshTable = m_htLimitReqs.Item(sClientCode)
                For Each dt As DictionaryEntry In m_hshTable
                    If CInt(dt.Key) <> 0 Then
                        Dim stSaveLimitReq As DayReqWithChqImage = CType(dt.Value, DayReqWithChqImage)
                        Dim m_stLimitReq As LimitStructure.mdlStructureServer.ReqLimitData = stSaveLimitReq.LimitReq
                        If m_stLimitReq.iAppDateTime <> 0 Then
                            If m_stLimitReq.AppLimit.MarginFno <> 0 Then
                                m_sssort.Item(m_stLimitReq.iAppDateTime) = m_stLimitReq.AppLimit.MarginFno
                                m_iCount = 1
                            End If
                        End If
                    End If
                Next
            End If
            If m_iCount = 0 Then
                Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = m_hshTable.Item(0)
                Return CLng(stInitData.InitLimit.MarginFno)
            Else
                Return CLng(m_sssort.GetByIndex(m_sssort.Count - 1))
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Same scheme for MarginCash with no segment filter; it falls back to the morning MarginCash.
    ''' </summary>
    Public Function GetMaxMarginCash(ByVal sClientCode As String) As Single
        Dim m_sssort As New SortedList
        Dim m_iCount As Integer = 0
        Dim m_hshTable As New Hashtable
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                m_hshTable = m_htLimitReqs.Item(sClientCode)
                For Each dt As DictionaryEntry In m_hshTable
                    If CInt(dt.Key) <> 0 Then
                        Dim stSaveLimitReq As DayReqWithChqImage = CType(dt.Value, DayReqWithChqImage)
                        Dim m_stLimitReq As LimitStructure.mdlStructureServer.ReqLimitData = stSaveLimitReq.LimitReq
                        If m_stLimitReq.iAppDateTime <> 0 Then
                            If m_stLimitReq.AppLimit.MarginCash <> 0 Then
                                m_sssort.Item(m_stLimitReq.iAppDateTime) = m_stLimitReq.AppLimit.MarginCash
                                m_iCount = 1
                            End If
                        End If
                    End If
                Next
            End If
            If m_iCount = 0 Then
                Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = m_hshTable.Item(0)
                Return CLng(stInitData.InitLimit.MarginCash)
            Else
                Return CLng(m_sssort.GetByIndex(m_sssort.Count - 1))
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Carries an approved request's amounts into the client's morning record, so they become the
    ''' new baseline. Segment E updates M2MLimitCash, C updates M2MlimitFno, O updates both
    ''' FNOOption and FNOExposure, and any other segment leaves the values as they were. The values
    ''' come from AppLimit, the approved amounts, not from the requested ones.
    ''' </summary>
    Public Sub UpdateMorningLimit(ByVal stLimitReq As ReqLimitData)
        Dim stData As DictionaryEntry
        Dim m_stInitData As New InitLimitData
        Try

            If m_htLimitReqs.Contains(stLimitReq.ClientCode.ToString) = True Then
                Dim m_htTable As Hashtable = m_htLimitReqs.Item(stLimitReq.ClientCode.ToString)
                ' The loop only locates key 0. The record is written back after the loop, because
                ' assigning into m_htTable while enumerating it would break the enumeration.
                For Each stData In m_htTable
                    If CInt(stData.Key) = 0 Then
                        m_stInitData = CType(stData.Value, InitLimitData)
                        If stLimitReq.Segment = "E" Then
                            m_stInitData.InitLimit.M2MLimitCash = stLimitReq.AppLimit.M2MLimitCash
                        ElseIf stLimitReq.Segment = "C" Then
                            m_stInitData.InitLimit.M2MlimitFno = stLimitReq.AppLimit.M2MlimitFno
                        ElseIf stLimitReq.Segment = "O" Then
                            m_stInitData.InitLimit.FNOOption = stLimitReq.AppLimit.FNOOption
                            m_stInitData.InitLimit.FNOExposure = stLimitReq.AppLimit.FNOExposure
                        End If

                    End If
                Next
                ' If the table had no key 0, m_stInitData is still the new InitLimitData made at
                ' the start of the method, and this assignment adds it as the morning record.
                m_htTable.Item(0) = m_stInitData
                m_htLimitReqs.Item(stLimitReq.ClientCode) = m_htTable
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns three values by position for one request: index 0 is the trimmed BranchRemarks, 1
    ''' the RequestMode and 2 the iReqDateTime. An unknown client or request gives an empty list and
    ''' an exception gives Nothing, so callers should check for both before indexing.
    ''' </summary>
    Public Function GetBranchRemarkReqTimeAndMode(ByVal sClientCode As String, ByVal ReqIDClient As Integer) As ArrayList
        Dim arlreq As New ArrayList
        Try

            Dim stReq As DayReqWithChqImage
            Dim htTemp As New Hashtable
            If m_htLimitReqs.Contains(sClientCode) = True Then
                htTemp = m_htLimitReqs.Item(sClientCode)
                If htTemp.Contains(ReqIDClient) Then
                    stReq = htTemp.Item(ReqIDClient)
                    arlreq.Add(stReq.LimitReq.BranchRemarks.Trim())
                    arlreq.Add(stReq.LimitReq.RequestMode)
                    arlreq.Add(stReq.LimitReq.iReqDateTime)
                End If
            End If

        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing

        End Try
        Return arlreq
    End Function
    ''' <summary>
    ''' Totals the amounts of approved requests that the current user, gblVar.UserID, both raised
    ''' and approved. Amounts come from ReqLimit, the requested figures, and the segment picks the
    ''' field: E uses M2MLimitCash, C uses M2MlimitFno, O uses FNOOption, and other segments add
    ''' nothing. Example: an E request for 20000 and an O request for 5000 give 25000.
    ''' </summary>
    Public Function GetDayAppAmt() As Long
        Try
            Dim m_lAppAmt As Long = 0
            For Each dt As DictionaryEntry In m_htLimitReqs
                Dim m_htLimit As Hashtable = CType(dt.Value, Hashtable)
                For Each dtLimit As DictionaryEntry In m_htLimit
                    If CInt(dtLimit.Key) <> 0 Then
                        Dim stSaveLimitReq As DayReqWithChqImage = CType(dtLimit.Value, DayReqWithChqImage)
                        Dim stLimit As ReqLimitData = stSaveLimitReq.LimitReq
                        If stLimit.Status = eStatus.Approved AndAlso stLimit.RequestedBy = gblVar.UserID.ToString AndAlso stLimit.ApprovedBy = gblVar.UserID.ToString Then

                            If stLimit.Segment = "E" Then
                                ' CLng rounds after each addition, so fractional amounts are
                                ' rounded once per request rather than once at the end.
                                m_lAppAmt = CLng(m_lAppAmt + stLimit.ReqLimit.M2MLimitCash)
                            ElseIf stLimit.Segment = "C" Then
                                m_lAppAmt = CLng(m_lAppAmt + stLimit.ReqLimit.M2MlimitFno)

                            ElseIf stLimit.Segment = "O" Then
                                m_lAppAmt = CLng(m_lAppAmt + stLimit.ReqLimit.FNOOption)
                            End If
                        End If
                    End If
                Next
            Next
            Return m_lAppAmt
        Catch ex As Exception
            ErrorLog(ex)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Picks a request ID not yet used in the client's table by drawing random numbers until one is
    ''' free. Rnd() * 100000 lies in [0, 100000) and CInt rounds, so IDs run from 1 to 100000. An
    ''' unknown client gets -1, so the client must already have a table before IDs can be issued.
    ''' </summary>
    Public Function GetNewReqID(ByVal sClientCode As String) As Integer
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                ' The seed is minute * 60 + second, a value from 0 to 3599, so calls within the
                ' same second replay the same sequence. The Contains check is what keeps IDs
                ' distinct within a client.
                Randomize(Now.Minute * 60 + Now.Second)
                Dim iReqID As Integer = 0
                ' Starting at 0 forces at least one draw, and 0 itself is never returned, since
                ' key 0 stays reserved for the morning record even before one is loaded.
                Do While iReqID = 0 OrElse htLimit.Contains(iReqID) = True
                    iReqID = CInt(Rnd() * 100000)
                Loop
                Return iReqID
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Writes a request's cheque image to a new file in the application folder and returns its
    ''' path, which can later be passed to DeleteChqImageFile. An unknown client or request, or any
    ''' error, gives String.Empty.
    ''' </summary>
    Public Function GetChqImageFile(ByVal sClientCode As String, ByVal iReqID As Integer) As String
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                If htLimit.Contains(iReqID) = True Then
                    Randomize(Now.Millisecond)
                    ' The name is "Image" followed by the random number as text, which may include
                    ' a decimal part. FileMode.Create overwrites any file already at that path.
                    Dim sFileName As String = Application.StartupPath & "\Image" & CStr(Rnd() * 100000)
                    Dim m_ofile As New IO.FileStream(sFileName, IO.FileMode.Create, System.IO.FileAccess.Write)
                    Dim m_BWriter As New System.IO.BinaryWriter(m_ofile)
                    Try
                        m_BWriter.Write(CType(htLimit.Item(iReqID), DayReqWithChqImage).ImageData)
                        m_BWriter.Flush()
                    Finally
                        m_BWriter.Close()
                        m_ofile.Close()
                    End Try
                    m_BWriter = Nothing
                    m_ofile.Dispose()
                    Return sFileName
                End If
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Returns True only when the file existed and was deleted. A missing file or a failed delete
    ''' falls off the end and returns False.
    ''' </summary>
    Public Function DeleteChqImageFile(ByVal sFileName As String) As Boolean
        Try
            If IO.File.Exists(sFileName) = True Then
                IO.File.Delete(sFileName)
                Return True
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Function
    ''' <summary>
    ''' Returns the stored ImageData of the request, or an empty array for an unknown client or
    ''' request.
    ''' </summary>
    Public Function GetChqImage(ByVal sClientCode As String, ByVal iReqID As Integer) As Byte()
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                If htLimit.Contains(iReqID) = True Then
                    Dim stSaveLimitReq As DayReqWithChqImage = CType(htLimit.Item(iReqID), DayReqWithChqImage)
                    Return stSaveLimitReq.ImageData
                End If
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
        Return New Byte() {}
    End Function
    ''' <summary>
    ''' Reports the isChqImageAdded flag kept in the request data, not whether ImageData is actually
    ''' filled. An unknown client or request returns Nothing, which becomes False.
    ''' </summary>
    Public Function IsChqImgAdded(ByVal sClientCode As String, ByVal iReqID As Integer) As Boolean
        Try
            If m_htLimitReqs.Contains(sClientCode) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode)
                If htLimit.Contains(iReqID) = True Then
                    Dim stSaveLimitReq As DayReqWithChqImage = CType(htLimit.Item(iReqID), DayReqWithChqImage)
                    Return stSaveLimitReq.LimitReq.isChqImageAdded
                End If
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Attaches an image to the first request, searched across all clients, whose DocketNo equals
    ''' iDocketNo; only that one request receives it.
    ''' </summary>
    Public Sub AddChequeImage(ByVal iDocketNo As Integer, ByVal Image As Byte())
        Try
            ' The outer table is enumerated through a shallow copy, so the write into
            ' m_htLimitReqs below does not invalidate the enumerator. The inner tables are the
            ' same instances in both.
            Dim m_htCopy As Hashtable = m_htLimitReqs.Clone
            For Each dt As DictionaryEntry In m_htCopy
                Dim umlimit As Hashtable = CType(dt.Value, Hashtable)
                ' Empty tables are passed over. A docket number that matches no
                ' request is dropped without any log entry.
                If umlimit.Count > 0 Then
                    For Each dtLimit As DictionaryEntry In umlimit
                        If CInt(dtLimit.Key) <> 0 Then
                            Dim stSaveLimitReq As DayReqWithChqImage = CType(dtLimit.Value, DayReqWithChqImage)
                            If stSaveLimitReq.LimitReq.DocketNo = iDocketNo Then
                                stSaveLimitReq.ImageData = Image
                                umlimit.Item(dtLimit.Key) = stSaveLimitReq
                                m_htLimitReqs.Item(dt.Key) = umlimit
                                ' Leaving at once matters: umlimit has just been written to while
                                ' being enumerated, and moving on to its next entry would throw.
                                Exit Sub
                            End If
                        End If
                    Next

                End If
            Next

        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the client's morning LimitClosed value reads "LC" as text, and False for
    ''' any other value. The client code is trimmed before lookup, and an unknown client or missing
    ''' morning record returns False by falling off the end.
    ''' </summary>
    Public Function IsClCdLimitClosed(ByVal sClientCode As String) As Boolean
        Try

            If m_htLimitReqs.Contains(sClientCode.Trim) = True Then
                Dim htLimit As Hashtable = m_htLimitReqs.Item(sClientCode.Trim)
                If htLimit.Contains(0) Then
                    Dim stInitData As LimitStructure.mdlStructureServer.InitLimitData = htLimit.Item(0)
                    If (stInitData.LimitClosed.ToString = "LC") Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
    End Function
End Class
