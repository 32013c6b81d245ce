''' <summary>
''' Drives each site-content controller against the database: every test creates rows, reads them
''' back through the controller's finders, updates them, copies them where that is supported, and
''' deletes them. Portal, module, company and type keys come from NewId, so assertions can filter to
''' the test's own rows. Shared "All" queries are only checked with Contains. Create calls fill in
''' generated ids such as alertID or faqID on the passed entity, and the later reads, updates and
''' deletes rely on those ids. AddUser writes a user row directly with Execute and then looks up its
''' id through MembersInfoController.
''' </summary>
Public Class SiteContentTests

    Private Shared Function AddUser(displayName As String) As Integer
        ' The "u" prefix plus a fresh id gives a username that CheckUserName can match to this one
        ' row. The display name is what GetAlerts later returns as ToName and FromName.
        Dim name = "u" & NewId()
        Execute("INSERT INTO Users (Username, DisplayName) VALUES (@0, @1)", name, displayName)
        ' CheckUserName returns a sequence, and Single throws unless exactly one user has this
        ' name. So a duplicate username would fail here rather than return the wrong id.
        Return New MembersInfoController().CheckUserName(name).Single().UserID
    End Function

    <Fact>
    Public Sub Alerts_CrudByPortalAndSender()
        Dim c As New AlertsController()
        Dim portal = NewId(), sender = NewId()
        Dim a As New Alerts With {.PortalID = portal, .SentBy = sender, .Subject = "Storm"}
        ' b has no SentBy, so GetAlertsBySentBy(sender) matches only a, which lets Single succeed.
        Dim b As New Alerts With {.PortalID = portal, .Subject = "Sale"}
        c.CreateAlerts(a)
        c.CreateAlerts(b)
        Assert.Equal("Storm", c.GetAlertsByAlertID(a.alertID).Subject)
        Assert.Equal("Storm", c.GetAlertsBySentBy(sender).Single().Subject)
        a.Subject = "Storm warning"
        c.UpdateAlerts(a)
        ' Sorting the subjects makes the check independent of the order GetAlertsByPortal returns
        ' rows in.
        Assert.Equal({"Sale", "Storm warning"}, c.GetAlertsByPortal(portal).Select(Function(x) x.Subject).OrderBy(Function(s) s))
        c.DeleteAlertsByAlertID(b.alertID)
        ' A missing id is expected to come back as Nothing rather than throw.
        Assert.Null(c.GetAlertsByAlertID(b.alertID))
        ' This delete takes the entity, unlike the id-based delete used for b.
        c.DeleteAlerts(a)
        Assert.Empty(c.GetAlertsByPortal(portal))
    End Sub

    <Fact>
    Public Sub GetAlerts_EachFilterAloneAndAll()
        Dim c As New AlertsController()
        Dim ann = AddUser("Ann"), bob = AddUser("Bob")
        ' This type value is unique to this run, so filtering by type alone sees only toBob.
        Dim type = "t" & NewId()
        Dim toAnn As New Alerts With {.UserID = ann, .SentBy = bob, .Type = "note", .Subject = "to Ann"}
        Dim toBob As New Alerts With {.UserID = bob, .SentBy = ann, .Type = type, .Subject = "to Bob"}
        c.CreateAlerts(toAnn)
        c.CreateAlerts(toBob)

        ' The arguments act as recipient UserID, sender and type filters, with -1 and an empty
        ' string meaning "no filter". Here only toAnn is addressed to Ann.
        Dim found = c.GetAlerts(ann, -1, "").Single()
        Assert.Equal("to Ann", found.Subject)
        ' The names come from the Users rows for UserID and SentBy, not from fields set on the
        ' alert.
        Assert.Equal("Ann", found.ToName)
        Assert.Equal("Bob", found.FromName)
        ' The second argument filters on sender: toBob is the only alert Ann sent. Nothing for the
        ' type behaves like the empty string.
        Assert.Equal("to Bob", c.GetAlerts(-1, ann, Nothing).Single().Subject)
        Assert.Equal("to Bob", c.GetAlerts(-1, -1, type).Single().Subject)
        ' Filters combine with AND: Ann's only alert has type "note", so recipient Ann plus this
        ' type matches nothing.
        Assert.Empty(c.GetAlerts(ann, -1, type))
        Dim all = c.GetAlertsAll().Select(Function(x) x.alertID).ToList()
        Assert.Contains(toAnn.alertID, all)
        Assert.Contains(toBob.alertID, all)
    End Sub

    <Fact>
    Public Sub Content_CrudCopyStateSettingsAndDeleteAll()
        Dim c As New ContentController()
        Dim portal = NewId(), other = NewId(), copy = NewId(), moduleB = NewId()
        ' Content is created for a module: the module's own id is the key.
        Dim a As New Content With {.ModuleID = NewId(), .PortalID = portal, .currentContent = "Serving [State] since 1990", .newTeaser = "Best in [State]", .needsApproval = True}
        Dim b As New Content With {.ModuleID = moduleB, .PortalID = portal, .currentContent = "Plain"}
        Dim o As New Content With {.ModuleID = NewId(), .PortalID = other, .currentContent = "Also in [State]"}
        c.CreateContent(a)
        c.CreateContent(b)
        c.CreateContent(o)
        ' submittedByDate was never set, so the stored value reads back as Nothing.
        Assert.Null(c.GetContent(a.ModuleID).submittedByDate)
        Assert.Equal("Plain", c.GetContentsByModuleId(moduleB).currentContent)
        Assert.Contains(c.GetContentsByNeedsApproval(True), Function(x) x.ModuleID = a.ModuleID)
        Assert.DoesNotContain(c.GetContentsByNeedsApproval(False), Function(x) x.ModuleID = a.ModuleID)
        b.submittedByDate = #2024-03-03#
        c.UpdateContent(b)
        Assert.Equal(#2024-03-03#, c.GetContent(b.ModuleID).submittedByDate.Value)

        ' Replaces the [State] token with "Ohio" in both currentContent and newTeaser, for this
        ' portal's rows only. Row o, in another portal, keeps its token.
        c.SetStateSettings(portal, "Ohio")
        Assert.Equal("Serving Ohio since 1990", c.GetContent(a.ModuleID).currentContent)
        Assert.Equal("Best in Ohio", c.GetContent(a.ModuleID).newTeaser)
        Assert.Equal("Also in [State]", c.GetContent(o.ModuleID).currentContent)

        ' The copy runs after the substitution, so the copied rows carry the Ohio text. Copies get
        ' new module ids, and the source portal keeps its two rows.
        c.CopyContent(portal, copy)
        Dim copies = c.GetContentsByPortalId(copy).ToList()
        Assert.Equal({"Plain", "Serving Ohio since 1990"}, copies.Select(Function(x) x.currentContent).OrderBy(Function(s) s))
        Assert.DoesNotContain(copies, Function(x) x.ModuleID = a.ModuleID OrElse x.ModuleID = b.ModuleID)
        Assert.Equal(2, c.GetContentsByPortalId(portal).Count())

        c.DeleteContent(a.ModuleID)
        Assert.Null(c.GetContent(a.ModuleID))
        ' Deletes by portal. After a's delete and this call, only b remains in the source portal,
        ' and o's portal is untouched.
        c.DeleteAllContent(copy)
        Assert.Empty(c.GetContentsByPortalId(copy))
        Assert.Single(c.GetContentsByPortalId(portal))
        Assert.Contains(c.GetContents(), Function(x) x.ModuleID = o.ModuleID)
    End Sub

    <Fact>
    Public Sub Faqs_CrudApprovalSenderAndCopy()
        Dim c As New FaqsController()
        Dim portal = NewId(), copy = NewId(), sender = NewId(), moduleId = NewId()
        Dim approved As New Faqs With {.PortalID = portal, .ModuleID = moduleId, .Question = "Why?", .isApproved = True, .lastUpdatedBy = sender}
        Dim pending As New Faqs With {.PortalID = portal, .ModuleID = moduleId, .Question = "How?"}
        c.CreateFaqs(approved)
        c.CreateFaqs(pending)

        ' The flag was set to True, but the by-id read is expected to report it as -1.
        Assert.Equal(-1, c.GetFaqsByFaqsID(approved.faqID).isApproved)
        Assert.Contains(c.GetFaqsByIsApproved(True), Function(x) x.faqID = approved.faqID)
        Assert.DoesNotContain(c.GetFaqsByIsApproved(True), Function(x) x.faqID = pending.faqID)
        Assert.Equal("How?", c.GetFaqsByModuleIDAndIsApproved(moduleId, False).Single().Question)
        ' Matches on lastUpdatedBy and returns a single entity rather than a list.
        Assert.Equal("Why?", c.GetFaqsBySentBy(sender).Question)
        Assert.Equal("Why?", c.GetFaqs(approved.faqID, portal).Question)
        ' The lookup needs both id and portal to match; the same id under another portal gives
        ' Nothing.
        Assert.Null(c.GetFaqs(approved.faqID, portal + 1))

        ' Copies both FAQs into the copy portal with new faqIDs and the same moduleId, leaving the
        ' originals in place.
        c.CopyFaqs(portal, copy)
        Dim copies = c.GetFaqsByPortal(copy).ToList()
        Assert.Equal({"How?", "Why?"}, copies.Select(Function(x) x.Question).OrderBy(Function(s) s))
        Assert.DoesNotContain(copies, Function(x) x.faqID = approved.faqID OrElse x.faqID = pending.faqID)
        Assert.Equal(2, c.GetFaqsByPortal(portal).Count())

        pending.isApproved = True
        c.UpdateFaqs(pending)
        ' The copies share moduleId and the copied "Why?" is approved, so without the PortalID
        ' filter the count would be 3 instead of 2.
        Assert.Equal(2, c.GetFaqsByModuleIDAndIsApproved(moduleId, True).Count(Function(x) x.PortalID = portal))
        c.DeleteFaqsByFaqsID(pending.faqID)
        c.DeleteFaqs(approved)
        Assert.Empty(c.GetFaqsByPortal(portal))
        ' Deleting the originals leaves the copies behind.
        Assert.Contains(c.GetFaqsAll(), Function(x) x.PortalID = copy)
    End Sub

    <Fact>
    Public Sub LinksAndCategories_CrudFiltersAndCopy()
        Dim cats As New LinkCategoriesController()
        Dim cat As New LinkCategories With {.Category = "Suppliers"}
        cats.CreateLinkCategories(cat)
        cat.Category = "Suppliers and partners"
        cats.UpdateLinkCategories(cat)
        Assert.Equal("Suppliers and partners", cats.GetLinkCategoriesByLinkCategoriesID(cat.linkCategoryID).Category)
        Assert.Contains(cats.GetLinkCategoriesAll(), Function(x) x.linkCategoryID = cat.linkCategoryID)

        Dim c As New LinksController()
        Dim portal = NewId(), copy = NewId(), moduleId = NewId()
        ' Only a gets a category, so the by-category lookup below matches a alone.
        Dim a As New Links With {.PortalID = portal, .ModuleID = moduleId, .linkCategoryID = cat.linkCategoryID, .linkTitle = "A", .isApproved = True}
        Dim b As New Links With {.PortalID = portal, .ModuleID = moduleId, .linkTitle = "B"}
        c.CreateLinks(a)
        c.CreateLinks(b)
        ' GetLinks filters on category and portal together.
        Assert.Equal("A", c.GetLinks(cat.linkCategoryID, portal).Single().linkTitle)
        Assert.Equal("B", c.GetLinksByModuleIDIsApproved(moduleId, False).Single().linkTitle)
        ' Module, approval and category combined narrow the result to the single approved,
        ' categorised link.
        Assert.Equal("A", c.GetLinksByModuleIDIsApprovedLinksCategoryID(moduleId, True, cat.linkCategoryID).Single().linkTitle)
        Assert.Contains(c.GetLinksByIsApproved(True), Function(x) x.linkID = a.linkID)
        Assert.DoesNotContain(c.GetLinksByIsApproved(True), Function(x) x.linkID = b.linkID)

        c.CopyLinks(portal, copy)
        Assert.Equal({"A", "B"}, c.GetLinksByPortal(copy).Select(Function(x) x.linkTitle).OrderBy(Function(s) s))
        ' Copies carry new linkIDs, as the check on a's id shows.
        Assert.DoesNotContain(c.GetLinksByPortal(copy), Function(x) x.linkID = a.linkID)
        b.linkURL = "http://example.com"
        c.UpdateLinks(b)
        Assert.Equal("http://example.com", c.GetLinksByLinksID(b.linkID).linkURL)
        c.DeleteLinksByLinksID(b.linkID)
        c.DeleteLinks(a)
        Assert.Empty(c.GetLinksByPortal(portal))
        Assert.Contains(c.GetLinksAll(), Function(x) x.PortalID = copy)
        ' The category is removed only after every link that referenced it has been deleted.
        cats.DeleteLinkCategoriesByLinkCategoriesID(cat.linkCategoryID)
        Assert.Null(cats.GetLinkCategoriesByLinkCategoriesID(cat.linkCategoryID))
    End Sub

    <Fact>
    Public Sub News_CrudAndCurrentNews()
        Dim c As New NewsController()
        Dim portal = NewId()
        ' Old's end date is before the query day used below, so the current-news query leaves it
        ' out.
        Dim old As New News With {.portalID = portal, .title = "Old", .enddate = #2024-01-31#, .postedDate = #2024-01-01#}
        Dim early As New News With {.portalID = portal, .title = "Early", .enddate = #2024-12-31#, .postedDate = #2024-02-01#}
        ' Late ends exactly on the query day and is still returned, so the end date counts as
        ' inclusive.
        Dim late As New News With {.portalID = portal, .title = "Late", .enddate = #2024-06-01#, .postedDate = #2024-03-01#}
        c.CreateNews(old)
        c.CreateNews(early)
        c.CreateNews(late)
        Assert.Equal("Old", c.GetNews(old.newsID).title)
        Assert.Equal("Early", c.GetNewsByNewsID(early.newsID).title)
        Assert.Equal(3, c.GetNewsByPortalID(portal).Count())
        Dim elsewhere As New News With {.portalID = NewId(), .title = "Elsewhere", .enddate = #2024-12-31#, .postedDate = #2024-04-01#}
        c.CreateNews(elsewhere)
        ' Only the portal's own news still running on the day, newest posted first.
        Assert.Equal({"Late", "Early"}, c.GetcurrentNews(#2024-06-01#, portal).Select(Function(x) x.title))
        ' A portal with one running item returns just that item.
        Assert.Equal({"Elsewhere"}, c.GetcurrentNews(#2024-06-01#, elsewhere.portalID).Select(Function(x) x.title))

        late.title = "Later"
        c.UpdateNews(late)
        Assert.Equal("Later", c.GetNews(late.newsID).title)
        c.DeleteNewsByNewsID(old.newsID)
        c.DeleteNews(early.newsID)
        Assert.Null(c.GetNews(old.newsID))
        Assert.Equal("Later", c.GetNewsByPortalID(portal).Single().title)
        Assert.Contains(c.GetNewsAll(), Function(x) x.newsID = late.newsID)
        c.DeleteNews(late)
        Assert.Empty(c.GetNewsByPortalID(portal))
    End Sub

    <Fact>
    Public Sub NewsLetters_CrudByDateFlagAndPortal()
        Dim c As New NewsLetterController()
        Dim portal = NewId()
        Dim march As New Newsletter With {.PortalID = portal, .newsletterTitle = "March", .newsletterDate = #2031-03-15#, .isCYTEREL = True}
        Dim marchOther As New Newsletter With {.PortalID = portal, .newsletterTitle = "March other", .newsletterDate = #2031-03-02#}
        Dim april As New Newsletter With {.PortalID = portal, .newsletterTitle = "April", .newsletterDate = #2031-04-01#, .isCYTEREL = True}
        c.CreateNewsLetter(march)
        c.CreateNewsLetter(marchOther)
        c.CreateNewsLetter(april)
        ' The date and flag queries are not limited to a portal, so this helper keeps only this
        ' portal's rows and returns their titles.
        Dim mine = Function(found As IEnumerable(Of Newsletter)) found.Where(Function(n) n.PortalID = portal).Select(Function(n) n.newsletterTitle).ToArray()

        ' The date is not matched exactly: a query late in the month finds the mid-month issue, an
        ' early-month query finds a later-dated one, and April's issue is excluded. The flag is
        ' passed as the string "True" or "False".
        Assert.Equal({"March"}, mine(c.GetNewsLetterByNewsLetterDate(#2031-03-31#, "True")))
        ' "False" selects the issue without isCYTEREL set.
        Assert.Equal({"March other"}, mine(c.GetNewsLetterByNewsLetterDate(#2031-03-01#, "False")))
        Assert.Contains(c.GetNewsLetterByIsCYTEREL(True), Function(n) n.newsLetterID = april.newsLetterID)
        Assert.Equal("April", c.GetNewsLetterByNewsLetterID(april.newsLetterID).newsletterTitle)
        ' The two-key lookup returns Nothing when the portal does not match the row's own.
        Assert.Null(c.GetNewsLetter(april.newsLetterID, portal + 1))
        april.newsletterTitle = "April showers"
        c.UpdateNewsLetter(april)
        Assert.Equal("April showers", c.GetNewsLetter(april.newsLetterID, portal).newsletterTitle)
        ' Deletes by id and portal together, unlike the single-id delete that follows.
        c.DeleteNewsLetter(march.newsLetterID, portal)
        c.DeleteNewsLetterByNewsLetterID(marchOther.newsLetterID)
        Assert.Equal({"April showers"}, c.GetNewsLetterByPortalId(portal).Select(Function(n) n.newsletterTitle))
        Assert.Contains(c.GetNewsLetterAll(), Function(n) n.newsLetterID = april.newsLetterID)
        c.DeleteNewsLetter(april)
        Assert.Empty(c.GetNewsLetterByPortalId(portal))
    End Sub

    <Fact>
    Public Sub HomePageTexts_CrudByPortal()
        Dim c As New FHPController()
        Dim portal = NewId()
        Dim a As New FHP With {.PortalID = portal, .hpTitle = "Welcome"}
        Dim b As New FHP With {.PortalID = portal, .hpTitle = "Hello"}
        c.CreateFHP(a)
        c.CreateFHP(b)
        ' Both rows share a portal; sorting makes the check order-independent.
        Assert.Equal({"Hello", "Welcome"}, c.GetFHPByPortalID(portal).Select(Function(x) x.hpTitle).OrderBy(Function(s) s))
        a.hpText = "Since 1990"
        c.UpdateFHP(a)
        Assert.Equal("Since 1990", c.GetFHPByFHPID(a.fhpID).hpText)
        c.DeleteFHP(b.fhpID)
        Assert.Null(c.GetFHPByFHPID(b.fhpID))
        Assert.Contains(c.GetFHPAll(), Function(x) x.fhpID = a.fhpID)
        c.DeleteFHPByFHPID(a.fhpID)
        Assert.Empty(c.GetFHPByPortalID(portal))
    End Sub

    <Fact>
    Public Sub States_CrudByCountryAndAbbreviation()
        Dim c As New StatesController()
        ' The country is unique to this run, so by-country results hold only these two states.
        Dim country = "C" & NewId()
        ' Abbreviations are built from the country value so they stay unique, and GetStatesByAbbr
        ' can return a single entity.
        Dim oh As New States With {.abbr = "O" & country, .name = "Ohio", .country = country}
        Dim mi As New States With {.abbr = "M" & country, .name = "Michigan", .country = country}
        c.CreateStates(oh)
        c.CreateStates(mi)
        Assert.Equal({"Michigan", "Ohio"}, c.GetStatesByCountry(country).Select(Function(s) s.name).OrderBy(Function(n) n))
        Assert.Equal("Ohio", c.GetStatesByAbbr("O" & country).name)
        ' An abbreviation with no row gives Nothing.
        Assert.Null(c.GetStatesByAbbr("X" & country))
        mi.name = "Michigan State"
        c.UpdateStates(mi)
        Assert.Equal("Michigan State", c.GetStatesByStatesID(mi.stateID).name)
        c.DeleteStatesByStatesID(oh.stateID)
        Assert.Null(c.GetStatesByStatesID(oh.stateID))
        Assert.Contains(c.GetStates(), Function(s) s.stateID = mi.stateID)
        c.DeleteStates(mi)
        Assert.Empty(c.GetStatesByCountry(country))
    End Sub

    <Fact>
    Public Sub Quotes_CrudByPortal()
        Dim c As New GetAQuoteController()
        Dim portal = NewId()
        Dim a As New GetAQuote With {.PortalID = portal, .name = "Quinn", .ddate = #2024-08-08#}
        ' b leaves ddate unset, so a row with only a name and portal is accepted.
        Dim b As New GetAQuote With {.PortalID = portal, .name = "Rae"}
        c.CreateGetAQuote(a)
        c.CreateGetAQuote(b)
        Assert.Equal("Quinn", c.GetGetAQuoteByQuoteID(a.quoteID).name)
        Assert.Equal("Rae", c.GetGetAQuote(b.quoteID, portal).name)
        ' As with newsletters, the id-and-portal lookup fails when the portal differs.
        Assert.Null(c.GetGetAQuote(b.quoteID, portal + 1))
        a.comments = "Two rooms"
        c.UpdateGetAQuote(a)
        Assert.Equal("Two rooms", c.GetGetAQuoteByQuoteID(a.quoteID).comments)
        Assert.Equal(2, c.GetGetAQuoteByPortalId(portal).Count())
        c.DeleteGetAQuote(b.quoteID, portal)
        c.DeleteGetAQuoteByGetAQuoteID(a.quoteID)
        Assert.Empty(c.GetGetAQuoteByPortalId(portal))
        ' After the portal is emptied, one more row is created so that the entity-taking delete
        ' overload can be exercised.
        Dim last As New GetAQuote With {.PortalID = portal}
        c.CreateGetAQuote(last)
        Assert.Contains(c.GetGetAQuoteAll(), Function(x) x.quoteID = last.quoteID)
        c.DeleteGetAQuote(last)
        Assert.Null(c.GetGetAQuoteByQuoteID(last.quoteID))
    End Sub

    <Fact>
    Public Sub ModulesOfAPortal()
        Dim portal = NewId()
        ' Inserts two modules in the test portal and one in the next portal id. Only the first two
        ' should come back.
        Execute("INSERT INTO Modules (ModuleDefID, ModuleTitle, PortalID) VALUES (12, 'Links', @0), (13, 'FAQs', @0), (14, 'Other', @1)", portal, portal + 1)
        ' Ordering by ModuleDefID puts Links (12) before FAQs (13).
        Dim found = New GetModulesByPortalController().GetModulesByPortal(portal).OrderBy(Function(m) m.ModuleDefID).ToList()
        Assert.Equal({"Links", "FAQs"}, found.Select(Function(m) m.ModuleTitle))
        ' PortalID comes back as a string, so it is compared with the portal id converted by CStr.
        Assert.Equal(CStr(portal), found(0).PortalID)
    End Sub
End Class
