' Stands in for the accounting SDK's (MYOB.AccountRight.SDK) service base classes: the company file list, the range read
' (GetRange with the OData query forms) and, for the services that write, Get, Insert and Update.
' The work is done on the local JSON company files (see CompanyFileStore).

Imports System.Text.RegularExpressions
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports Newtonsoft.Json.Linq

Namespace MYOB.AccountRight.SDK.Services

    Public Enum ErrorLevel
        IgnoreWarnings
        WarningsAsErrors
    End Enum

    Public Class ServiceBase
        Protected ReadOnly Configuration As ApiConfiguration

        ''' <summary>
        ''' webRequestFactory and keyService are ignored in this stub, while the SDK uses them to
        ''' build its web requests and to get OAuth keys.
        ''' </summary>
        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            Configuration = config
        End Sub
    End Class

    Public Class CompanyFileService
        Inherits ServiceBase

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub

        Public Function GetRange() As CompanyFile()
            Return CompanyFileStore.ListFiles(Configuration).ToArray()
        End Function
    End Class

    Public Class ReadableRangeService(Of T)
        Inherits ServiceBase

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub

        ' The name of the record array in the company file document.
        Friend Overridable ReadOnly Property RecordKey As String
            Get
                Return GetType(T).Name
            End Get
        End Property

        Friend Overridable Function ReadRecords(ByVal file As StoredCompanyFile) As IEnumerable(Of JObject)
            Return file.Records(RecordKey).OfType(Of JObject)()
        End Function

        Public Function GetRange(ByVal cf As CompanyFile, ByVal query As String, ByVal credentials As CompanyFileCredentials, Optional ByVal eTag As String = Nothing) As PagedCollection(Of T)
            Dim file = CompanyFileStore.Open(cf, credentials)
            Dim count As Long
            Dim nextQuery As String = Nothing
            Dim page = New RangeQuery(query).Apply(ReadRecords(file), count, nextQuery)
            Dim result As New PagedCollection(Of T)
            result.Items = page.Select(Function(r) r.ToObject(Of T)(CompanyFileStore.Serializer)).ToArray()
            result.Count = count
            If nextQuery IsNot Nothing Then result.NextPageLink = New Uri(file.Uri & "/" & RecordKey & nextQuery)
            Return result
        End Function
    End Class

    ' A service whose records can be read one by one, added and replaced.
    Public Class MutableRangeService(Of T As BaseEntity)
        Inherits ReadableRangeService(Of T)

        ''' <summary>
        ''' This stub offers no Delete and no async forms, unlike the SDK's MutableRangeService.
        ''' </summary>
        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub

        Private Shared Function IndexOf(ByVal records As JArray, ByVal uid As Guid) As Integer
            For i = 0 To records.Count - 1
                Dim found As Guid
                If Guid.TryParse(CType(records(i)("UID"), String), found) AndAlso found = uid Then Return i
            Next
            Return -1
        End Function

        Public Function [Get](ByVal cf As CompanyFile, ByVal uid As Guid, ByVal credentials As CompanyFileCredentials) As T
            Dim records = CompanyFileStore.Open(cf, credentials).Records(RecordKey)
            Dim i = IndexOf(records, uid)
            If i < 0 Then Throw ApiCommunicationException.FromStatus(404, "Not Found")
            Return records(i).ToObject(Of T)(CompanyFileStore.Serializer)
        End Function

        ' Adds the entity as a new record with a new UID (and the next number when it has none);
        ' returns the new record's address.
        Public Function Insert(ByVal cf As CompanyFile, ByVal entity As T, ByVal credentials As CompanyFileCredentials, Optional ByVal errorLevel As ErrorLevel = ErrorLevel.IgnoreWarnings) As String
            ' errorLevel is ignored in this stub, while in the SDK WarningsAsErrors makes the API
            ' refuse a write that raises only warnings.
            Dim file = CompanyFileStore.Open(cf, credentials)
            Dim records = file.Records(RecordKey)
            Dim record = JObject.FromObject(entity, CompanyFileStore.Serializer)
            Dim uid = Guid.NewGuid()
            record("UID") = uid.ToString()
            record("RowVersion") = NewRowVersion()
            Dim numberField = {"Number", "InventoryJournalNumber", "DisplayID"}.FirstOrDefault(Function(n) GetType(T).GetProperty(n) IsNot Nothing)
            If numberField IsNot Nothing AndAlso String.IsNullOrEmpty(CType(record(numberField), String)) Then
                record(numberField) = NextNumber(NumberedTogether(file, numberField), numberField)
            End If
            Dim lines = TryCast(record("Lines"), JArray)
            If lines IsNot Nothing Then
                For i = 0 To lines.Count - 1
                    Dim line = TryCast(lines(i), JObject)
                    If line IsNot Nothing AndAlso If(CType(line("RowID"), Integer?), 0) = 0 Then line("RowID") = i + 1
                Next
            End If
            records.Add(record)
            file.Save()
            Return file.Uri & "/" & RecordKey & "/" & uid.ToString()
        End Function

        ' Replaces the record that has the entity's UID.
        Public Sub Update(ByVal cf As CompanyFile, ByVal entity As T, ByVal credentials As CompanyFileCredentials, Optional ByVal errorLevel As ErrorLevel = ErrorLevel.IgnoreWarnings)
            ' errorLevel is ignored, and the entity's RowVersion is never compared with the stored
            ' one, where the API refuses an update that carries an out-of-date RowVersion.
            Dim file = CompanyFileStore.Open(cf, credentials)
            Dim records = file.Records(RecordKey)
            Dim i = IndexOf(records, entity.UID)
            If i < 0 Then Throw ApiCommunicationException.FromStatus(404, "Not Found")
            Dim record = JObject.FromObject(entity, CompanyFileStore.Serializer)
            record("RowVersion") = NewRowVersion()
            records(i) = record
            file.Save()
        End Sub

        ' The records that share one number sequence: every record kind of the same contract namespace with
        ' that number field (sale invoices and orders; bills and purchase orders; adjustments and builds).
        Private Shared Function NumberedTogether(ByVal file As StoredCompanyFile, ByVal field As String) As IEnumerable(Of JObject)
            Dim kinds = GetType(T).Assembly.GetTypes().Where(Function(k) k.Namespace = GetType(T).Namespace AndAlso GetType(BaseEntity).IsAssignableFrom(k) AndAlso k.GetProperty(field) IsNot Nothing)
            Return kinds.SelectMany(Function(k) file.ExistingRecords(k.Name))
        End Function

        Private Shared Function NewRowVersion() As String
            Return DateTime.UtcNow.Ticks.ToString()
        End Function

        ' The number after the highest one in use, keeping its prefix and width ("00000041" -> "00000042").
        Private Shared Function NextNumber(ByVal records As IEnumerable(Of JObject), ByVal field As String) As String
            Dim prefix = ""
            Dim width = 8
            Dim highest As Long = 0
            For Each record In records
                Dim m = Regex.Match(If(CType(record(field), String), ""), "^(.*?)(\d{1,18})$")
                If Not m.Success Then Continue For
                Dim n = Long.Parse(m.Groups(2).Value)
                If n >= highest Then
                    highest = n
                    prefix = m.Groups(1).Value
                    width = m.Groups(2).Value.Length
                End If
            Next
            Return prefix & (highest + 1).ToString().PadLeft(width, "0"c)
        End Function
    End Class

End Namespace
