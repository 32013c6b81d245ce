''' <summary>
''' Drives the member territory controllers for territories, service zips, zip-code links, and
''' state, county, map and services links, creating rows keyed by fresh NewId values. Each test
''' queries the rows through the controller's lookups, updates them, and deletes them. Several tests
''' give a second row a company or territory id one higher, which checks that each finder filters on
''' its own column. ServiceZips writes and reads the same rows through BWZipController and
''' MembersbwZipController; company id is an integer in one and a string in the other.
''' </summary>
Public Class TerritoryTests

    <Fact>
    Public Sub Territories_ByIdAndByCompany()
        Dim c As New MembersTerritoriesController()
        Dim company = NewId()
        Dim a As New MembersTerritories With {.CompanyID = company, .Title = "North", .State = "OH"}
        Dim b As New MembersTerritories With {.CompanyID = company, .Title = "South"}
        ' Placed under the next company id, so the by-company lookup for company must leave it
        ' out.
        Dim other As New MembersTerritories With {.CompanyID = company + 1, .Title = "Elsewhere"}
        c.CreateMembersTerritories(a)
        c.CreateMembersTerritories(b)
        c.CreateMembersTerritories(other)

        Assert.Equal("OH", c.GetMembersTerritories(a.MemberTerritoryID).State)
        ' Despite taking one id, this lookup returns a sequence; Single checks that exactly one
        ' row matches.
        Assert.Equal("South", c.GetMembersTerritoriessByMembersTerritoryId(b.MemberTerritoryID).Single().Title)
        Assert.Equal({"North", "South"}, c.GetMembersTerritoriessByCompanyId(company).Select(Function(t) t.Title).OrderBy(Function(n) n))
        Assert.Equal("Elsewhere", c.GetMembersTerritoriessByCompanyId(company + 1).Single().Title)
        a.Title = "North East"
        c.UpdateMembersTerritories(a)
        Assert.Equal("North East", c.GetMembersTerritories(a.MemberTerritoryID).Title)
        ' Deletes by id here and by entity on the next line.
        c.DeleteMembersTerritories(b.MemberTerritoryID)
        c.DeleteMembersTerritories(other)
        Assert.Null(c.GetMembersTerritories(b.MemberTerritoryID))
        ' Only a remains for the company: b and other are gone.
        Assert.Single(c.GetMembersTerritoriessByCompanyId(company))
        Assert.Contains(c.GetMembersTerritoriess(), Function(t) t.MemberTerritoryID = a.MemberTerritoryID)
    End Sub

    <Fact>
    Public Sub ServiceZips_OneTableThroughBothControllers()
        Dim bw As New BWZipController()
        Dim members As New MembersbwZipController()
        Dim company = NewId()
        Dim zip = CStr(NewId())
        Dim a As New BWZip With {.CompanyID = company, .memberID = 7, .zip = zip}
        bw.CreateBWZip(a)
        ' MembersBWZip holds CompanyID as a string, hence CStr. The zip is prefixed so it differs
        ' from a's.
        Dim b As New MembersBWZip With {.CompanyID = CStr(company), .memberID = 8, .zip = "B" & zip}
        members.CreateMembersbwZip(b)

        Assert.Equal(zip, bw.GetBWZipByBWZipID(a.bwZipID).zip)
        ' A row created through the members controller is read back through BWZipController, so
        ' both use the same rows.
        Assert.Equal(8, bw.GetBWZipByBWZipID(b.bwZipID).memberID)
        Assert.Equal(CStr(company), members.GetMembersbwZipByBwZipID(a.bwZipID).CompanyID)
        ' The zip-code lookup returns one entity; an unknown zip gives Nothing.
        Assert.Equal(a.bwZipID, members.GetMembersbwZipByZipCode(zip).bwZipID)
        Assert.Null(members.GetMembersbwZipByZipCode("none" & zip))
        ' Both rows count toward the company: 2, whichever controller created them.
        Assert.Equal(2, bw.GetBWZipByCompanyID(company).Count())

        a.zip = "A" & zip
        bw.UpdateBWZip(a)
        b.memberID = 9
        members.UpdateMembersbwZip(b)
        ' After the update, the old zip no longer finds a, and the new prefixed zip does.
        Assert.Equal(a.bwZipID, members.GetMembersbwZipByZipCode("A" & zip).bwZipID)
        Assert.Equal(9, bw.GetBWZipByBWZipID(b.bwZipID).memberID)
        bw.DeleteBWZipByBWZipID(a.bwZipID)
        ' Each controller deletes one of the two rows, leaving the company with none.
        members.DeleteMembersbwZipBybwZipID(b.bwZipID)
        Assert.Empty(bw.GetBWZipByCompanyID(company))
        Assert.Null(bw.GetBWZipByBWZipID(a.bwZipID))

        Dim c As New MembersBWZip With {.CompanyID = CStr(company), .zip = zip}
        members.CreateMembersbwZip(c)
        Assert.Contains(members.GetMembersbwZip(), Function(x) x.bwZipID = c.bwZipID)
        Assert.Contains(bw.GetBWZip(), Function(x) x.bwZipID = c.bwZipID)
        members.DeleteMembersbwZip(c)
        ' The row is already gone through the members controller, and deleting it again by id
        ' through BWZipController is expected not to throw.
        bw.DeleteBWZip(New BWZip With {.bwZipID = c.bwZipID})
        Assert.Null(members.GetMembersbwZipByBwZipID(c.bwZipID))
    End Sub

    <Fact>
    Public Sub ZipCodeLinks_ByIdZipAndTerritory()
        Dim c As New MembersZipCodeLinkController()
        Dim territory = NewId()
        Dim zip = CStr(NewId())
        ' memberTerritoryID is stored as a string, while GetByMemberTerritoryID takes the integer
        ' territory.
        Dim a As New MembersZipCodeLink With {.memberTerritoryID = CStr(territory), .zip = zip, .memberID = 3}
        Dim b As New MembersZipCodeLink With {.memberTerritoryID = CStr(territory), .zip = "B" & zip}
        c.CreateMembersZipCodeLink(a)
        c.CreateMembersZipCodeLink(b)

        Assert.Equal(zip, c.GetMembersZipCodeLinkByMembersZipCodeLinkID(a.zipcodelinkID).zip)
        Assert.Equal(a.zipcodelinkID, c.GetMembersZipCodeLinkByZipCode(zip).zipcodelinkID)
        Assert.Null(c.GetMembersZipCodeLinkByZipCode("none" & zip))
        ' Both links share the territory, so the count is 2.
        Assert.Equal(2, c.GetByMemberTerritoryID(territory).Count())
        a.memberID = 4
        c.UpdateMembersZipCodeLink(a)
        Assert.Equal(4, c.GetMembersZipCodeLinkByMembersZipCodeLinkID(a.zipcodelinkID).memberID)
        c.DeleteMembersZipCodeLinkByMembersZipCodeLinkID(a.zipcodelinkID)
        Assert.Null(c.GetMembersZipCodeLinkByMembersZipCodeLinkID(a.zipcodelinkID))
        Assert.Contains(c.GetMembersZipCodeLink(), Function(x) x.zipcodelinkID = b.zipcodelinkID)
        ' The entity-taking delete removes the last link, leaving the territory empty.
        c.DeleteMembersZipCodeLink(b)
        Assert.Empty(c.GetByMemberTerritoryID(territory))
    End Sub

    <Fact>
    Public Sub StateLinks_ByMemberCompanyAndTerritory()
        Dim c As New MembersStateLinkController()
        Dim member = NewId(), company = NewId(), territory = NewId()
        Dim a As New MembersStateLink With {.MemberID = member, .CompanyID = company, .MemberTerritoryID = territory, .State = "OH"}
        ' b shares a's member but has the next company and territory ids. The member lookup sees 2
        ' rows, while each company or territory lookup sees 1.
        Dim b As New MembersStateLink With {.MemberID = member, .CompanyID = company + 1, .MemberTerritoryID = territory + 1, .State = "IN"}
        c.CreateMembersStateLink(a)
        c.CreateMembersStateLink(b)
        Assert.Equal(2, c.GetMembersStateLinksByMemberId(member).Count())
        Assert.Equal("OH", c.GetMembersStateLinksByCompanyId(company).Single().State)
        Assert.Equal("IN", c.GetMembersStateLinksByMemberTerritoryID(territory + 1).Single().State)
        b.State = "MI"
        c.UpdateMembersStateLink(b)
        Assert.Equal("MI", c.GetMembersStateLink(b.StateLinkID).State)
        ' Deletes by StateLinkID. a's company then has no links, while b stays listed under the
        ' member.
        c.DeleteMembersStateLink(a.StateLinkID)
        Assert.Empty(c.GetMembersStateLinksByCompanyId(company))
        Assert.Contains(c.GetMembersStateLinks(), Function(x) x.StateLinkID = b.StateLinkID)
        ' The entity overload removes b, emptying the member's links.
        c.DeleteMembersStateLink(b)
        Assert.Empty(c.GetMembersStateLinksByMemberId(member))
    End Sub

    <Fact>
    Public Sub CountyLinks_ByMemberCompanyAndTerritory()
        Dim c As New MembersCountyLinkController()
        Dim member = NewId(), company = NewId(), territory = NewId()
        Dim a As New MembersCountyLink With {.MemberID = member, .CompanyID = company, .MemberTerritoryID = territory, .County = "Adams"}
        ' Same layout as the state links: shared member, company and territory offset by one.
        Dim b As New MembersCountyLink With {.MemberID = member, .CompanyID = company + 1, .MemberTerritoryID = territory + 1, .County = "Brown"}
        c.CreateMembersCountyLink(a)
        c.CreateMembersCountyLink(b)
        Assert.Equal(2, c.GetMembersCountyLinksByMemberId(member).Count())
        Assert.Equal("Adams", c.GetMembersCountyLinksByCompanyId(company).Single().County)
        ' Querying territory + 1 isolates b.
        Assert.Equal("Brown", c.GetMembersCountyLinksByMemberTerritoryID(territory + 1).Single().County)
        b.County = "Clark"
        c.UpdateMembersCountyLink(b)
        Assert.Equal("Clark", c.GetMembersCountyLink(b.CountyLinkID).County)
        ' Id-based delete; b survives in the full list.
        c.DeleteMembersCountyLink(a.CountyLinkID)
        Assert.Empty(c.GetMembersCountyLinksByCompanyId(company))
        Assert.Contains(c.GetMembersCountyLinks(), Function(x) x.CountyLinkID = b.CountyLinkID)
        c.DeleteMembersCountyLink(b)
        Assert.Empty(c.GetMembersCountyLinksByMemberId(member))
    End Sub

    <Fact>
    Public Sub MapLinks_ByMemberCompanyAndTerritory()
        Dim c As New MembersMapLinkController()
        Dim member = NewId(), company = NewId(), territory = NewId()
        Dim a As New MembersMapLink With {.MemberID = member, .CompanyID = company, .MemberTerritoryID = territory, .MapURL = "a.png"}
        ' b again differs only in company and territory, so those lookups each find one row.
        Dim b As New MembersMapLink With {.MemberID = member, .CompanyID = company + 1, .MemberTerritoryID = territory + 1, .MapURL = "b.png"}
        c.CreateMembersMapLink(a)
        c.CreateMembersMapLink(b)
        Assert.Equal(2, c.GetMembersMapLinksByMemberId(member).Count())
        Assert.Equal("a.png", c.GetMembersMapLinksByCompanyId(company).Single().MapURL)
        Assert.Equal("b.png", c.GetMembersMapLinksByMemberTerritoryID(territory + 1).Single().MapURL)
        b.MapURL = "c.png"
        c.UpdateMembersMapLink(b)
        Assert.Equal("c.png", c.GetMembersMapLink(b.MapLinkID).MapURL)
        c.DeleteMembersMapLink(a.MapLinkID)
        Assert.Empty(c.GetMembersMapLinksByCompanyId(company))
        Assert.Contains(c.GetMembersMapLinks(), Function(x) x.MapLinkID = b.MapLinkID)
        c.DeleteMembersMapLink(b)
        Assert.Empty(c.GetMembersMapLinksByMemberId(member))
    End Sub

    <Fact>
    Public Sub ServicesLinks_CrudAndByCompany()
        Dim c As New MembersServicesLinkController()
        Dim company = NewId()
        Dim a As New MembersServicesLink With {.CompanyID = company, .servicesID = 5, .DateAdded = #2024-07-04#}
        c.CreateMembersServicesLink(a)
        ' The by-company lookup returns one entity. DateAdded reads back as the date it was set
        ' to.
        Assert.Equal(#2024-07-04#, c.GetMembersServicesLinkByCompanyId(company).DateAdded)
        ' A company with no link gives Nothing.
        Assert.Null(c.GetMembersServicesLinkByCompanyId(company + 1))
        a.servicesID = 6
        c.UpdateMembersServicesLink(a)
        Assert.Equal(6, c.GetMembersServicesLink(a.ServicesLinkID).servicesID)
        Assert.Contains(c.GetMembersServicesLinks(), Function(x) x.ServicesLinkID = a.ServicesLinkID)
        c.DeleteMembersServicesLinkByServicesLinkID(a.ServicesLinkID)
        Assert.Null(c.GetMembersServicesLink(a.ServicesLinkID))
        ' A second link with only CompanyID set is created solely to exercise the entity-taking
        ' delete.
        Dim b As New MembersServicesLink With {.CompanyID = company}
        c.CreateMembersServicesLink(b)
        c.DeleteMembersServicesLink(b)
        ' With both links deleted, the company lookup is Nothing again.
        Assert.Null(c.GetMembersServicesLinkByCompanyId(company))
    End Sub
End Class
