''' <summary>
''' Checks the member lookups in MembersInfoController against rows saved through the real
''' controllers: portal, owner and flag filters, city/county/state joins through ZIP links, radius
''' search by ZIP, franchisee matching, expired insurance and user-name checks. Each test builds its
''' own companies and members, and passes every result through Names. Names drops rows that this
''' test did not create and keeps the result's own order. So an assertion without OrderBy also
''' checks the order that the query returned.
''' </summary>
Public Class MemberFinderTests
    Private ReadOnly _members As New MembersInfoController()

    ''' <summary>
    ''' Saves a company for the given portal with an optional IsCYTEREL flag; callers read CompanyID
    ''' after the save, so CreateCompanyInfo must fill it in on the passed object.
    ''' </summary>
    Private Function NewCompany(portal As Integer, Optional isCYTEREL As Boolean = False) As CompanyInfo
        Dim c As New CompanyInfo With {.PortalID = portal, .IsCYTEREL = isCYTEREL}
        Call New CompanyInfoController().CreateCompanyInfo(c)
        Return c
    End Function

    ''' <summary>
    ''' Members start active. configure runs before CreateMembersInfo so its overrides are stored,
    ''' and memberID is read back from the same object afterwards.
    ''' </summary>
    Private Function NewMember(companyId As Integer, name As String, Optional configure As Action(Of MembersInfo) = Nothing) As MembersInfo
        Dim m As New MembersInfo With {.CompanyID = companyId, .firstname = name, .IsActive = True}
        If configure IsNot Nothing Then configure(m)
        _members.CreateMembersInfo(m)
        Return m
    End Function

    ''' <summary>
    ''' Returns the first names of the found rows whose memberID belongs to own, in found's order; a
    ''' duplicate row in found would show up as a repeated name.
    ''' </summary>
    Private Shared Function Names(found As IEnumerable(Of MembersInfo), ParamArray own() As MembersInfo) As String()
        Dim ids = own.Select(Function(m) m.memberID).ToList()
        Return found.Where(Function(m) ids.Contains(m.memberID)).Select(Function(m) m.firstname).ToArray()
    End Function

    <Fact>
    Public Sub ByPortal_OwnerAndFlags()
        Dim portal = NewId()
        ' Only this company is CYTEREL, so the flag queries below can separate its members from
        ' Otto, who is active but in a non-CYTEREL company.
        Dim ours = NewCompany(portal, isCYTEREL:=True)
        Dim other = NewCompany(portal + 1)
        Dim owner = NewMember(ours.CompanyID, "Olga", Sub(m) m.BusinessRole = "Owner")
        Dim staff = NewMember(ours.CompanyID, "Sam", Sub(m) m.IsActive = False)
        Dim outsider = NewMember(other.CompanyID, "Otto", Sub(m) m.BusinessRole = "Owner")

        ' OrderBy is needed here because the portal query's order is not being checked; Otto's
        ' company sits on the next portal, so he is excluded.
        Assert.Equal({"Olga", "Sam"}, Names(_members.GetMembersInfosByPortalId(portal), owner, staff, outsider).OrderBy(Function(n) n))
        ' The owner query is scoped to one company: Otto is also an Owner, but in the other
        ' company.
        Assert.Equal({"Olga"}, Names(_members.GetMembersInfosGetOwner(ours.CompanyID), owner, staff, outsider))
        Assert.Equal({"Olga"}, Names(_members.GetMembersInfosByIsCYTERELIsActive(True, True), owner, staff, outsider))
        Assert.Equal({"Sam"}, Names(_members.GetMembersInfosByIsCYTERELIsActive(True, False), owner, staff, outsider))
        ' Neither company is both non-CYTEREL and holding an inactive member, so none of the three
        ' comes back.
        Assert.Empty(Names(_members.GetMembersInfosByIsCYTERELIsActive(False, False), owner, staff, outsider))
        ' -1 (Null.NullInteger) skips the portal filter.
        Assert.Equal(3, Names(_members.GetMembersInfosByPortalId(-1), owner, staff, outsider).Length)
    End Sub

    <Fact>
    Public Sub ByCityCountyState_UsaAndCanada()
        Dim id = CStr(NewId())
        Dim company = NewCompany(NewId())
        ' Both ZIPs share town and county and differ only in state and country, so only the
        ' country-specific query tells them apart.
        AddZip("U" & id, "Town" & id, "County" & id, "OH", "USA", 40, -83)
        AddZip("C" & id, "Town" & id, "County" & id, "ON", "Canada", 44, -79)
        Dim links As New MembersZipCodeLinkController()
        Dim usa = NewMember(company.CompanyID, "Uma")
        Dim can = NewMember(company.CompanyID, "Carl")
        ' Nell has no ZIP link and must never match.
        Dim none = NewMember(company.CompanyID, "Nell")
        links.CreateMembersZipCodeLink(New MembersZipCodeLink With {.memberID = usa.memberID, .zip = "U" & id})
        ' The same link is saved twice; the assertion expecting a single "Uma" shows the USA query
        ' returns each member once.
        links.CreateMembersZipCodeLink(New MembersZipCodeLink With {.memberID = usa.memberID, .zip = "U" & id})
        links.CreateMembersZipCodeLink(New MembersZipCodeLink With {.memberID = can.memberID, .zip = "C" & id})

        Assert.Equal({"Uma"}, Names(_members.GetMembersInfosByCityCountyStateUSA("Town" & id, "County" & id, "OH"), usa, can, none))
        Assert.Equal({"Carl"}, Names(_members.GetMembersInfosByCityCountyStateCanada("Town" & id, "County" & id, "ON"), usa, can, none))
        ' The state ON exists only on the Canadian ZIP, so the USA query finds nothing even with a
        ' matching town and county.
        Assert.Empty(Names(_members.GetMembersInfosByCityCountyStateUSA("Town" & id, "County" & id, "ON"), usa, can, none))
        ' An empty county or state is skipped.
        Assert.Equal({"Uma"}, Names(_members.GetMembersInfosByCityCountyStateUSA("Town" & id, "", Nothing), usa, can, none))
    End Sub

    <Fact>
    Public Sub FindClose_WithinMilesNearestFirst()
        Dim id = CStr(NewId())
        Dim company = NewCompany(NewId())
        ' One degree of latitude is 69.1 miles at radius 3959. A ZIP may be listed twice: its member comes back once, at the nearer place.
        AddZip("A" & id, "Origin", "", "PA", "USA", 40, -75)
        ' 0.1449 degrees north is 0.1449 × 69.1 ≈ 10.01 miles, just above the 9-mile radius and
        ' well inside 15.
        AddZip("B" & id, "Ten", "", "PA", "USA", 40.1449, -75)
        ' This second listing of ZIP B lies 0.3 × 69.1 ≈ 20.7 miles out, so within 25 miles Ten is
        ' still returned only once.
        AddZip("B" & id, "Ten too", "", "PA", "USA", 40.3, -75)
        ' 20.7 miles: outside 15 miles, inside 25.
        AddZip("D" & id, "Twenty", "", "PA", "USA", 40.3, -75)
        ' Only 0.01 × 69.1 ≈ 0.7 miles from the origin, yet it never appears in the USA searches
        ' because it is a Canadian ZIP.
        AddZip("E" & id, "Border", "", "ON", "Canada", 40.01, -75)
        Dim twenty = NewMember(company.CompanyID, "Twenty", Sub(m) m.zip = "D" & id)
        Dim ten = NewMember(company.CompanyID, "Ten", Sub(m) m.zip = "B" & id)
        Dim here = NewMember(company.CompanyID, "Here", Sub(m) m.zip = "A" & id)
        Dim canada = NewMember(company.CompanyID, "Canada", Sub(m) m.zip = "E" & id)

        ' Names keeps the query's order, so this also asserts nearest first: Here at 0 miles, Ten
        ' at about 10.
        Assert.Equal({"Here", "Ten"}, Names(_members.FindCloseUSA("A" & id, 15), twenty, ten, here, canada))
        Assert.Equal({"Here", "Ten", "Twenty"}, Names(_members.FindCloseUSA("A" & id, 25), twenty, ten, here, canada))
        Assert.Equal({"Here"}, Names(_members.FindCloseUSA("A" & id, 9), twenty, ten, here, canada))
        Assert.Equal({"Canada"}, Names(_members.FindCloseCanada("E" & id, 50), twenty, ten, here, canada))
        ' Asserted on the raw result: a Canada search starting from a USA ZIP returns nothing at
        ' all, not even the nearby Canadian member.
        Assert.Empty(_members.FindCloseCanada("A" & id, 50))
    End Sub

    <Fact>
    Public Sub FindFranchisee_EveryGivenFilter()
        Dim id = CStr(NewId())
        Dim company = NewCompany(NewId())
        Dim active = NewMember(company.CompanyID, "Fran", Sub(m)
                                                               m.lastname = "Lee" & id
                                                               m.email = id & "@example.com"
                                                               m.state = "TX"
                                                           End Sub)
        Dim inactive = NewMember(company.CompanyID, "Fred", Sub(m)
                                                                m.lastname = "Lee" & id
                                                                m.IsActive = False
                                                            End Sub)

        ' The first argument is the active flag as text; "True" and "1" both select active
        ' members, and every other filter given here must match.
        Assert.Equal(active.memberID, _members.FindFranchisee("True", "Fran", "Lee" & id, id & "@example.com", "TX").memberID)
        ' "0" selects the inactive member; the empty first name, email and state are not applied
        ' as filters.
        Assert.Equal(inactive.memberID, _members.FindFranchisee("0", "", "Lee" & id, "", "").memberID)
        Assert.Equal(active.memberID, _members.FindFranchisee("1", Nothing, "Lee" & id, Nothing, Nothing).memberID)
        ' Everything matches except the state, which is enough to return Nothing.
        Assert.Null(_members.FindFranchisee("True", "Fran", "Lee" & id, id & "@example.com", "CA"))
        ' Fran matches the name but is active, so asking for inactive members yields Nothing.
        Assert.Null(_members.FindFranchisee("False", "Fran", "Lee" & id, "", ""))
    End Sub

    <Fact>
    Public Sub ExpiredInsurance_BeforeTheDate()
        Dim company = NewCompany(NewId())
        Dim expired = NewMember(company.CompanyID, "Old", Sub(m) m.insurance_expdate = #2024-05-31#)
        Dim valid = NewMember(company.CompanyID, "New", Sub(m) m.insurance_expdate = #2024-06-01#)

        ' The cutoff is exclusive: the day before it counts as expired, a date equal to it does
        ' not.
        Assert.Equal({"Old"}, Names(_members.GetExpiredInsurance(#2024-06-01#), expired, valid))
    End Sub

    <Fact>
    Public Sub CheckUserName_FindsTakenNamesOnly()
        Dim name = "user" & NewId()
        ' The email is stored in mixed case.
        Execute("INSERT INTO Users (Username, DisplayName, LoweredEmail) VALUES (@0, 'Taken', 'Taken@Example.com')", name)

        Dim found = _members.CheckUserName(name).Single()
        Assert.Equal("Taken", found.DisplayName)
        ' The query returns the lowered form of the stored email.
        Assert.Equal("taken@example.com", found.LoweredEmail)
        ' Matching is on the whole user name: a longer name that merely starts with it is not
        ' found.
        Assert.Empty(_members.CheckUserName(name & "x"))
    End Sub
End Class
