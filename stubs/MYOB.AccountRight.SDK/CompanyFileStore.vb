' Stands in for the accounting API server behind the SDK (MYOB.AccountRight.SDK): each company file is one JSON document in the
' folder that the appSetting "CompanyFilesFolder" names (default: the folder CompanyFiles beside this
' assembly). The document holds the file's Id, Name, Country, SerialNumber, its Users (UserId, Password),
' its CompanyInformation and, under Records, one array of records per contract type (e.g. "ItemInvoice").

Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports MYOB.AccountRight.SDK.Contracts
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters
Imports Newtonsoft.Json.Linq

Namespace MYOB.AccountRight.SDK

    Friend NotInheritable Class CompanyFileStore

        Friend Shared ReadOnly Serializer As JsonSerializer = JsonSerializer.Create(New JsonSerializerSettings With {
            .NullValueHandling = NullValueHandling.Ignore,
            .DateParseHandling = DateParseHandling.None,
            .FloatParseHandling = FloatParseHandling.Decimal,
            .Converters = New List(Of JsonConverter) From {New StringEnumConverter()}})

        Friend Shared Function Folder() As String
            Dim setting As String = ConfigurationManager.AppSettings("CompanyFilesFolder")
            If String.IsNullOrEmpty(setting) Then
                Return Path.Combine(Path.GetDirectoryName(GetType(CompanyFileStore).Assembly.Location), "CompanyFiles")
            End If
            Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, setting))
        End Function

        Friend Shared Function BaseUrl(ByVal config As ApiConfiguration) As String
            Dim url As String = Nothing
            If config IsNot Nothing Then url = config.ApiBaseUrl
            If String.IsNullOrEmpty(url) Then url = ApiConfiguration.DefaultApiBaseUrl
            Return url.TrimEnd("/"c)
        End Function

        Friend Shared Function Load(ByVal filePath As String) As JObject
            Using reader As New JsonTextReader(New StreamReader(filePath))
                reader.DateParseHandling = DateParseHandling.None
                reader.FloatParseHandling = FloatParseHandling.Decimal
                Return JObject.Load(reader)
            End Using
        End Function

        Private Shared Function DocumentPaths() As String()
            Dim dir As String = Folder()
            If Not Directory.Exists(dir) Then Return New String() {}
            Dim paths = Directory.GetFiles(dir, "*.json")
            Array.Sort(paths, StringComparer.OrdinalIgnoreCase)
            Return paths
        End Function

        Friend Shared Function ListFiles(ByVal config As ApiConfiguration) As List(Of CompanyFile)
            Dim files As New List(Of CompanyFile)
            For Each filePath In DocumentPaths()
                Dim doc = Load(filePath)
                Dim id = Guid.Parse(CType(doc("Id"), String))
                files.Add(New CompanyFile With {.Id = id,
                                                .Name = CType(doc("Name"), String),
                                                .Country = CType(doc("Country"), String),
                                                .SerialNumber = CType(doc("SerialNumber"), String),
                                                .Uri = New Uri(BaseUrl(config) & "/" & id.ToString())})
            Next
            Return files
        End Function

        ' Finds the company file's document and checks the credentials against its users.
        Friend Shared Function Open(ByVal cf As CompanyFile, ByVal credentials As CompanyFileCredentials) As StoredCompanyFile
            Dim id As Guid = Guid.Empty
            If cf IsNot Nothing Then
                id = cf.Id
                If id = Guid.Empty AndAlso cf.Uri IsNot Nothing Then Guid.TryParse(cf.Uri.Segments.Last().TrimEnd("/"c), id)
            End If
            For Each filePath In DocumentPaths()
                Dim doc = Load(filePath)
                Dim docId As Guid
                If Not Guid.TryParse(CType(doc("Id"), String), docId) OrElse docId <> id Then Continue For
                If Not Authorised(doc, credentials) Then Throw ApiCommunicationException.FromStatus(401, "Unauthorized")
                Dim fileUri As String
                If cf.Uri IsNot Nothing Then fileUri = cf.Uri.AbsoluteUri.TrimEnd("/"c) Else fileUri = BaseUrl(Nothing) & "/" & id.ToString()
                Return New StoredCompanyFile(filePath, doc, fileUri)
            Next
            Throw ApiCommunicationException.FromStatus(404, "Not Found")
        End Function

        Private Shared Function Authorised(ByVal doc As JObject, ByVal credentials As CompanyFileCredentials) As Boolean
            If credentials Is Nothing Then Return False
            Dim users = TryCast(doc("Users"), JArray)
            If users Is Nothing Then Return False
            For Each user As JObject In users
                If String.Equals(CType(user("UserId"), String), If(credentials.Username, ""), StringComparison.OrdinalIgnoreCase) AndAlso
                   String.Equals(If(CType(user("Password"), String), ""), If(credentials.Password, ""), StringComparison.Ordinal) Then Return True
            Next
            Return False
        End Function

    End Class

    Friend Class StoredCompanyFile
        Friend ReadOnly FilePath As String
        Friend ReadOnly Document As JObject
        Friend ReadOnly Uri As String

        Friend Sub New(ByVal filePath As String, ByVal document As JObject, ByVal uri As String)
            Me.FilePath = filePath
            Me.Document = document
            Me.Uri = uri
        End Sub

        ' The records of one contract type; an absent array is created.
        Friend Function Records(ByVal key As String) As JArray
            Dim all = TryCast(Document("Records"), JObject)
            If all Is Nothing Then
                all = New JObject()
                Document("Records") = all
            End If
            Dim list = TryCast(all(key), JArray)
            If list Is Nothing Then
                list = New JArray()
                all(key) = list
            End If
            Return list
        End Function

        ' The records of one contract type, without creating an absent array.
        Friend Function ExistingRecords(ByVal key As String) As IEnumerable(Of JObject)
            Dim list = TryCast(Document.SelectToken("Records." & key), JArray)
            If list Is Nothing Then Return Enumerable.Empty(Of JObject)()
            Return list.OfType(Of JObject)()
        End Function

        Friend Sub Save()
            Dim temp = FilePath & ".tmp"
            Using writer As New StreamWriter(temp)
                Using jw As New JsonTextWriter(writer) With {.Formatting = Formatting.Indented}
                    Document.WriteTo(jw)
                End Using
            End Using
            File.Copy(temp, FilePath, True)
            File.Delete(temp)
        End Sub
    End Class

    ' The OData query forms that the API takes: $filter (clauses joined by "and", each "Field op value" with
    ' datetime'..', guid'..', '..', numbers, true/false or null), $orderby, $top and $skip.
    Friend Class RangeQuery
        Friend Const DefaultPageSize As Integer = 400

        Private ReadOnly _filterText As String = ""
        Private ReadOnly _orderByText As String = ""
        Private ReadOnly _clauses As New List(Of Tuple(Of String, String, Object))
        Private ReadOnly _top As Integer = DefaultPageSize
        Private ReadOnly _skip As Integer

        Private Shared ReadOnly ClausePattern As New Regex("^\s*\(?\s*([A-Za-z0-9_/\.]+)\s+(eq|ne|gt|ge|lt|le)\s+(.+?)\s*\)?\s*$", RegexOptions.IgnoreCase)

        Friend Sub New(ByVal query As String)
            Dim q = If(query, "").Trim()
            Dim mark = q.IndexOf("?"c)
            If mark >= 0 Then q = q.Substring(mark + 1)
            For Each part In q.Split("&"c)
                If part.Trim() = "" Then Continue For
                Dim eq = part.IndexOf("="c)
                If eq < 0 Then Throw BadRequest()
                Dim name = Uri.UnescapeDataString(part.Substring(0, eq)).Trim().ToLowerInvariant()
                Dim value = Uri.UnescapeDataString(part.Substring(eq + 1)).Trim()
                Select Case name
                    Case "$filter"
                        _filterText = value
                        ' Only comparisons of a field with one value, joined by "and", are taken
                        ' here; any other $filter form, such as "or", "not" or a function like
                        ' substringof or startswith that the AccountRight API accepts, fails the
                        ' clause pattern and makes this stub answer 400 Bad Request rather than
                        ' filter.
                        For Each clause In Regex.Split(value, "\s+and\s+", RegexOptions.IgnoreCase)
                            Dim m = ClausePattern.Match(clause)
                            If Not m.Success Then Throw BadRequest()
                            _clauses.Add(Tuple.Create(m.Groups(1).Value.Replace("/"c, "."c), m.Groups(2).Value.ToLowerInvariant(), Literal(m.Groups(3).Value)))
                        Next
                    Case "$orderby"
                        _orderByText = value
                    Case "$top"
                        ' $top only has to be a non-negative integer, so a page of any size is
                        ' returned; the AccountRight API caps a page at 1000 records, which this
                        ' stub does not.
                        If Not Integer.TryParse(value, _top) OrElse _top < 0 Then Throw BadRequest()
                    Case "$skip"
                        If Not Integer.TryParse(value, _skip) OrElse _skip < 0 Then Throw BadRequest()
                End Select
            Next
        End Sub

        Private Shared Function BadRequest() As ApiCommunicationException
            Return ApiCommunicationException.FromStatus(400, "Bad Request")
        End Function

        Private Shared Function Literal(ByVal text As String) As Object
            Dim m = Regex.Match(text, "^datetime'(.*)'$", RegexOptions.IgnoreCase)
            If m.Success Then Return Date.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture)
            m = Regex.Match(text, "^guid'(.*)'$", RegexOptions.IgnoreCase)
            If m.Success Then Return Guid.Parse(m.Groups(1).Value)
            m = Regex.Match(text, "^'(.*)'$")
            If m.Success Then Return m.Groups(1).Value.Replace("''", "'")
            If text.Equals("null", StringComparison.OrdinalIgnoreCase) Then Return Nothing
            If text.Equals("true", StringComparison.OrdinalIgnoreCase) Then Return True
            If text.Equals("false", StringComparison.OrdinalIgnoreCase) Then Return False
            Dim number As Decimal
            If Decimal.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then Return number
            Throw BadRequest()
        End Function

        ' Applies filter, order and paging. Count is the number of matching records; nextQuery is the
        ' query of the following page, or Nothing when no record follows.
        Friend Function Apply(ByVal records As IEnumerable(Of JObject), ByRef count As Long, ByRef nextQuery As String) As List(Of JObject)
            Dim matching = records.Where(Function(r) _clauses.All(Function(c) Matches(r, c.Item1, c.Item2, c.Item3))).ToList()
            If _orderByText <> "" Then
                Dim ordered As IOrderedEnumerable(Of JObject) = Nothing
                For Each key In _orderByText.Split(","c)
                    Dim words = key.Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    If words.Length = 0 Then Continue For
                    Dim field = words(0).Replace("/"c, "."c)
                    Dim descending = words.Length > 1 AndAlso words(1).Equals("desc", StringComparison.OrdinalIgnoreCase)
                    Dim selector As Func(Of JObject, JToken) = Function(r) r.SelectToken(field)
                    If ordered Is Nothing Then
                        ordered = If(descending, matching.OrderByDescending(selector, TokenComparer.Instance), matching.OrderBy(selector, TokenComparer.Instance))
                    Else
                        ordered = If(descending, ordered.ThenByDescending(selector, TokenComparer.Instance), ordered.ThenBy(selector, TokenComparer.Instance))
                    End If
                Next
                If ordered IsNot Nothing Then matching = ordered.ToList()
            End If
            count = matching.Count
            nextQuery = Nothing
            If _top > 0 AndAlso CLng(_skip) + _top < count Then
                Dim parts As New List(Of String)
                If _filterText <> "" Then parts.Add("$filter=" & _filterText)
                If _orderByText <> "" Then parts.Add("$orderby=" & _orderByText)
                parts.Add("$top=" & _top)
                parts.Add("$skip=" & (_skip + _top))
                nextQuery = "?" & String.Join("&", parts)
            End If
            Return matching.Skip(_skip).Take(_top).ToList()
        End Function

        Private Shared Function Matches(ByVal record As JObject, ByVal field As String, ByVal op As String, ByVal value As Object) As Boolean
            Dim token = record.SelectToken(field)
            Dim isNull = token Is Nothing OrElse token.Type = JTokenType.Null
            If value Is Nothing OrElse isNull Then
                Dim same = (value Is Nothing) = isNull
                Return If(op = "eq", same, op = "ne" AndAlso Not same)
            End If
            Dim c As Integer
            Dim text As String = If(token.Type = JTokenType.Date, CDate(CType(token, JValue).Value).ToString("s", CultureInfo.InvariantCulture), token.ToString())
            If TypeOf value Is Date Then
                Dim d As Date
                If Not Date.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return op = "ne"
                c = d.CompareTo(CDate(value))
            ElseIf TypeOf value Is Guid Then
                Dim g As Guid
                If Not Guid.TryParse(text, g) Then Return op = "ne"
                c = g.CompareTo(CType(value, Guid))
            ElseIf TypeOf value Is Boolean Then
                Dim b As Boolean
                If Not Boolean.TryParse(text, b) Then Return op = "ne"
                c = b.CompareTo(CBool(value))
            ElseIf TypeOf value Is Decimal Then
                Dim n As Decimal
                If Not Decimal.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, n) Then Return op = "ne"
                c = n.CompareTo(CDec(value))
            Else
                c = String.Compare(text, CStr(value), StringComparison.OrdinalIgnoreCase)
            End If
            Select Case op
                Case "eq" : Return c = 0
                Case "ne" : Return c <> 0
                Case "gt" : Return c > 0
                Case "ge" : Return c >= 0
                Case "lt" : Return c < 0
                Case Else : Return c <= 0
            End Select
        End Function

        ' Orders values as the server would: missing first, numbers by value, the rest as text.
        Private Class TokenComparer
            Implements IComparer(Of JToken)
            Friend Shared ReadOnly Instance As New TokenComparer()

            Public Function Compare(ByVal x As JToken, ByVal y As JToken) As Integer Implements IComparer(Of JToken).Compare
                Dim xNull = x Is Nothing OrElse x.Type = JTokenType.Null
                Dim yNull = y Is Nothing OrElse y.Type = JTokenType.Null
                If xNull OrElse yNull Then Return If(xNull, 0, 1) - If(yNull, 0, 1)
                Dim xNum = x.Type = JTokenType.Integer OrElse x.Type = JTokenType.Float
                Dim yNum = y.Type = JTokenType.Integer OrElse y.Type = JTokenType.Float
                If xNum AndAlso yNum Then Return CDec(CType(x, JValue).Value).CompareTo(CDec(CType(y, JValue).Value))
                Return String.Compare(Text(x), Text(y), StringComparison.OrdinalIgnoreCase)
            End Function

            Private Shared Function Text(ByVal t As JToken) As String
                If t.Type = JTokenType.Date Then Return CDate(CType(t, JValue).Value).ToString("s", CultureInfo.InvariantCulture)
                Return t.ToString()
            End Function
        End Class

    End Class

End Namespace
