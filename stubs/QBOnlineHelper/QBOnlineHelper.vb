' Stand-in for QBOnlineHelper, the QuickBooks Online client, together with QuickBooks Online
' itself. Each company (realm) is a JSON file <realmId>.json in the folder given as the query base
' URL (APIHelper's QBOApplicationConnection hands it on from the setting QBO_COMPANY_FOLDER).
' GetList runs the subset of the query language that the program sends; Add stores an entity
' under a new Id; Delete removes it. The sign-in service is not rebuilt: getAuthTicketInfoFromLogin
' hands back the first company in the folder.
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Intuit.Ipp.Data
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters

Public Class QBOnlineHelper

    Public Class AuthTicketInfo
        Public Property realmId As String
        Public Property refreshToken As String
        Public Property authTicket As String
    End Class

    ''' <summary>One company file: a list per entity type, named as the query names it.</summary>
    Public Class Company
        Public Property NextId As Integer = 1
        Public Property CompanyInfo As New List(Of CompanyInfo)
        Public Property Preferences As New List(Of Preferences)
        Public Property Account As New List(Of Account)
        Public Property Item As New List(Of Item)
        Public Property [Class] As New List(Of [Class])
        Public Property Department As New List(Of Department)
        Public Property Customer As New List(Of Customer)
        Public Property Vendor As New List(Of Vendor)
        Public Property PaymentMethod As New List(Of PaymentMethod)
        Public Property Invoice As New List(Of Invoice)
        Public Property Payment As New List(Of Payment)
        Public Property CreditMemo As New List(Of CreditMemo)
        Public Property JournalEntry As New List(Of JournalEntry)
        Public Property Bill As New List(Of Bill)
    End Class

    Private ReadOnly _folder As String
    Private Const Latency As Integer = 100

    Private Shared ReadOnly JsonSettings As New JsonSerializerSettings With {
        .TypeNameHandling = TypeNameHandling.Auto,
        .ObjectCreationHandling = ObjectCreationHandling.Replace,
        .NullValueHandling = NullValueHandling.Ignore,
        .Formatting = Formatting.Indented,
        .Converters = {New StringEnumConverter}}

    Public Sub New(clientID As String, clientSecret As String, redirectURL As String, environment As String,
                   queryBaseURL As String, p6 As String, p7 As String)
        _folder = queryBaseURL
    End Sub

    Private Function CompanyFile(realmId As String) As String
        Dim fileName = Path.Combine(_folder, realmId & ".json")
        If String.IsNullOrEmpty(realmId) OrElse Not File.Exists(fileName) Then
            Throw New Exception("AuthenticationFailed: no QuickBooks Online company " & realmId)
        End If
        Return fileName
    End Function

    Private Function Load(ati As AuthTicketInfo) As Company
        Return JsonConvert.DeserializeObject(Of Company)(File.ReadAllText(CompanyFile(ati.realmId)), JsonSettings)
    End Function

    Private Sub Save(ati As AuthTicketInfo, company As Company)
        File.WriteAllText(CompanyFile(ati.realmId), JsonConvert.SerializeObject(company, JsonSettings))
    End Sub

    Private Shared Function NewTicket(realmId As String) As AuthTicketInfo
        Return New AuthTicketInfo With {.realmId = realmId, .authTicket = Guid.NewGuid.ToString("N"), .refreshToken = Guid.NewGuid.ToString("N")}
    End Function

    ''' <summary>
    ''' Renews the tokens of an existing company; fails for an unknown one. Like the service, it
    ''' answers on another thread, after a moment.
    ''' </summary>
    Public Function getAuthTicketInfo(ati As AuthTicketInfo) As Task(Of AuthTicketInfo)
        Return Task.Run(Function()
                            Threading.Thread.Sleep(Latency)
                            CompanyFile(ati.realmId)
                            Return NewTicket(ati.realmId)
                        End Function)
    End Function

    ''' <summary>The sign-in service is not rebuilt: the first company in the folder signs in.</summary>
    Public Function getAuthTicketInfoFromLogin(environment As String) As Task(Of AuthTicketInfo)
        Return Task.Run(Function()
                            Threading.Thread.Sleep(Latency)
                            Dim files = If(Directory.Exists(_folder), Directory.GetFiles(_folder, "*.json"), New String() {})
                            Array.Sort(files)
                            Return If(files.Length = 0, New AuthTicketInfo, NewTicket(Path.GetFileNameWithoutExtension(files(0))))
                        End Function)
    End Function

    Public Function GetQBOCompanyPreferences(ati As AuthTicketInfo) As Preferences
        Return Load(ati).Preferences.FirstOrDefault
    End Function

    Private Shared Function EntityList(Of T)(company As Company) As List(Of T)
        Return CType(GetType(Company).GetProperty(GetType(T).Name).GetValue(company), List(Of T))
    End Function

    ''' <summary>
    ''' SELECT * FROM Entity [WHERE Field op 'value' [AND ...]], op one of =, &gt;=, &lt;=.
    ''' A reference compares its Value, a date compares as a date, an enum by its name.
    ''' </summary>
    Public Function GetList(Of T)(query As String, ati As AuthTicketInfo, entityName As String) As List(Of T)
        Dim m = Regex.Match(query, "^\s*SELECT\s+\*\s+FROM\s+(\w+)\s*(?:WHERE\s+(.*))?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If Not m.Success OrElse Not m.Groups(1).Value.Equals(GetType(T).Name, StringComparison.OrdinalIgnoreCase) Then
            Throw New Exception("QueryParserError: " & query)
        End If
        Dim conditions = Regex.Matches(m.Groups(2).Value, "(\w+)\s*(>=|<=|=)\s*(?:'((?:[^'\\]|\\.)*)'|(\w+))")
        Return EntityList(Of T)(Load(ati)).Where(Function(row) conditions.Cast(Of Match).All(Function(c) Matches(row, c))).ToList
    End Function

    Private Shared Function Matches(row As Object, condition As Match) As Boolean
        Dim prop = row.GetType.GetProperty(condition.Groups(1).Value, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        If prop Is Nothing Then Throw New Exception("QueryValidationError: property " & condition.Groups(1).Value)
        Dim wanted = If(condition.Groups(3).Success, condition.Groups(3).Value.Replace("\'", "'"), condition.Groups(4).Value)
        Dim actual = prop.GetValue(row)
        Dim order As Integer
        If TypeOf actual Is ReferenceType Then actual = CType(actual, ReferenceType).Value
        If TypeOf actual Is Date Then
            order = CDate(actual).Date.CompareTo(Date.Parse(wanted).Date)
        ElseIf TypeOf actual Is Boolean Then
            order = CBool(actual).CompareTo(Boolean.Parse(wanted))
        ElseIf TypeOf actual Is [Enum] Then
            order = String.Compare(actual.ToString, wanted.Replace(" ", ""), StringComparison.OrdinalIgnoreCase)
        Else
            order = String.Compare(CStr(actual), wanted, StringComparison.OrdinalIgnoreCase)
        End If
        Select Case condition.Groups(2).Value
            Case ">=" : Return order >= 0
            Case "<=" : Return order <= 0
            Case Else : Return order = 0
        End Select
    End Function

    ''' <summary>Stores the entity under a new Id, with the totals and numbers QuickBooks fills in.</summary>
    Public Function Add(Of T)(ati As AuthTicketInfo, entity As T) As T
        Dim company = Load(ati)
        Dim stored = CType(CObj(entity), IntuitEntity)
        Dim name = TryCast(stored, NameBase)
        ' Like the service, a name may be used once among customers and vendors.
        If name IsNot Nothing AndAlso company.Customer.Cast(Of NameBase).Concat(company.Vendor).Any(Function(n) String.Equals(n.DisplayName, name.DisplayName, StringComparison.OrdinalIgnoreCase)) Then
            Throw New Exception("Duplicate Name Exists Error: " & name.DisplayName)
        End If
        stored.Id = company.NextId.ToString
        company.NextId += 1
        Dim lines = If(TryCast(stored, Transaction)?.Line, New Line() {})
        For Each line As Line In lines
            line.Amount = Math.Round(line.Amount, 2)
        Next
        Dim sale = TryCast(stored, SalesTransaction)
        If sale IsNot Nothing Then
            sale.TotalAmt = lines.Where(Function(l) l.DetailType = LineDetailTypeEnum.SalesItemLineDetail).Sum(Function(l) l.Amount)
            If String.IsNullOrEmpty(sale.DocNumber) Then sale.DocNumber = sale.Id
        End If
        If TypeOf stored Is Bill Then CType(stored, Bill).TotalAmt = lines.Sum(Function(l) l.Amount)
        If name IsNot Nothing AndAlso String.IsNullOrEmpty(name.FullyQualifiedName) Then name.FullyQualifiedName = name.DisplayName
        EntityList(Of T)(company).Add(entity)
        Save(ati, company)
        Return entity
    End Function

    ''' <summary>Removes the entity with the same Id; fails when there is none.</summary>
    Public Function Delete(Of T)(ati As AuthTicketInfo, entity As T) As T
        Dim company = Load(ati)
        Dim list = EntityList(Of T)(company)
        Dim id As String = CType(CObj(entity), IntuitEntity).Id
        If list.RemoveAll(Function(x) CType(CObj(x), IntuitEntity).Id = id) = 0 Then
            Throw New Exception("Object Not Found: " & GetType(T).Name & " " & id)
        End If
        Save(ati, company)
        Return entity
    End Function
End Class
