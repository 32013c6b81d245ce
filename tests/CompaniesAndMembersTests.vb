''' <summary>
''' Tests the company, member, contract and approved-image lookups by creating rows through their
''' controllers, reading them back, updating and deleting them. Each test draws owner ids from
''' NewId, so the portal and company filters match only that test's rows and the list assertions can
''' count exactly. The tests expect every create call to write the new auto-assigned key back into
''' the object, because later reads, updates and deletes use that key. They also expect single-item
''' getters to return Nothing for an unknown id, while list lookups return empty lists.
''' </summary>
Public Class CompaniesAndMembersTests

    <Fact>
    Public Sub CompanyRecords_CrudAndLookups()
        Dim c As New CompanyInfoController()
        Dim portal = NewId()
        Dim a As New CompanyInfo With {.PortalID = portal, .corp_name = "Alpha", .IsActive = True}
        Dim b As New CompanyInfo With {.PortalID = portal, .corp_name = "Beta"}
        c.CreateCompanyInfo(a)
        c.CreateCompanyInfo(b)
        ' This company sits in another portal, so the portal lookups below must return exactly
        ' Alpha and Beta and leave this row out.
        c.CreateCompanyInfo(New CompanyInfo With {.PortalID = NewId(), .corp_name = "Elsewhere"})
        Assert.NotEqual(0, a.CompanyID)
        Assert.NotEqual(a.CompanyID, b.CompanyID)

        ' The names are sorted before comparing because the lookups promise no row order.
        Assert.Equal({"Alpha", "Beta"}, c.GetCompanyInfosByPortal(portal).Select(Function(x) x.corp_name).OrderBy(Function(n) n))
        Assert.Equal({"Alpha", "Beta"}, c.GetCompanyInfos(portal).Select(Function(x) x.corp_name).OrderBy(Function(n) n))
        Assert.Equal("Alpha", c.GetCompanyInfoByCompanyId(a.CompanyID).Single().corp_name)
        Assert.True(c.GetCompanyInfo(a.CompanyID, portal).Single().IsActive)
        ' The company is not in portal + 1, so the id-and-portal lookup must filter on both values
        ' and give an empty list, not Nothing.
        Assert.Empty(c.GetCompanyInfo(a.CompanyID, portal + 1))
        Assert.Contains(c.GetCompanyInfo(), Function(x) x.CompanyID = b.CompanyID)

        a.corp_name = "Alpha Renamed"
        c.UpdateCompanyInfo(a)
        Assert.Equal("Alpha Renamed", c.GetCompanyInfoByCompanyId(a.CompanyID).Single().corp_name)

        c.DeleteCompanyInfo(b)
        Assert.Empty(c.GetCompanyInfoByCompanyId(b.CompanyID))
        Assert.Single(c.GetCompanyInfosByPortal(portal))
    End Sub

    <Fact>
    Public Sub MemberRecords_CrudAndLookups()
        Dim c As New MembersInfoController()
        Dim company = NewId()
        Dim a As New MembersInfo With {.CompanyID = company, .firstname = "Ann", .IsActive = True, .DisplayOnWeb = True, .home = "555-0101", .fax = "555-0102", .state_license = "IL-4471"}
        Dim b As New MembersInfo With {.CompanyID = company, .firstname = "Bob", .webImage = "bob.png", .webImageApproved = True}
        c.CreateMembersInfo(a)
        c.CreateMembersInfo(b)

        Dim read = c.GetMembersInfo(a.memberID)
        Assert.Equal("Ann", read.firstname)
        Assert.Equal({"555-0101", "555-0102", "IL-4471"}, {read.home, read.fax, read.state_license})
        ' CompanyID was assigned from an Integer, but the test compares the value read back with
        ' the string form of that id.
        Assert.Equal(CStr(company), read.CompanyID)
        ' No row has id -5, so the single-member getter is expected to return Nothing rather than
        ' throw.
        Assert.Null(c.GetMembersInfo(-5))
        Assert.Equal({"Ann", "Bob"}, c.GetMembersInfosByCompanyId(company).Select(Function(x) x.firstname).OrderBy(Function(n) n))
        Assert.Equal("Ann", c.GetMembersInfosByCompanyIdDisplayOnWebIsActive(company, True, True).Single().firstname)
        ' Ann has DisplayOnWeb and IsActive set, and Bob has neither. Asking for DisplayOnWeb True
        ' with IsActive False therefore matches no one.
        Assert.Empty(c.GetMembersInfosByCompanyIdDisplayOnWebIsActive(company, True, False))
        Assert.Contains(c.GetMembersInfosByWebImageApproved(True), Function(x) x.memberID = b.memberID)
        Assert.Contains(c.GetMembersInfos(), Function(x) x.memberID = b.memberID)

        a.lastname = "Smith"
        c.UpdateMembersInfo(a)
        Assert.Equal("Smith", c.GetMembersInfo(a.memberID).lastname)

        ' Members are deleted by id here, while the company test above deletes by passing the
        ' object.
        c.DeleteMembersInfo(b.memberID)
        Assert.Null(c.GetMembersInfo(b.memberID))
        Assert.Single(c.GetMembersInfosByCompanyId(company))
    End Sub

    <Fact>
    Public Sub WebImageApproved_SkipsBlankImages()
        ' Len() of the given SQL: a blank or missing image never counts as approved.
        Dim c As New MembersInfoController()
        Dim blank As New MembersInfo With {.CompanyID = NewId(), .webImage = "   ", .webImageApproved = True}
        Dim missing As New MembersInfo With {.CompanyID = blank.CompanyID, .webImageApproved = True}
        c.CreateMembersInfo(blank)
        c.CreateMembersInfo(missing)
        Dim ids = c.GetMembersInfosByWebImageApproved(True).Select(Function(x) x.memberID).ToList()
        Assert.DoesNotContain(blank.memberID, ids)
        Assert.DoesNotContain(missing.memberID, ids)
    End Sub

    <Fact>
    Public Sub Contracts_CrudAndDeleteById()
        Dim c As New MembersContractsController()
        Dim company = NewId()
        Dim a As New MembersContracts With {.CompanyID = company, .Title = "First", .ContractDate = #2020-03-01#, .Term = "10"}
        Dim b As New MembersContracts With {.CompanyID = company, .Title = "Second"}
        c.CreateMembersContracts(a)
        c.CreateMembersContracts(b)

        Dim read = c.GetMembersContracts(a.MemberContractID)
        Assert.Equal("First", read.Title)
        Assert.Equal(#2020-03-01#, read.ContractDate)
        ' Contract b was created without a date, so it is expected to read back as Date.MinValue,
        ' the default of a non-nullable Date.
        Assert.Equal(Date.MinValue, c.GetMembersContracts(b.MemberContractID).ContractDate)
        Assert.Null(c.GetMembersContracts(-5))
        Assert.Equal(2, c.GetMembersContractssByCompanyId(company).Count())
        Assert.Contains(c.GetMembersContractss(), Function(x) x.MemberContractID = a.MemberContractID)

        a.Title = "First, renewed"
        c.UpdateMembersContracts(a)
        Assert.Equal("First, renewed", c.GetMembersContracts(a.MemberContractID).Title)

        c.DeleteMembersContracts(b.MemberContractID)
        ' An id that matches no row must make the delete a silent no-op rather than an error.
        c.DeleteMembersContracts(-5)
        ' After b is removed and the no-op delete runs, only contract a remains for the company.
        Assert.Equal(a.MemberContractID, c.GetMembersContractssByCompanyId(company).Single().MemberContractID)
        c.DeleteMembersContracts(a)
        Assert.Empty(c.GetMembersContractssByCompanyId(company))
    End Sub
End Class
