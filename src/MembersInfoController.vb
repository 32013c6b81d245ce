' Wraps member lookups, searches and writes for MembersInfo records behind the DotNetNuke data
' layer, with each call opening and disposing its own data context. Plain reads, inserts, updates
' and deletes go through the repository. Most searches call stored procedures with named
' SqlParameters packed into an Object array, while company-based filters pass a WHERE clause with
' positional @n parameters to ExecuteQuery. The username check returns Users rows rather than
' members. Deleting by ID first loads the member through GetMembersInfo, then deletes that object
' in a second context.
Imports DotNetNuke.Data
Imports System.Data.SqlClient
Public Class MembersInfoController

    Public Function GetMembersInfos() As IEnumerable(Of MembersInfo)
        Using ctx As IDataContext = DataContext.Instance()
            ' Full read through the repository, so MembersInfo's mapping attributes decide caching
            ' and scope.
            Return ctx.GetRepository(Of MembersInfo)().Get()
        End Using
    End Function
    Public Function GetMembersInfo(_membersId As Integer) As MembersInfo
        Using ctx As IDataContext = DataContext.Instance()
            ' Primary-key lookup that returns Nothing when no row matches.
            Return ctx.GetRepository(Of MembersInfo)().GetById(_membersId)
        End Using
    End Function
    Public Function GetMembersInfosByPortalId(_portalId As Integer) As IEnumerable(Of MembersInfo)
        Using ctx As IDataContext = DataContext.Instance()
            ' Dim arrParams(0) creates a one-slot array. Passed as an Object array, it becomes the
            ' ParamArray itself, so the SqlParameter is bound under its @PortalId name.
            Dim arrParams(0) As Object
            arrParams(0) = New SqlParameter("@PortalId", _portalId)
            Return ctx.ExecuteQuery(Of MembersInfo)(CommandType.StoredProcedure, "_CYTEREL_members_GetByPortalID", arrParams)
        End Using
    End Function
    Public Function GetMembersInfosGetOwner(_companyId As Integer) As IEnumerable(Of MembersInfo)
        Using ctx As IDataContext = DataContext.Instance()
            Dim arrParams(0) As Object
            ' The value passed in is bound to the procedure's @PortalId parameter.
            arrParams(0) = New SqlParameter("@PortalId", _companyId)
            Return ctx.ExecuteQuery(Of MembersInfo)(CommandType.StoredProcedure, "_CYTEREL_members_GetOwner", arrParams)
        End Using
    End Function

    Public Function GetMembersInfosByIsCYTERELIsActive(_isCYTEREL As Boolean, _isActive As Boolean) As IEnumerable(Of MembersInfo)
        Using ctx As IDataContext = DataContext.Instance()
            ' Both flags are sent as named SqlParameters, and the filtering itself happens inside
            ' the stored procedure.
            Dim arrParams(1) As Object
            arrParams(0) = New SqlParameter("@IsCYTEREL", _isCYTEREL)
            arrParams(1) = New SqlParameter("@IsActive", _isActive)
            Return ctx.ExecuteQuery(Of MembersInfo)(CommandType.StoredProcedure, "_CYTEREL_members_GetByIsCYTERELIsActive", arrParams)
        End Using
    End Function

    Public Function GetMembersInfosByCompanyId(_companyId As Integer) As IEnumerable(Of MembersInfo)
        Using ctx As IDataContext = DataContext.Instance()
            ' Only a WHERE clause is given, so the data layer prefixes the SELECT from
            ' MembersInfo's table mapping. _companyId binds to @0.
            Return ctx.ExecuteQuery(Of MembersInfo)(CommandType.Text, "WHERE CompanyId = @0", _companyId)
        End Using
    End Function
    Public Function GetMembersInfosByCompanyIdDisplayOnWebIsActive(_companyId As Integer, _displayOnWeb As Boolean, _isActive As Boolean) As IEnumerable(Of MembersInfo)
        Using ctx As IDataContext = DataContext.Instance()
            ' Positional binding: _companyId goes to @0, _displayOnWeb to @1 and _isActive to @2.
            Return ctx.ExecuteQuery(Of MembersInfo)(CommandType.Text, "WHERE CompanyId = @0 AND DisplayOnWeb = @1 AND IsActive = @2", _companyId, _displayOnWeb, _isActive)
        End Using
    End Function
    Public Function GetMembersInfosByWebImageApproved(_webImageApproved As Boolean) As IEnumerable(Of MembersInfo)
        Using ctx As IDataContext = DataContext.Instance()
            ' In SQL, Len of an empty or NULL webImage fails the > 0 test. Members without an
            ' image are therefore left out whichever approval flag is passed.
            Return ctx.ExecuteQuery(Of MembersInfo)(CommandType.Text, "WHERE Len(webImage) > 0 And webImageApproved = @0", _webImageApproved)
        End Using
    End Function

    Public Function GetMembersInfosByCityCountyStateUSA(_searchCity As String, _searchCounty As String, _searchState As String) As IEnumerable(Of MembersInfo)
        Using ctx As IDataContext = DataContext.Instance()
            ' City, county and state are passed as strings unchanged. How blank or partial values
            ' match is decided by the stored procedure.
            Dim arrParams(2) As Object
            arrParams(0) = New SqlParameter("@City", _searchCity)
            arrParams(1) = New SqlParameter("@County", _searchCounty)
            arrParams(2) = New SqlParameter("@State", _searchState)
            Return ctx.ExecuteQuery(Of MembersInfo)(CommandType.StoredProcedure, "_CYTEREL_members_FindByCityCountyStateUSA", arrParams)
        End Using
    End Function

    Public Function GetMembersInfosByCityCountyStateCanada(_searchCity As String, _searchCounty As String, _searchState As String) As IEnumerable(Of MembersInfo)
        Using ctx As IDataContext = DataContext.Instance()
            ' Takes the same three parameters as the USA search but sends them to the Canada
            ' procedure.
            Dim arrParams(2) As Object
            arrParams(0) = New SqlParameter("@City", _searchCity)
            arrParams(1) = New SqlParameter("@County", _searchCounty)
            arrParams(2) = New SqlParameter("@State", _searchState)
            Return ctx.ExecuteQuery(Of MembersInfo)(CommandType.StoredProcedure, "_CYTEREL_members_FindByCityCountyStateCanada", arrParams)
        End Using
    End Function

    Public Function FindCloseUSA(_searchZip As String, _searchMiles As Integer) As IEnumerable(Of MembersInfo)
        Using ctx As IDataContext = DataContext.Instance()
            Dim arrParams(1) As Object
            ' The zip is passed as a String, so a code beginning with 0 keeps its leading zero.
            ' The distance goes as the integer @Miles.
            arrParams(0) = New SqlParameter("@Zip", _searchZip)
            arrParams(1) = New SqlParameter("@Miles", _searchMiles)
            Return ctx.ExecuteQuery(Of MembersInfo)(CommandType.StoredProcedure, "_CYTEREL_members_FindCloseUSA", arrParams)
        End Using
    End Function

    Public Function FindCloseCanada(_searchZip As String, _searchMiles As Integer) As IEnumerable(Of MembersInfo)
        Using ctx As IDataContext = DataContext.Instance()
            ' Takes the same parameter pair as FindCloseUSA but sends it to the Canada procedure.
            Dim arrParams(1) As Object
            arrParams(0) = New SqlParameter("@Zip", _searchZip)
            arrParams(1) = New SqlParameter("@Miles", _searchMiles)
            Return ctx.ExecuteQuery(Of MembersInfo)(CommandType.StoredProcedure, "_CYTEREL_members_FindCloseCanada", arrParams)
        End Using
    End Function

    Public Function FindFranchisee(_isActive As String, _firstName As String, _lastName As String, _email As String, _state As String) As MembersInfo
        Using ctx As IDataContext = DataContext.Instance()
            Dim arrParams(4) As Object
            ' _isActive is a String and is sent as-is, so the procedure receives text rather than
            ' a bit.
            arrParams(0) = New SqlParameter("@IsActive", _isActive)
            arrParams(1) = New SqlParameter("@Firstname", _firstName)
            arrParams(2) = New SqlParameter("@Lastname", _lastName)
            arrParams(3) = New SqlParameter("@Email", _email)
            arrParams(4) = New SqlParameter("@State", _state)
            ' Only the first row the procedure returns is kept, and Nothing comes back when it
            ' returns none.
            Return ctx.ExecuteQuery(Of MembersInfo)(CommandType.StoredProcedure, "_CYTEREL_members_FindFranchisee", arrParams).FirstOrDefault()
        End Using
    End Function

    Public Function GetExpiredInsurance(_date As Date) As IEnumerable(Of MembersInfo)
        Using ctx As IDataContext = DataContext.Instance()
            Dim arrParams(0) As Object
            ' The cutoff is whatever date the caller passes as @CurrentDate. This method reads no
            ' clock itself.
            arrParams(0) = New SqlParameter("@CurrentDate", _date)
            Return ctx.ExecuteQuery(Of MembersInfo)(CommandType.StoredProcedure, "_CYTEREL_members_GetExpiredInsurance", arrParams)
        End Using
    End Function

    Public Function CheckUserName(_memberUserName As String) As IEnumerable(Of Users)
        Using ctx As IDataContext = DataContext.Instance()
            Dim arrParams(0) As Object
            arrParams(0) = New SqlParameter("@Username", _memberUserName)
            ' The procedure's rows are mapped to Users rather than MembersInfo.
            Return ctx.ExecuteQuery(Of Users)(CommandType.StoredProcedure, "_CYTEREL_members_CheckUserName", arrParams)
        End Using
    End Function

    Public Sub CreateMembersInfo(t As MembersInfo)
        Using ctx As IDataContext = DataContext.Instance()
            ' Inserts t through the repository, which applies MembersInfo's mapping attributes.
            ctx.GetRepository(Of MembersInfo)().Insert(t)
        End Using
    End Sub

    Public Sub DeleteMembersInfo(t As MembersInfo)
        Using ctx As IDataContext = DataContext.Instance()
            ctx.GetRepository(Of MembersInfo)().Delete(t)
        End Using
    End Sub

    Public Sub DeleteMembersInfo(t As Integer)
        ' This ID overload fetches the member, then hands the result to the object overload. Each
        ' step opens its own context.
        Dim mrObj As MembersInfo = GetMembersInfo(t)
        DeleteMembersInfo(mrObj)
    End Sub

    Public Sub UpdateMembersInfo(t As MembersInfo)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep As IRepository(Of MembersInfo) = ctx.GetRepository(Of MembersInfo)()
            ' Update writes every mapped column of t, so a partly filled t replaces stored values
            ' with its defaults.
            rep.Update(t)
        End Using
    End Sub

End Class
