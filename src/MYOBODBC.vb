Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Services.GeneralLedger

''' <summary>
''' Connection to the company file: the saved passwords' encoding, the tax codes and the linked
''' accounts.
''' </summary>
Module MYOBODBC
    Public gdbMYOBConnection As System.Data.Odbc.OdbcConnection

    ''' <summary>
    ''' The passwords in CargoSettings.Ini are kept in this reversible encoding.
    ''' </summary>
    Public Function Encrypt(ByVal sPW As String) As String
        Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(sPW & ""))
    End Function

    Public Function Decrypt(ByVal sPW As String) As String
        Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(sPW & ""))
    End Function

    ''' <summary>
    ''' Fills the LinkedGST arrays (1 to TotLinkedTaxSub) from the company file's tax codes.
    ''' </summary>
    Public Sub ReadTaxCodes(ByRef TotLinkedTaxSub As Short)
        Dim TaxCodeSrv As New TaxCodeService(APIConfig, Nothing, APITokens)
        Dim TaxCodes As PagedCollection(Of TaxCode) = TaxCodeSrv.GetRange(APIDataFile, "", APICredentials)
        TotLinkedTaxSub = 0
        MaxLinkedTaxSub = TaxCodes.Items.Count
        LinkedGSTCodes = MaxLinkedTaxSub
        ReDim LinkedGSTCode(MaxLinkedTaxSub), LinkedGSTCodeGUID(MaxLinkedTaxSub), LinkedGSTCodeUID(MaxLinkedTaxSub), LinkedGSTRate(MaxLinkedTaxSub)
        ReDim LinkedGSTCollectedAcCode(MaxLinkedTaxSub), LinkedGSTPaidAcCode(MaxLinkedTaxSub)
        For Each TaxCd As TaxCode In TaxCodes.Items
            TotLinkedTaxSub += 1
            LinkedGSTCode(TotLinkedTaxSub) = TaxCd.Code
            LinkedGSTCodeGUID(TotLinkedTaxSub) = TaxCd.UID
            LinkedGSTCodeUID(TotLinkedTaxSub) = TaxCd.UID.ToString
            LinkedGSTRate(TotLinkedTaxSub) = TaxCd.Rate
            If TaxCd.TaxCollectedAccount IsNot Nothing Then LinkedGSTCollectedAcCode(TotLinkedTaxSub) = TaxCd.TaxCollectedAccount.DisplayID
            If TaxCd.TaxPaidAccount IsNot Nothing Then LinkedGSTPaidAcCode(TotLinkedTaxSub) = TaxCd.TaxPaidAccount.DisplayID
        Next
        TaxCodesRead = True
    End Sub

    ''' <summary>
    ''' Sets CompanyInfo's receivable and payable (and freight) account codes from the company file.
    ''' </summary>
    Public Sub ReadLinkedAccounts()
        Dim CompanySrv As New MYOB.AccountRight.SDK.Services.Company.CompanyInformationService(APIConfig, Nothing, APITokens)
        Dim CoInfo = CompanySrv.Get(APIDataFile, APICredentials)
        If CoInfo.ReceivablesAccount IsNot Nothing Then CompanyInfo.LinkedReceivablesAcCode = CoInfo.ReceivablesAccount.DisplayID
        If CoInfo.ReceivablesFreightAccount IsNot Nothing Then CompanyInfo.LinkedReceivablesFreightAcCode = CoInfo.ReceivablesFreightAccount.DisplayID
        If CoInfo.PayablesAccount IsNot Nothing Then CompanyInfo.LinkedPayablesAcCode = CoInfo.PayablesAccount.DisplayID
        If CoInfo.PayablesFreightAccount IsNot Nothing Then CompanyInfo.LinkedPayablesFreightAcCode = CoInfo.PayablesFreightAccount.DisplayID
        LinkedAccountsRead = True
    End Sub
End Module
