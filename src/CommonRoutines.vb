' Reads the whole chart of accounts from the AccountRight data file through the SDK, sorted by
' DisplayID and gathered page by page. It then copies each account into the shared Ac fields and
' passes qualifying ones to Dt_UpdateAccounts along with the caller's counters. The API
' configuration, tokens, data file and credentials must be set before the call.
Imports System
Imports System.Drawing.Printing
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Communication
Imports System.ComponentModel
Imports System.Net.Http
Imports Newtonsoft.Json
Partial Module CommonRoutines

    Public AccountValid As Boolean
    Private Done3, Done2, Done1 As Short
    Private FoundSale As Boolean

#Region "MYOB AccountRight Version 2 (new MYOB) - DataBase Read Program Sections"

    Public Sub ReadAccountsByID(ByRef AcCode() As String, ByRef AcName() As String, ByRef AcType() As String, ByRef AcSubType() As String,
                                ByRef AcLevel() As Short, ByRef TotAcSub As Short, ByRef MaxAcSub As Short)

        ' CHECK THROUGH (ALL) ACCOUNTS IN MYOB

        RecCount = 0
        ' With MaxAcSub at zero, each ReDim below leaves a one-element array, so all earlier
        ' contents are discarded, even if the read then fails.
        TotAcSub = 0 ' Init our sub-Accounts file size
        MaxAcSub = 0 'Indexes...

        ' Initialise these arrays, possibly from a non-accountright read rtn
        ReDim AcGuid(MaxAcSub)
        ReDim AcUID(MaxAcSub)
        ReDim AcCode(MaxAcSub)
        ReDim AcName(MaxAcSub)
        ReDim AcType(MaxAcSub)
        ReDim AcSubType(MaxAcSub)
        ReDim AcLevel(MaxAcSub)
        ReDim AcParentCode(MaxAcSub)
        ReDim AcGSTCode(MaxAcSub)
        ReDim AcOpBal(MaxAcSub)

        Dim AccountsPage As Version2.PagedCollection(Of GeneralLedger.Account)
        Dim AccountSvc As New GeneralLedger.AccountService(APIConfig, Nothing, APITokens)

        Dim MyAccounts As New Collection
        Dim oneAccount = New GeneralLedger.Account
        Try
            sX = "?$orderby=DisplayID"
            AccountsPage = AccountSvc.GetRange(APIDataFile, sX, APICredentials)
            For Each oneAccount In AccountsPage.Items
                MyAccounts.Add(oneAccount)

            Next

            ' Each page holds only part of the list, so the next-page query is followed until the
            ' service returns no link.
            Do Until AccountsPage.NextPageLink Is Nothing
                AccountsPage = AccountSvc.GetRange(APIDataFile, AccountsPage.NextPageLink.Query, APICredentials)
                For Each oneAccount In AccountsPage.Items
                    MyAccounts.Add(oneAccount)

                Next
            Loop
        Catch ex As Exception
            ' Any exception while paging lands here, not only an empty list. Okay is set False and
            ' accounts already gathered are dropped.
            sX = "No Accounts found"
            iMsgR = MsgBox(sX)
            Okay = False
            Exit Sub
        End Try

        For Each oneAccount In MyAccounts
            ' Progress setup runs once, on the first account. Setting Maximum to the count plus
            ' one keeps Value within range as RecCount climbs.
            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = MyAccounts.Count + 1
                Progress.Show()
                Progress.Text = "Reading Accounts ..."
                ProgressShowing = True
            End If
            sCrtGuid = oneAccount.UID

            ' Store returned values into Ac.??? variables
            Ac.UID = oneAccount.UID.ToString
            Ac.Code = oneAccount.DisplayID
            Ac.Name = oneAccount.Name
            Ac.Descr = oneAccount.Description
            Ac.Type = "H"
            ' Header accounts keep "H" and all others become "D".
            If Not oneAccount.IsHeader Then Ac.Type = "D"
            Ac.Level = oneAccount.Level
            Ac.ParentID = 0


            'Next line may fail if no parent account code
            Try
                Ac.ParentCode = oneAccount.ParentAccount.DisplayID

            Catch ex As Exception
                Ac.ParentCode = ""

            End Try

            ' The same guard as for the parent code applies: an account without a tax code gets an
            ' empty GSTCode.
            Try
                Ac.GSTCode = oneAccount.TaxCode.Code

            Catch ex As Exception
                Ac.GSTCode = ""

            End Try
            AcExchID = 0
            XBalance = oneAccount.OpeningBalance

            'Next statement checks for a valid account code to avoid import errors
            Okay = True
            sX = Microsoft.VisualBasic.Left(Ac.Code, 1) 'Extract first character of account code
            ' This is a string comparison on the first character. With LowestAcLD "2", code
            ' "1-1000" gives "1" < "2", so the account is skipped. An empty LowestAcLD disables
            ' the check.
            If Not LowestAcLD = "" And sX < LowestAcLD Then Okay = False
            'Save this account...
            If Ac.Level > 0 And Okay Then
                Dt_UpdateAccounts(TotAcSub, MaxAcSub)       'saves to data array
                ' Any saved account whose first character sorts before "4", such as "1-1100", sets
                ' BSAcsLoaded.
                If sX < "4" Then BSAcsLoaded = True
            End If
            RecCount += 1
            Progress.PBar.Value = RecCount
            ' DoEvents lets the form repaint and lets key presses update EscapeKeyPressed during
            ' the loop.
            Application.DoEvents()
            If EscapeKeyPressed Then Exit For

        Next

        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If
        ' Escape exits after the form is closed but before AccountsLoadedByID is set, so a partial
        ' list is not marked as loaded.
        If EscapeKeyPressed Then Exit Sub
        AccountsLoadedByID = True ' record that we now have loaded the chart of accounts

    End Sub

#End Region


End Module
