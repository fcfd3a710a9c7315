Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Services

''' <summary>
''' The company file picker. It lists the company files at the chosen location, takes the user id
''' and password, and connects through MakeAPIConnection. The ODBC values are kept only for the
''' settings file.
''' </summary>
Public Class DataSource
    Public ODBCMode As String = ""
    Public ODBCUserID As String = ""
    Public ODBCPassword As String = ""
    Public ODBCDataFile As String = ""
    Public ODBCProduct As String = ""
    Public ODBCDriver As String = ""

    ''' <summary>
    ''' The files listed, in the order of LstFiles.
    ''' </summary>
    Private ListedFiles As New List(Of MYOB.AccountRight.SDK.Contracts.CompanyFile)
    Private Filling As Boolean

    ''' <summary>
    ''' Online files: the configuration with the program's keys and the store of the sign-in tokens.
    ''' </summary>
    Public Sub DS_SetupCloudAPIConfig()
        APIConfig = New ApiConfiguration(APIKey, APISecret, "http://desktop")
        If APITokens Is Nothing Then APITokens = New MYOBCloudTokens
        APICloud = True
    End Sub

    ''' <summary>
    ''' The service that lists the company files, for the current APIConfig. A network location
    ''' gets its configuration from the server name.
    ''' </summary>
    Public Sub SetUpCompanyFileService()
        If APILocation = "N" Then
            APIConfigText = "http://" & APIServerName & ":8080/accountright"
            APIConfig = New ApiConfiguration(APIConfigText)
        End If
        APICompanyFileService = New CompanyFileService(APIConfig, Nothing, APITokens)
    End Sub

    ''' <summary>
    ''' Opens APIDataFile with APICredentials and reads the company's details. On failure the
    ''' connection error is shown and GotCompanyInfo is False.
    ''' </summary>
    Public Sub MakeAPIConnection(ByRef GotCompanyInfo As Boolean)
        Dim CoInfo As MYOB.AccountRight.SDK.Contracts.Version2.Company.CompanyInformation
        Dim AddressLines() As String
        Dim I As Integer

        GotCompanyInfo = False
        Try
            Dim CoInfoService As New MYOB.AccountRight.SDK.Services.Company.CompanyInformationService(APIConfig, Nothing, APITokens)
            CoInfo = CoInfoService.Get(APIDataFile, APICredentials)
        Catch ex As Exception
            sX = SelreliaExceptionInterpreter.InterpretMYOBException(ex)
            iMsgR = MsgBox(sX, MsgBoxStyle.OkOnly, "MYOB Connection Error")
            Exit Sub
        End Try

        ReportCompany = CoInfo.CompanyName & ""
        CompanyAddress = CoInfo.Address & ""
        For I = 1 To UBound(Address)
            Address(I) = ""
        Next
        ' Address(1) to Address(5) are the lines of the company address, as the report heading
        ' prints them.
        AddressLines = Split(Replace(CompanyAddress, vbCrLf, vbLf), vbLf)
        For I = 0 To UBound(AddressLines)
            If I + 1 > UBound(Address) Then Exit For
            Address(I + 1) = Trim(AddressLines(I))
        Next
        DBasePhone = CoInfo.PhoneNumber & ""
        DBaseFax = CoInfo.FaxNumber & ""
        CompanySerialNumber = CoInfo.SerialNumber & ""
        CompanyFileName = APIDataFile.Name & ""
        UserCountry = CoInfo.Country & ""
        DBaseCountry = UserCountry
        If CoInfo.UseMultiCurrency Then UsingForeignCurrency = -1 Else UsingForeignCurrency = 0
        If CoInfo.UseCategories Then CategoryTracking = "ON" Else CategoryTracking = "OFF"
        ' The tax name and supplier term follow the company's country, as at start-up.
        SupplierTerm = "Supplier "
        If UserCountry = "NZ" Or UserCountry = "AUS" Or UserCountry = "AU" Or UserCountry = "MY" Or UserCountry = "SG" Then GSTName = "GST"
        If UserCountry = "UK" Then GSTName = "VAT"
        If UserCountry = "USA" Then
            GSTName = "TAX"
            SupplierTerm = "Vendor "
        End If
        If CoInfo.ReceivablesAccount IsNot Nothing Then CompanyInfo.LinkedReceivablesAcCode = CoInfo.ReceivablesAccount.DisplayID
        If CoInfo.ReceivablesFreightAccount IsNot Nothing Then CompanyInfo.LinkedReceivablesFreightAcCode = CoInfo.ReceivablesFreightAccount.DisplayID
        If CoInfo.PayablesAccount IsNot Nothing Then CompanyInfo.LinkedPayablesAcCode = CoInfo.PayablesAccount.DisplayID
        If CoInfo.PayablesFreightAccount IsNot Nothing Then CompanyInfo.LinkedPayablesFreightAcCode = CoInfo.PayablesFreightAccount.DisplayID
        LinkedAccountsRead = True
        ' What was read from another file is read again from this one.
        TaxCodesRead = False
        FullItemsHaveBeenRead = False
        InventoryItemsHaveBeenRead = False
        FullItemsRead = False
        CustomersHaveBeenReadByID = False
        SuppliersHaveBeenReadByID = False
        LocationsHaveBeenRead = False
        StockByLocationHaveBeenRead = False
        CustomListsCustomerLoaded = False
        CustomListsSupplierLoaded = False
        CustomListsItemLoaded = False
        BSAcsLoaded = False
        GotCompanyInfo = True
    End Sub

    Private Sub DataSource_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        Filling = True
        If APILocation = "N" Then
            OptNetwork.Checked = True
        ElseIf APILocation = "C" Then
            OptOnline.Checked = True
        Else
            OptLocal.Checked = True
        End If
        TxtServer.Text = APIServerName
        TxtServer.Enabled = OptNetwork.Checked
        If APIUserID = "" Then APIUserID = "Administrator"
        TxtUserID.Text = APIUserID
        TxtPassword.Text = APIPassword
        Filling = False
        ListCompanyFiles()
    End Sub

    ''' <summary>
    ''' Sets up the configuration for the chosen location and lists its company files, selecting
    ''' the saved one.
    ''' </summary>
    Private Sub ListCompanyFiles()
        LstFiles.Items.Clear()
        ListedFiles.Clear()
        If OptNetwork.Checked Then
            APILocation = "N"
            APIServerName = Trim(TxtServer.Text)
        ElseIf OptOnline.Checked Then
            APILocation = "C"
            DS_SetupCloudAPIConfig()
        Else
            APILocation = "L"
            APIConfig = New ApiConfiguration("http://localhost:8080/accountright")
        End If
        SetUpCompanyFileService()
        Try
            For Each CoFile In APICompanyFileService.GetRange()
                ListedFiles.Add(CoFile)
                LstFiles.Items.Add(CoFile.Name)
                If CoFile.Id.ToString = APIFileUID Then LstFiles.SelectedIndex = LstFiles.Items.Count - 1
            Next
        Catch ex As Exception
            sX = SelreliaExceptionInterpreter.InterpretMYOBException(ex)
            iMsgR = MsgBox(sX, MsgBoxStyle.OkOnly, "MYOB Connection Error")
        End Try
        If LstFiles.SelectedIndex < 0 And LstFiles.Items.Count > 0 Then LstFiles.SelectedIndex = 0
    End Sub

    Private Sub OptLocation_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptLocal.CheckedChanged, OptNetwork.CheckedChanged, OptOnline.CheckedChanged
        TxtServer.Enabled = OptNetwork.Checked
        If Filling Or Not CType(sender, RadioButton).Checked Then Exit Sub
        ListCompanyFiles()
    End Sub

    Private Sub CmdList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdList.Click
        ListCompanyFiles()
    End Sub

    ''' <summary>
    ''' Connects to the chosen file. The dialog closes, and the choice is saved, only when the
    ''' company details could be read; otherwise it stays open for another try.
    ''' </summary>
    Private Sub CmdConnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdConnect.Click
        If LstFiles.SelectedIndex < 0 Then
            iMsgR = MsgBox("Please select a company file", MsgBoxStyle.Information, "Company File")
            Exit Sub
        End If
        APIDataFile = ListedFiles(LstFiles.SelectedIndex)
        APIFileUID = APIDataFile.Id.ToString
        APIUserID = Trim(TxtUserID.Text)
        If APIUserID = "" Then APIUserID = "Administrator"
        APIPassword = TxtPassword.Text
        If APILocation = "N" Then
            APIServerName = Trim(TxtServer.Text)
            ' A listed address naming localhost is pointed at the server, as at start-up.
            Try
                APIDataFile.Uri = New Uri(APIDataFile.Uri.AbsoluteUri.Replace("localhost", APIServerName))
            Catch ex As Exception
            End Try
        End If
        APICredentials = New CompanyFileCredentials(APIUserID, APIPassword)
        Me.Cursor = Cursors.WaitCursor
        MakeAPIConnection(GotCompanyInfo)
        Me.Cursor = Cursors.Default
        If Not GotCompanyInfo Then Exit Sub
        WriteSystemFile()
        Me.Close()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub
End Class
