' Stands in for the accounting SDK's (MYOB.AccountRight.SDK) company services: the custom lists and the company information,
' read from the local JSON company file.

Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2.Company

Namespace MYOB.AccountRight.SDK.Services.Company

    Public Class CustomListService
        Inherits ReadableRangeService(Of CustomList)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class CompanyInformationService
        Inherits ServiceBase

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub

        Public Function [Get](ByVal cf As CompanyFile, ByVal credentials As CompanyFileCredentials) As CompanyInformation
            Dim file = CompanyFileStore.Open(cf, credentials)
            Dim token = file.Document("CompanyInformation")
            Dim info = If(token Is Nothing, New CompanyInformation(), token.ToObject(Of CompanyInformation)(CompanyFileStore.Serializer))
            ' Empty name, serial number or country are filled from the file's Name, SerialNumber
            ' and Country entries; the SDK returns the server's company information unchanged.
            If String.IsNullOrEmpty(info.CompanyName) Then info.CompanyName = CType(file.Document("Name"), String)
            If String.IsNullOrEmpty(info.SerialNumber) Then info.SerialNumber = CType(file.Document("SerialNumber"), String)
            If String.IsNullOrEmpty(info.Country) Then info.Country = CType(file.Document("Country"), String)
            Return info
        End Function
    End Class

End Namespace
