' Pulls employee cards and jobs from an AccountRight company file through the SDK services and
' copies them into 1-based parallel arrays on DataTransfer; it also fills a fixed list of
' identifier labels. Both readers follow the same path: reset the counters and arrays, page
' through GetRange results into a local Collection, then filter each record and store it, growing
' the arrays together by 100 slots at a time. They rely on module-level state (APIConfig,
' APITokens, APIDataFile, APICredentials and the sCrt/XCrt scratch variables). They report success
' through EmployeeCardsRead and JobsRead, and failure through Okay.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Contact
Imports MYOB.AccountRight.SDK.Services.GeneralLedger

Partial Module CommonRoutines


    ''' <summary>
    ''' Loads every active employee card that yields a name. If any fetch fails, it shows a message,
    ''' sets Okay to False and returns without setting EmployeeCardsRead, and any pages already
    ''' fetched are discarded.
    ''' </summary>
    Public Sub ReadEmployeeCardsByID(ByRef EmplCardUID() As String, ByRef EmplFirstName() As String, ByRef EmplLastName() As String, ByRef EmplName() As String, ByRef TotEmplSub As Short, ByRef MaxEmplSub As Short)

        Dim EmplAPI As EmployeeService
        Dim EmplResult As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.Contact.Employee)
        Dim EmplCard As MYOB.AccountRight.SDK.Contracts.Version2.Contact.Employee
        Dim CardList As New Collection

        ' Counters restart at zero and the arrays shrink to a single unused element, index 0, so
        ' storing the first card at index 1 forces the first growth to 100.
        TotEmplSub = 0
        MaxEmplSub = 0


        ReDim DataTransfer.EmplGUID(MaxEmplSub)
        ReDim EmplCardUID(MaxEmplSub)

        ReDim DataTransfer.EmplDisplayID(MaxEmplSub)
        ReDim EmplFirstName(MaxEmplSub)
        ReDim EmplLastName(MaxEmplSub)
        ReDim EmplName(MaxEmplSub)
        ReDim DataTransfer.EmplAdded(MaxEmplSub)

        ReDim DataTransfer.EmplList1(MaxEmplSub)
        ReDim DataTransfer.EmplList2(MaxEmplSub)
        ReDim DataTransfer.EmplList3(MaxEmplSub)
        ReDim DataTransfer.EmplField1(MaxEmplSub)
        ReDim DataTransfer.EmplField2(MaxEmplSub)
        ReDim DataTransfer.EmplField3(MaxEmplSub)

        EmplAPI = New EmployeeService(APIConfig, Nothing, APITokens)
        Try
            sX = "?$orderby=UID"
            EmplResult = EmplAPI.GetRange(APIDataFile, sX, APICredentials)
            For Each EmplCard In EmplResult.Items
                CardList.Add(EmplCard)
            Next
            ' Each page's NextPageLink query is fed back to GetRange until no link is returned, so
            ' all pages are gathered before any filtering happens.
            Do While EmplResult.NextPageLink IsNot Nothing
                EmplResult = EmplAPI.GetRange(APIDataFile, EmplResult.NextPageLink.Query, APICredentials)
                For Each EmplCard In EmplResult.Items
                    CardList.Add(EmplCard)
                Next
            Loop
        Catch ex As Exception
            sX = "No Employee Cards found"
            iMsgR = MsgBox(sX)
            Okay = False
            Exit Sub
        End Try

        For Each EmplCard In CardList
            ' Inactive cards are skipped and take no slot.
            If EmplCard.IsActive = False Then Continue For
            XCrtGuid = EmplCard.UID
            sCrtUID = EmplCard.UID.ToString
            sCrtName = ""
            ' Individuals get a "Last, First" display name. For example, last name Smith and first
            ' name Jo gives "Smith, Jo", and a first name alone gives "Jo". If both are empty the
            ' name stays "" and the card is dropped at the check below.
            If EmplCard.IsIndividual = True Then
                sCrtCardID = EmplCard.DisplayID
                sCrtFirstName = EmplCard.FirstName
                sCrtLastName = EmplCard.LastName
                If sCrtLastName = "" Then
                Else
                    sCrtName = sCrtLastName
                End If
                If sCrtFirstName = "" Then
                Else
                    If sCrtLastName = "" Then
                        sCrtName = sCrtFirstName
                    Else
                        sCrtName = sCrtName & ", " & sCrtFirstName
                    End If

                End If


            Else
                ' Non-individual cards keep no display ID or name parts, and the company name
                ' becomes the display name.
                sCrtCardID = ""
                sCrtFirstName = ""
                sCrtLastName = ""
                sCrtName = EmplCard.CompanyName
            End If
            ' Any error reading a custom list or field value, such as an absent value, stores an
            ' empty string instead of stopping the load.
            Try
                sCrtList1 = EmplCard.CustomList1.Value.ToString
            Catch ex As Exception
                sCrtList1 = ""
            End Try
            Try
                sCrtList2 = EmplCard.CustomList2.Value.ToString
            Catch ex As Exception
                sCrtList2 = ""
            End Try
            Try
                sCrtList3 = EmplCard.CustomList3.Value.ToString
            Catch ex As Exception
                sCrtList3 = ""
            End Try
            Try
                sCrtField1 = EmplCard.CustomField1.Value.ToString
            Catch ex As Exception
                sCrtField1 = ""
            End Try
            Try
                sCrtField2 = EmplCard.CustomField2.Value.ToString
            Catch ex As Exception
                sCrtField2 = ""
            End Try
            Try
                sCrtField3 = EmplCard.CustomField3.Value.ToString
            Catch ex As Exception
                sCrtField3 = ""
            End Try

            ' Cards without a name are not stored, so TotEmplSub counts only stored cards.
            If sCrtName = "" Then Continue For
            ' Only the counters are passed back for growth; the GUID, display ID and custom values
            ' reach the callee through the module-level variables set above, so they must be
            ' filled first.
            Call Dt_UpdateEmployeeCards(sCrtUID, sCrtFirstName, sCrtLastName, sCrtName, TotEmplSub, MaxEmplSub)

        Next

        EmployeeCardsRead = True

    End Sub


    ''' <summary>
    ''' Appends one employee at the next 1-based slot, growing every array by 100 when the slot
    ''' passes the upper bound. For example, with MaxEmplSub at 100 and TotEmplSub becoming 101, the
    ''' arrays grow to an upper bound of 200 and keep their entries. Index 0 never holds a card, and
    ''' EmplAdded is grown but not written.
    ''' </summary>
    Public Sub Dt_UpdateEmployeeCards(ByRef sCrtUID As String, ByRef sCrtFirstName As String, ByRef sCrtLastName As String, ByRef sCrtName As String, ByRef TotEmplSub As Short, ByRef MaxEmplSub As Short)
        ' Add an Employee. 
        TotEmplSub = TotEmplSub + 1
        If TotEmplSub <= MaxEmplSub Then
        Else
            MaxEmplSub = MaxEmplSub + 100
            ReDim Preserve DataTransfer.EmplGUID(MaxEmplSub)
            ReDim Preserve DataTransfer.EmplCardUID(MaxEmplSub)
            ReDim Preserve DataTransfer.EmplDisplayID(MaxEmplSub)
            ReDim Preserve DataTransfer.EmplFirstName(MaxEmplSub)
            ReDim Preserve DataTransfer.EmplLastName(MaxEmplSub)
            ReDim Preserve DataTransfer.EmplName(MaxEmplSub)
            ReDim Preserve DataTransfer.EmplAdded(MaxEmplSub)

            ReDim Preserve DataTransfer.EmplList1(MaxEmplSub)
            ReDim Preserve DataTransfer.EmplList2(MaxEmplSub)
            ReDim Preserve DataTransfer.EmplList3(MaxEmplSub)
            ReDim Preserve DataTransfer.EmplField1(MaxEmplSub)
            ReDim Preserve DataTransfer.EmplField2(MaxEmplSub)
            ReDim Preserve DataTransfer.EmplField3(MaxEmplSub)


        End If


        ' XCrtGuid, sCrtCardID and the list and field values are module-level, not parameters, so
        ' they hold whatever the caller last set.
        DataTransfer.EmplGUID(TotEmplSub) = XCrtGuid

        DataTransfer.EmplCardUID(TotEmplSub) = sCrtUID
        DataTransfer.EmplDisplayID(TotEmplSub) = sCrtCardID

        DataTransfer.EmplFirstName(TotEmplSub) = sCrtFirstName
        DataTransfer.EmplLastName(TotEmplSub) = sCrtLastName
        DataTransfer.EmplName(TotEmplSub) = sCrtName

        DataTransfer.EmplList1(TotEmplSub) = sCrtList1
        DataTransfer.EmplList2(TotEmplSub) = sCrtList2
        DataTransfer.EmplList3(TotEmplSub) = sCrtList3
        DataTransfer.EmplField1(TotEmplSub) = sCrtField1
        DataTransfer.EmplField2(TotEmplSub) = sCrtField2
        DataTransfer.EmplField3(TotEmplSub) = sCrtField3

    End Sub


    ''' <summary>
    ''' Fills slots 1 to 26 with "Identifier A" through "Identifier Z", since Chr(65) is A. The
    ''' caller's array needs an upper bound of at least 26, and slot 0 is untouched.
    ''' </summary>
    Public Sub ReadIdentifiers(ByRef IDFDescr() As String)

        'Sets-up and reads Identifiers. 
        For N = 1 To 26

            IDFDescr(N) = "Identifier " & Chr((64 + N))
        Next N


    End Sub

    ''' <summary>
    ''' Loads jobs ordered by number into the DataTransfer job arrays. It uses the same paging and
    ''' failure handling as the employee load and sets JobsRead when done.
    ''' </summary>
    Sub ReadJobs()
        Dim JobAPI As JobService
        Dim JobResult As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.Job)
        Dim Job As MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.Job
        Dim JobList As New Collection

        TotJobSub = 0
        MaxJobSub = 0

        ReDim DataTransfer.JobUID(MaxJobSub)
        ReDim DataTransfer.JobParentUID(MaxJobSub)
        ReDim DataTransfer.JobCustomerUID(MaxJobSub)
        ReDim DataTransfer.JobCode(MaxJobSub)
        ReDim DataTransfer.JobName(MaxJobSub)
        ReDim DataTransfer.JobDescr(MaxJobSub)
        ReDim DataTransfer.JobHeader(MaxJobSub)
        ReDim DataTransfer.JobLevel(MaxJobSub)
        ReDim DataTransfer.JobStart(MaxJobSub)
        ReDim DataTransfer.JobManager(MaxJobSub)
        ReDim DataTransfer.JobOpBal(MaxJobSub)
        ReDim DataTransfer.JobIsInactive(MaxJobSub)
        ReDim DataTransfer.JobFlag(MaxJobSub)

        JobAPI = New JobService(APIConfig, Nothing, APITokens)
        Try
            sX = "?$orderby=Number"
            JobResult = JobAPI.GetRange(APIDataFile, sX, APICredentials)
            For Each Job In JobResult.Items
                JobList.Add(Job)
            Next
            Do While JobResult.NextPageLink IsNot Nothing
                JobResult = JobAPI.GetRange(APIDataFile, JobResult.NextPageLink.Query, APICredentials)
                For Each Job In JobResult.Items
                    JobList.Add(Job)
                Next
            Loop
        Catch ex As Exception
            sX = "No Jobs found"
            iMsgR = MsgBox(sX)
            Okay = False
            Exit Sub
        End Try

        For Each Job In JobList

            XJobUID = Job.UID.ToString
            sTxt = Job.Number
            sX = Job.Description
            ' When FranchiseesOnly is set, jobs whose description contains FRANCHISOR in any
            ' letter case are skipped and take no slot.
            If FranchiseesOnly And InStr(UCase(sX), "FRANCHISOR") > 0 Then Continue For
            TotJobSub = TotJobSub + 1
            ' Growth works as for employees. JobStatus is grown here too, so the status write
            ' below has room from the first job onward.
            If TotJobSub <= MaxJobSub Then
            Else
                MaxJobSub = MaxJobSub + 100
                ReDim Preserve DataTransfer.JobUID(MaxJobSub)
                ReDim Preserve DataTransfer.JobParentUID(MaxJobSub)
                ReDim Preserve DataTransfer.JobCustomerUID(MaxJobSub)
                ReDim Preserve DataTransfer.JobCode(MaxJobSub)
                ReDim Preserve DataTransfer.JobName(MaxJobSub)
                ReDim Preserve DataTransfer.JobDescr(MaxJobSub)
                ReDim Preserve DataTransfer.JobHeader(MaxJobSub)
                ReDim Preserve DataTransfer.JobLevel(MaxJobSub)
                ReDim Preserve DataTransfer.JobStart(MaxJobSub)
                ReDim Preserve DataTransfer.JobManager(MaxJobSub)
                ReDim Preserve DataTransfer.JobOpBal(MaxJobSub)
                ReDim Preserve DataTransfer.JobIsInactive(MaxJobSub)
                ReDim Preserve DataTransfer.JobFlag(MaxJobSub)
                ReDim Preserve DataTransfer.JobStatus(MaxJobSub)
            End If
            DataTransfer.JobUID(TotJobSub) = XJobUID
            ' Customer and parent links are always written blank, level is written as zero and
            ' status as blank; CustSub is reset for each job.
            DataTransfer.JobCustomerUID(TotJobSub) = ""
            DataTransfer.JobParentUID(TotJobSub) = ""
            CustSub = 0
            sCrtStatus = ""
            DataTransfer.JobCode(TotJobSub) = Job.Number
            DataTransfer.JobName(TotJobSub) = Job.Name
            DataTransfer.JobDescr(TotJobSub) = Job.Description
            ' Header and inactive flags are only ever set to "Y". Otherwise the slot keeps its
            ' value, which is Nothing for slots added by ReDim.
            If Job.IsHeader = True Then DataTransfer.JobHeader(TotJobSub) = "Y"
            DataTransfer.JobLevel(TotJobSub) = 0
            Try
                ' Stores the first ten characters of the start date's text form. A job with no
                ' start date raises on Value, and "" is stored instead.
                DataTransfer.JobStart(TotJobSub) = Left(Job.StartDate.Value, 10)
            Catch ex As Exception
                DataTransfer.JobStart(TotJobSub) = ""
            End Try

            DataTransfer.JobManager(TotJobSub) = Job.Manager
            DataTransfer.JobStatus(TotJobSub) = sCrtStatus
            If Not Job.IsActive Then DataTransfer.JobIsInactive(TotJobSub) = "Y"

            sX = DataTransfer.JobCode(TotJobSub)
            ' LongestJobCode is not reset in this routine, so it holds the longest job code length
            ' seen across calls.
            If Len(sX) > LongestJobCode Then LongestJobCode = Len(sX)

        Next

        JobsRead = True


    End Sub

End Module
