''' <summary>
''' Tests the controllers for member detail records by creating rows under a fresh NewId owner, then
''' checking single-item reads, list lookups by owner or flag, updates and deletes. The records
''' covered are employees, pictures, programs, awards, notes, insurance, certification links,
''' certification categories and certifications, services, memberships and their links, the renewal
''' list and franchisee changes. Create calls are expected to write the new key back into the
''' object, because the later reads and deletes use it. Deletes are exercised both by id and by
''' passing the object. Where a lookup gives several rows, the names are sorted before comparing.
''' </summary>
Public Class MemberDetailsTests

    <Fact>
    Public Sub Employees_CrudByIdAndWithPictures()
        Dim c As New MembersEmployeesController()
        Dim member = NewId()
        Dim withPic As New MembersEmployees With {.memberID = member, .firstname = "Pia", .imgURL = "pia.jpg"}
        ' An empty imgURL is expected to keep Ned out of the with-pictures lookup until an image
        ' is set further down.
        Dim noPic As New MembersEmployees With {.memberID = member, .firstname = "Ned", .imgURL = ""}
        c.CreateMembersEmployees(withPic)
        c.CreateMembersEmployees(noPic)

        Assert.Equal("Pia", c.GetMembersEmployees(withPic.memberEmployeeID).firstname)
        Assert.Null(c.GetMembersEmployees(-5))
        ' This lookup by employee id returns a list, unlike GetMembersEmployees, which returns one
        ' object or Nothing.
        Assert.Equal("Ned", c.GetMembersEmployeesByMemberEmployeeID(noPic.memberEmployeeID).Single().firstname)
        Assert.Equal("Pia", c.GetByMemberIDWithPics(member).Single().firstname)
        noPic.imgURL = "ned.jpg"
        c.UpdateMembersEmployees(noPic)
        ' Once Ned has an image, both employees count as having pictures.
        Assert.Equal(2, c.GetByMemberIDWithPics(member).Count())
        c.DeleteMembersEmployees(withPic.memberEmployeeID)
        c.DeleteMembersEmployees(noPic)
        Assert.Empty(c.GetByMemberIDWithPics(member))
        Assert.DoesNotContain(c.GetMembersEmployeess(), Function(e) e.memberID = member)
    End Sub

    <Fact>
    Public Sub Pictures_Crud()
        Dim c As New MembersPicsController()
        Dim member = NewId()
        Dim a As New MembersPics With {.MemberID = member, .PicName = "front"}
        Dim b As New MembersPics With {.MemberID = member, .PicName = "back"}
        c.CreateMembersPics(a)
        c.CreateMembersPics(b)
        Assert.Equal("front", c.GetMembersPics(a.MemberPicID).PicName)
        a.PicName = "front door"
        c.UpdateMembersPics(a)
        ' Sorted because the by-member lookup promises no order. The update renamed a, while b
        ' keeps its name.
        Assert.Equal({"back", "front door"}, c.GetMembersPicssByMemberId(member).Select(Function(p) p.PicName).OrderBy(Function(n) n))
        c.DeleteMembersPics(b)
        Assert.Null(c.GetMembersPics(b.MemberPicID))
        Assert.Contains(c.GetMembersPicss(), Function(p) p.MemberPicID = a.MemberPicID)
    End Sub

    <Fact>
    Public Sub Programs_Crud()
        Dim c As New MembersProgramsController()
        Dim member = NewId()
        Dim a As New MembersPrograms With {.MemberID = member, .programName = "Green"}
        Dim b As New MembersPrograms With {.MemberID = member, .programName = "Gold"}
        c.CreateMembersPrograms(a)
        c.CreateMembersPrograms(b)
        a.programName = "Green Plus"
        c.UpdateMembersPrograms(a)
        Assert.Equal("Green Plus", c.GetMembersPrograms(a.MemberProgramID).programName)
        c.DeleteMembersPrograms(b.MemberProgramID)
        Assert.Equal("Green Plus", c.GetMembersProgramssByMemberId(member).Single().programName)
        Assert.Contains(c.GetMembersProgramss(), Function(p) p.MemberProgramID = a.MemberProgramID)
    End Sub

    <Fact>
    Public Sub Awards_Crud()
        Dim c As New MembersAwardsController()
        Dim member = NewId()
        ' AwardDate is given as a string and read back through CDate, so the stored date must come
        ' back as text that CDate can parse.
        Dim a As New MembersAwards With {.memberID = member, .AwardName = "Best", .AwardDate = "2024-05-01"}
        c.CreateMembersAwards(a)
        c.CreateMembersAwards(New MembersAwards With {.memberID = member, .AwardName = "Fastest"})
        Assert.Equal(#2024-05-01#, CDate(c.GetMembersAwards(a.memberAwardID).AwardDate))
        a.AwardName = "Best of all"
        c.UpdateMembersAwards(a)
        ' The second award was never kept in a variable, so it is found by name in the member's
        ' list and deleted by passing that object.
        c.DeleteMembersAwards(c.GetMembersAwardssByMemberId(member).Single(Function(x) x.AwardName = "Fastest"))
        Assert.Equal("Best of all", c.GetMembersAwardssByMemberId(member).Single().AwardName)
        Assert.Contains(c.GetMembersAwardss(), Function(x) x.memberAwardID = a.memberAwardID)
    End Sub

    <Fact>
    Public Sub Notes_ByCompanyAndAlertFlag()
        Dim c As New MembersNotesController()
        Dim company = NewId()
        Dim alert As New MembersNotes With {.CompanyID = company, .note = "Call back", .IsAlert = True}
        Dim plain As New MembersNotes With {.CompanyID = company, .note = "Visited"}
        c.CreateMembersNotes(alert)
        c.CreateMembersNotes(plain)
        Assert.Equal("Call back", c.GetMembersNotesByCompanyIdIsAlert(company, True).Single().note)
        Assert.Equal("Visited", c.GetMembersNotesByCompanyIdIsAlert(company, False).Single().note)
        plain.IsAlert = True
        c.UpdateMembersNotes(plain)
        ' Once plain is flagged too, both notes fall under IsAlert True.
        Assert.Equal(2, c.GetMembersNotesByCompanyIdIsAlert(company, True).Count())
        c.DeleteMembersNotes(alert.noteID)
        Assert.Null(c.GetMembersNotesByNoteID(alert.noteID))
        ' The by-note getter returns a single object or Nothing, while the by-company lookup
        ' returns a list.
        Assert.Single(c.GetMembersNotesByCompanyId(company))
    End Sub

    <Fact>
    Public Sub Insurance_ByMemberAndById()
        Dim c As New MembersInsuranceController()
        Dim member = NewId()
        Dim a As New MembersInsurance With {.MemberID = member, .Title = "General", .OnFile = True}
        Dim b As New MembersInsurance With {.MemberID = member, .Title = "Auto"}
        c.CreateMembersInsurance(a)
        c.CreateMembersInsurance(b)
        Assert.True(c.GetMembersInsurance(a.MemberInsuranceID).OnFile)
        ' This plural lookup takes one insurance id and is expected to return a list holding only
        ' that row.
        Assert.Equal("Auto", c.GetMembersInsurancesByMemberInsuranceId(b.MemberInsuranceID).Single().Title)
        b.Title = "Auto fleet"
        c.UpdateMembersInsurance(b)
        c.DeleteMembersInsurance(a.MemberInsuranceID)
        Assert.Equal("Auto fleet", c.GetMembersInsurancesByMemberId(member).Single().Title)
        Assert.Contains(c.GetMembersInsurances(), Function(x) x.MemberInsuranceID = b.MemberInsuranceID)
        c.DeleteMembersInsurance(b)
        Assert.Empty(c.GetMembersInsurancesByMemberId(member))
    End Sub

    <Fact>
    Public Sub CertLinks_ByCompanyApprovalAndDisplay()
        Dim c As New MembersCertlinkController()
        Dim company = NewId()
        ' display is a string holding True or False, while isApproved is a Boolean. The display
        ' lookups below are still called with Boolean values.
        Dim shown As New MembersCertlink With {.CompanyID = company, .Title = "Shown", .display = "True", .isApproved = True}
        Dim hidden As New MembersCertlink With {.CompanyID = company, .Title = "Hidden", .display = "False", .isApproved = False}
        c.CreateMembersCertlink(shown)
        c.CreateMembersCertlink(hidden)

        Assert.Equal("True", c.GetMembersCertlink(shown.certlinkID).display)
        Assert.Equal(2, c.GetMembersCertlinksByCompanyId(company).Count())
        Assert.Equal("Shown", c.GetByCompanyIDDisplay(company, True).Single().Title)
        Assert.Equal("Hidden", c.GetByCompanyIDDisplay(company, False).Single().Title)
        Assert.Equal("Hidden", c.GetMembersCertlinksByCompanyIDIsApproved(company, False).Single().Title)
        Assert.Equal("Shown", c.GetMembersCertlinksByCompanyIDDisplayIsApproved(company, True, True).Single().Title)
        ' shown is displayed and approved, and hidden is neither, so display True with approval
        ' False matches nothing.
        Assert.Empty(c.GetMembersCertlinksByCompanyIDDisplayIsApproved(company, True, False))
        ' Approval is passed as the number 1 here rather than True, and the approved link shown is
        ' expected among the results.
        Assert.Contains(c.GetMembersCertlinksByIsApproved(1), Function(x) x.certlinkID = shown.certlinkID)

        hidden.display = "True"
        c.UpdateMembersCertlink(hidden)
        Assert.Equal(2, c.GetByCompanyIDDisplay(company, True).Count())
        c.DeleteMembersCertlink(shown.certlinkID)
        c.DeleteMembersCertlink(hidden)
        Assert.Empty(c.GetMembersCertlinksByCompanyId(company))
        Assert.DoesNotContain(c.GetMembersCertlinks(), Function(x) x.CompanyID = company)
    End Sub

    <Fact>
    Public Sub CertificationCategoriesAndCertifications_ByCategory()
        Dim cats As New MembersCertificationsCategoriesController()
        Dim certs As New MembersCertificationsController()
        ' The category name is made unique with NewId, so no other row shares it.
        Dim cat As New MembersCertificationsCategories With {.categoryName = "Cat" & NewId()}
        Dim other As New MembersCertificationsCategories With {.categoryName = "Other"}
        cats.CreateMembersCertificationsCategories(cat)
        cats.CreateMembersCertificationsCategories(other)
        other.categoryName = "Other renamed"
        cats.UpdateMembersCertificationsCategories(other)
        Assert.Equal("Other renamed", cats.GetMembersCertificationsCategories(other.certCategoryID).categoryName)
        Assert.Contains(cats.GetMembersCertificationsCategoriess(), Function(x) x.certCategoryID = cat.certCategoryID)
        ' GetMembersList is expected to list the categories as well, including the renamed one.
        Assert.Contains(cats.GetMembersList(), Function(x) x.certCategoryID = other.certCategoryID)

        Dim a As New MembersCertifications With {.certCategoryID = cat.certCategoryID, .certName = "A", .certDescription = "Carpet care"}
        Dim b As New MembersCertifications With {.certCategoryID = cat.certCategoryID, .certName = "B", .certVerification = True}
        Dim elsewhere As New MembersCertifications With {.certCategoryID = other.certCategoryID, .certName = "C"}
        certs.CreateMembersCertifications(a)
        certs.CreateMembersCertifications(b)
        certs.CreateMembersCertifications(elsewhere)
        Assert.Equal("Carpet care", certs.GetMembersCertifications(a.certID).certDescription)
        Assert.True(certs.GetMembersCertifications(b.certID).certVerification)
        ' The certification elsewhere belongs to the other category, so only A and B come back for
        ' cat.
        Assert.Equal({"A", "B"}, certs.GetMembersCertificationssByCertificationCategoryId(cat.certCategoryID).Select(Function(x) x.certName).OrderBy(Function(n) n))
        b.certName = "B2"
        certs.UpdateMembersCertifications(b)
        certs.DeleteMembersCertifications(a.certID)
        certs.DeleteMembersCertifications(elsewhere)
        Assert.Equal("B2", certs.GetMembersCertificationssByCertificationCategoryId(cat.certCategoryID).Single().certName)
        Assert.Contains(certs.GetMembersCertificationss(), Function(x) x.certID = b.certID)

        ' other is deleted by category id and cat by object, and afterwards neither can be read
        ' back.
        cats.DeleteMembersCertificationsCategoriesByCategory(other.certCategoryID)
        cats.DeleteMembersCertificationsCategories(cat)
        Assert.Null(cats.GetMembersCertificationsCategories(other.certCategoryID))
        Assert.Null(cats.GetMembersCertificationsCategories(cat.certCategoryID))
    End Sub

    <Fact>
    Public Sub ServicesMembershipsAndLinks()
        Dim services As New MembersServicesController()
        Dim s As New MembersServices With {.name = "Carpet"}
        services.CreateMembersServices(s)
        s.url = "http://example.com/carpet"
        services.UpdateMembersServices(s)
        Assert.Equal("http://example.com/carpet", services.GetMembersServices(s.servicesID).url)
        Assert.Contains(services.GetMembersServicess(), Function(x) x.servicesID = s.servicesID)
        services.DeleteMembersServicesByServicesID(s.servicesID)
        Assert.Null(services.GetMembersServices(s.servicesID))

        Dim memberships As New MembersMembershipsController()
        ' numberRequired is a string holding True, not a Boolean.
        Dim m As New MembersMemberships With {.name = "Guild", .numberRequired = "True"}
        Dim gone As New MembersMemberships With {.name = "Club"}
        memberships.CreateMembersMemberships(m)
        memberships.CreateMembersMemberships(gone)
        m.number = "G-1"
        memberships.UpdateMembersMemberships(m)
        Assert.Equal("G-1", memberships.GetMembersMemberships(m.membershipID).number)
        memberships.DeleteMembersMembershipsByMembershipID(gone.membershipID)
        Assert.Null(memberships.GetMembersMemberships(gone.membershipID))
        Assert.Contains(memberships.GetMembersMembershipss(), Function(x) x.membershipID = m.membershipID)

        Dim links As New MembersMembershipLinksController()
        Dim member = NewId()
        Dim first As New MembersMembershipLinks With {.memberID = member, .membershipID = m.membershipID, .number = "1"}
        Dim second As New MembersMembershipLinks With {.memberID = member, .membershipID = m.membershipID, .number = "2"}
        links.CreateMembersMembershipLinks(first)
        links.CreateMembersMembershipLinks(second)
        ' By member: both of its links; by link id: that link alone.
        Assert.Equal({"1", "2"}, links.GetMembersMembershipLinksByMemberID(member).Select(Function(x) x.number).OrderBy(Function(n) n))
        Assert.Equal("2", links.GetMembersMembershipLinksByMembershipLinkID(second.membershipLinkID).Single().number)
        ' Lookups by member filter on memberID, and first's link id is not this test's member id,
        ' so passing the link id as a member id gives no rows.
        Assert.Empty(links.GetMembersMembershipLinksByMemberID(first.membershipLinkID))
        second.number = "2b"
        links.UpdateMembersMembershipLinks(second)
        links.DeleteMembersMembershipLinks(first)
        ' After first is deleted and second renamed, only one link remains for the member.
        Assert.Equal("2b", links.GetMembersMembershipLinksByMemberID(member).Single().number)
    End Sub

    <Fact>
    Public Sub RenewalList_GivesTheCompanysContract()
        Dim company = NewId()
        Dim member As New MembersInfo With {.CompanyID = company, .firstname = "Rita", .lastname = "Renew", .IsActive = True}
        Call New MembersInfoController().CreateMembersInfo(member)
        ' The contract shares only the CompanyID with the member, so the renewal row is expected
        ' to join the two through the company.
        Call New MembersContractsController().CreateMembersContracts(New MembersContracts With {.CompanyID = company, .ContractDate = #2015-04-01#, .Renewal = #2025-04-01#, .Term = "10"})

        ' GetRenewals takes no filter, so the test picks out its own row by memberID.
        Dim row = New RenewalsController().GetRenewals().Single(Function(r) r.memberID = member.memberID)
        Assert.Equal("Rita", row.firstname)
        Assert.Equal("Renew", row.lastname)
        Assert.Equal(#2015-04-01#, row.contractdate)
        Assert.Equal(#2025-04-01#, row.renewal)
        ' Term was stored as the string 10 but is expected to come back as the number 10 in the
        ' renewal row.
        Assert.Equal(10, row.term)
        Assert.True(row.isActive)
    End Sub

    <Fact>
    Public Sub FranchiseeChanges_Crud()
        Dim c As New FranchiseeChangesController()
        Dim member = NewId()
        Dim a As New FranchiseeChanges With {.memberID = member, .PortalName = "North Portal", .ProfileSection = "Phone", .Changes = "new number", .DateChanged = #2024-02-02 10:30:00#}
        ' b leaves Changes and DateChanged unset. It gives the delete by id a second row to remove
        ' while a stays.
        Dim b As New FranchiseeChanges With {.memberID = member, .PortalName = "North Portal", .ProfileSection = "Email"}
        c.CreateFranchiseeChanges(a)
        c.CreateFranchiseeChanges(b)
        Dim read = c.GetFranchiseeChangesByChangedID(a.changedID)
        Assert.Equal("North Portal", read.PortalName)
        Assert.Equal(#2024-02-02 10:30:00#, read.DateChanged)
        a.Changes = "newer number"
        c.UpdateFranchiseeChanges(a)
        Assert.Equal("newer number", c.GetFranchiseeChangesByChangedID(a.changedID).Changes)
        c.DeleteFranchiseeChangesBychangedID(b.changedID)
        Assert.Null(c.GetFranchiseeChangesByChangedID(b.changedID))
        ' Once b is deleted, only a is left for this member.
        Assert.Single(c.GetFranchiseeChangesAll(), Function(x) x.memberID = member)
        c.DeleteFranchiseeChanges(a)
        Assert.Null(c.GetFranchiseeChangesByChangedID(a.changedID))
    End Sub
End Class
