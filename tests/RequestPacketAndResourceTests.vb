''' <summary>
''' Exercises the request-packet controllers and the resource controllers: packet CRUD and lookups,
''' the four follow-up email lists, filtered and date-range searches, sources with their contracts,
''' notes, email texts, resources and resource categories. Packets are saved through NewPacket, and
''' keys such as packetID, sourceID and resourceID are read back from the saved objects. Tests that
''' query whole tables narrow the results to their own ids before asserting, so rows saved by other
''' tests do not change the outcome. Delete overloads by id, by object and by id plus portal are
''' each called at least once.
''' </summary>
Public Class RequestPacketAndResourceTests
    Private ReadOnly _packets As New RequestPacketController()

    ''' <summary>
    ''' Packets are saved on portal 1, with configure applied before CreateRequestPacket so its
    ''' settings are stored; packetID is read from the object afterwards.
    ''' </summary>
    Private Function NewPacket(Optional configure As Action(Of RequestPacket) = Nothing) As RequestPacket
        Dim p As New RequestPacket With {.PortalID = 1}
        If configure IsNot Nothing Then configure(p)
        _packets.CreateRequestPacket(p)
        Return p
    End Function

    <Fact>
    Public Sub Packets_CrudByEmailNameAndId()
        Dim email = NewId() & "@example.com"
        Dim a = NewPacket(Sub(p)
                              p.firstname = "Pat"
                              p.lastname = "Lane" & email
                              p.email = email
                          End Sub)
        Dim b = NewPacket(Sub(p) p.email = email)

        ' Both packets share the email, and b has no name, so only the email lookup returns both.
        Assert.Equal(2, _packets.GetRequestPacketByEmail(email).Count())
        Assert.Equal(a.packetID, _packets.GetRequestPacketByFirstNameLastName("Pat", "Lane" & email).Single().packetID)
        ' Argument order matters: swapping first and last name finds nothing.
        Assert.Empty(_packets.GetRequestPacketByFirstNameLastName("Lane" & email, "Pat"))
        a.status = "Sent"
        _packets.UpdateRequestPacket(a)
        Assert.Equal("Sent", _packets.GetRequestPacketByPacketID(a.packetID).status)
        ' An id with no row gives Nothing rather than an error.
        Assert.Null(_packets.GetRequestPacketByPacketID(-5))
        Assert.Contains(_packets.GetRequestPacket(), Function(x) x.packetID = b.packetID)
        _packets.DeleteRequestPacket(b)
        ' Deleting b removes only that packet; a is still found by the shared email.
        Assert.Equal(a.packetID, _packets.GetRequestPacketByEmail(email).Single().packetID)
    End Sub

    <Fact>
    Public Sub EmailLists_FollowTheSteps()
        Dim sent = #2024-01-10#
        ' Never sent, so it is due for none of the lists.
        Dim fresh = NewPacket()
        ' List 1 holds packets that were sent with no follow-up email yet.
        Dim step1 = NewPacket(Sub(p) p.packetSent = True)
        ' Each later list wants the previous email recorded and the next one missing, so each step
        ' packet appears in exactly one list.
        Dim step2 = NewPacket(Sub(p)
                                  p.packetSent = True
                                  p.email1Sent = sent
                              End Sub)
        Dim step3 = NewPacket(Sub(p)
                                  p.packetSent = True
                                  p.email1Sent = sent
                                  p.email2Sent = sent
                              End Sub)
        Dim step4 = NewPacket(Sub(p)
                                  p.packetSent = True
                                  p.email1Sent = sent
                                  p.email2Sent = sent
                                  p.email3Sent = sent
                              End Sub)
        ' All four emails are recorded, so it is due for no list.
        Dim done = NewPacket(Sub(p)
                                 p.packetSent = True
                                 p.email1Sent = sent
                                 p.email2Sent = sent
                                 p.email3Sent = sent
                                 p.email4Sent = sent
                             End Sub)
        ' Sent with no emails, like step1, but opting out keeps it off list 1.
        Dim optedOut = NewPacket(Sub(p)
                                     p.packetSent = True
                                     p.optOut = True
                                 End Sub)
        Dim ours = {fresh, step1, step2, step3, step4, done, optedOut}.Select(Function(p) p.packetID).ToList()
        ' Narrows a list to this test's packets and returns their ids in the list's order.
        Dim due = Function(list As IEnumerable(Of RequestPacket)) list.Where(Function(p) ours.Contains(p.packetID)).Select(Function(p) p.packetID).ToArray()

        Assert.Equal({step1.packetID}, due(_packets.GetEmailList1()))
        Assert.Equal({step2.packetID}, due(_packets.GetEmailList2()))
        Assert.Equal({step3.packetID}, due(_packets.GetEmailList3()))
        Assert.Equal({step4.packetID}, due(_packets.GetEmailList4()))
    End Sub

    <Fact>
    Public Sub Filtered_EveryGivenFilter()
        Dim city = "City" & NewId()
        Dim a = NewPacket(Sub(p)
                              p.city = city
                              p.state = "OH"
                              p.status = "New"
                              p.lastname = "Johnson"
                              p.email = "a@" & city
                          End Sub)
        Dim b = NewPacket(Sub(p)
                              p.city = city
                              p.state = "IN"
                              p.status = "New"
                              p.name = "Bo Johnsonville"
                          End Sub)
        Dim ids = Function(list As IEnumerable(Of RequestPacket)) list.Select(Function(p) p.packetID).OrderBy(Function(i) i).ToArray()

        ' The fragment "ohnso" is matched inside a's last name and inside b's full name field, so
        ' both come back; the empty state and Nothing email are not applied.
        Assert.Equal({a.packetID, b.packetID}, ids(_packets.GetRequestPacketGetFiltered("New", "", "ohnso", city, Nothing)))
        ' Only a is in OH; the empty status and name fragment are not applied.
        Assert.Equal({a.packetID}, ids(_packets.GetRequestPacketGetFiltered("", "OH", "", city, "")))
        ' "Bo" appears only in b's name field, and Nothing acts like an empty filter.
        Assert.Equal({b.packetID}, ids(_packets.GetRequestPacketGetFiltered(Nothing, Nothing, "Bo", city, Nothing)))
        ' With the city left empty, the email filter alone picks a.
        Assert.Equal({a.packetID}, ids(_packets.GetRequestPacketGetFiltered("", "", "", "", "a@" & city)))
        ' Both packets are "New", so asking for "Closed" within the city finds neither.
        Assert.Empty(_packets.GetRequestPacketGetFiltered("Closed", "", "", city, ""))
    End Sub

    <Fact>
    Public Sub ByFilter_ThroughTheWholeEndDay()
        ' howdidyouhear holds the source id as text, while GetByFilter takes it as a number.
        Dim source = NewId()
        ' One minute before the start day: outside the range.
        Dim before = NewPacket(Sub(p)
                                   p.howdidyouhear = CStr(source)
                                   p.adate = #2024-03-31 23:59:00#
                               End Sub)
        Dim first = NewPacket(Sub(p)
                                  p.howdidyouhear = CStr(source)
                                  p.adate = #2024-04-01#
                              End Sub)
        ' The last second of the end day is still inside, so the end date covers its whole day,
        ' not just its midnight.
        Dim lastEvening = NewPacket(Sub(p)
                                        p.howdidyouhear = CStr(source)
                                        p.adate = #2024-04-30 23:59:59#
                                    End Sub)
        ' Midnight after the end day falls outside.
        Dim after = NewPacket(Sub(p)
                                  p.howdidyouhear = CStr(source)
                                  p.adate = #2024-05-01#
                              End Sub)
        ' Inside the range but without the source, so the source filter drops it.
        NewPacket(Sub(p) p.adate = #2024-04-15#)

        Assert.Equal({first.packetID, lastEvening.packetID}, _packets.GetByFilter(source, #2024-04-01#, #2024-04-30#).Select(Function(p) p.packetID).OrderBy(Function(i) i))
    End Sub

    <Fact>
    Public Sub SourcesContractsAndDeleteBySource()
        Dim sources As New RequestPacketSourcesController()
        Dim shown As New RequestPacketSources With {.sourceName = "Fair", .displaySource = True}
        ' displaySource is not set here, so the hidden source is found when asking for
        ' displaySource False.
        Dim hidden As New RequestPacketSources With {.sourceName = "Radio"}
        sources.CreateRequestPacketSources(shown)
        sources.CreateRequestPacketSources(hidden)
        Assert.Equal("Fair", sources.GetRequestPacketSourcesBySourceID(shown.sourceID).sourceName)
        Assert.Contains(sources.GetRequestPacketSourcesByDisplaySource(False), Function(s) s.sourceID = hidden.sourceID)
        hidden.notes = "Morning show"
        sources.UpdateRequestPacketSources(hidden)
        Assert.Contains(sources.GetRequestPacketSources(), Function(s) s.notes = "Morning show")

        Dim contracts As New RequestPacketContractsController()
        Dim a As New RequestPacketContracts With {.sourceID = shown.sourceID, .contractType = "Booth"}
        ' contractCost is stored and returned as text, so "1250.00" comes back unchanged.
        Dim b As New RequestPacketContracts With {.sourceID = hidden.sourceID, .contractType = "Spot", .contractCost = "1250.00"}
        contracts.CreateRequestPacketContracts(a)
        contracts.CreateRequestPacketContracts(b)
        Assert.Equal("Booth", contracts.GetRequestPacketContractsBySourceID(shown.sourceID).Single().contractType)
        Assert.Equal("1250.00", contracts.GetRequestPacketContractsBySourceContractID(b.sourceContractID).contractCost)
        Assert.Null(contracts.GetRequestPacketContractsBySourceContractID(-5))
        ' Contracts are filtered by their source's display flag: a belongs to the shown source, b
        ' to the hidden one.
        Dim shownIds = contracts.GetRequestPacketContractsByDisplaySource(True).Select(Function(c) c.sourceContractID).ToList()
        Assert.Contains(a.sourceContractID, shownIds)
        Assert.DoesNotContain(b.sourceContractID, shownIds)
        a.contractNotes = "Corner"
        contracts.UpdateRequestPacketContracts(a)
        Assert.Contains(contracts.GetRequestPacketContracts(), Function(c) c.contractNotes = "Corner")
        contracts.DeleteRequestPacketContracts(b)
        ' The hidden source now has no contracts, and its packets are deleted next, before the
        ' source itself.
        Assert.Empty(contracts.GetRequestPacketContractsBySourceID(hidden.sourceID))

        NewPacket(Sub(p) p.howdidyouhear = CStr(hidden.sourceID))
        NewPacket(Sub(p) p.howdidyouhear = CStr(hidden.sourceID))
        Dim kept = NewPacket(Sub(p) p.howdidyouhear = CStr(shown.sourceID))
        ' Removes every packet whose howdidyouhear equals the source id and leaves packets of
        ' other sources.
        _packets.DeleteRequestPacketBySourceID(hidden.sourceID)
        ' Narrowed to this test's packets: none of the hidden source's should remain, and only
        ' kept should be left.
        Dim left = _packets.GetRequestPacket().Where(Function(p) p.howdidyouhear = CStr(hidden.sourceID) OrElse p.packetID = kept.packetID).ToList()
        Assert.Equal(kept.packetID, left.Single().packetID)
        sources.DeleteRequestPacketSources(hidden)
        Assert.Null(sources.GetRequestPacketSourcesBySourceID(hidden.sourceID))
    End Sub

    <Fact>
    Public Sub Notes_ByPacketAndDeleteAllOfAPacket()
        Dim c As New RequestPacketNotesController()
        Dim packet = NewId()
        Dim a As New RequestPacketNotes With {.packetID = packet, .note = "Called"}
        Dim b As New RequestPacketNotes With {.packetID = packet, .note = "Mailed"}
        Dim other As New RequestPacketNotes With {.packetID = packet + 1, .note = "Other"}
        For Each n In {a, b, other}
            c.CreateRequestPacketNotes(n)
        Next
        Assert.Equal(2, c.GetRequestPacketNotesByPacketID(packet).Count())
        ' The note-id lookup returns a list, hence Single.
        Assert.Equal("Called", c.GetRequestPacketNotesByRequestPacketNoteID(a.requestpacketNoteID).Single().note)
        b.note = "Mailed twice"
        c.UpdateRequestPacketNotes(b)
        Assert.Contains(c.GetRequestPacketNotes(), Function(n) n.note = "Mailed twice" AndAlso n.packetID = packet)
        ' Deletes every note of one packet; the neighbouring packet's note must survive.
        c.DeleteRequestPacketNotesByPacketID(packet)
        Assert.Empty(c.GetRequestPacketNotesByPacketID(packet))
        Assert.Single(c.GetRequestPacketNotesByPacketID(packet + 1))
        ' The object overload removes the remaining note.
        c.DeleteRequestPacketNotes(other)
        Assert.Empty(c.GetRequestPacketNotesByPacketID(packet + 1))
    End Sub

    <Fact>
    Public Sub EmailTexts_Crud()
        Dim c As New RequestPacketEmailsController()
        Dim a As New RequestPacketEmails With {.subject = "Thanks", .body = "We got your request"}
        Dim b As New RequestPacketEmails With {.subject = "Reminder", .title = True}
        c.CreateRequestPacketEmails(a)
        c.CreateRequestPacketEmails(b)
        ' title was not set on a, so it reads back False.
        Assert.False(c.GetRequestPacketEmailsByEmailID(a.requestpacketEmailID).title)
        Assert.True(c.GetRequestPacketEmailsBySourceContractID(b.requestpacketEmailID).title)
        a.UpdatedBy = "42"
        c.UpdateRequestPacketEmails(a)
        Assert.Equal("42", c.GetRequestPacketEmailsByEmailID(a.requestpacketEmailID).UpdatedBy)
        ' The id overload of delete; b is later removed through the object overload.
        c.DeleteRequestPacketEmails(a.requestpacketEmailID)
        Assert.Null(c.GetRequestPacketEmailsByEmailID(a.requestpacketEmailID))
        Assert.Contains(c.GetRequestPacketEmails(), Function(x) x.requestpacketEmailID = b.requestpacketEmailID)
        c.DeleteRequestPacketEmails(b)
        Assert.Null(c.GetRequestPacketEmailsByEmailID(b.requestpacketEmailID))
    End Sub

    <Fact>
    Public Sub Resources_CrudByPortalAndCategory()
        Dim c As New ResourcesController()
        Dim portal = NewId(), category = NewId()
        ' The display flags are text values, while the filter methods below take Booleans.
        Dim a As New Resources With {.PortalID = portal, .categoryID = category, .Title = "Guide", .displayCYTEREL = "True", .displayGPI = "False"}
        Dim b As New Resources With {.PortalID = portal, .categoryID = category, .Title = "Form", .displayCYTEREL = "False", .displayGPI = "True"}
        c.CreateResources(a)
        c.CreateResources(b)
        ' This lookup needs the portal as well as the id.
        Assert.Equal("Guide", c.GetResources(a.resourceID, portal).Title)
        Assert.Equal("Form", c.GetResourcesByResourcesID(b.resourceID).Title)
        Assert.Equal(2, c.GetResourcesByPortalID(portal).Count())
        Assert.Equal(2, c.GetResourcesByCategoryID(category).Count())
        Assert.Equal("Form", c.GetResourcesByCategoryIDAndDisplayGPI(category, True).Single().Title)
        Assert.Equal("Guide", c.GetResourcesByCategoryIDAndDisplayCYTEREL(category, True).Single().Title)
        ' displayCYTEREL reads back as "True", which CBool turns into True.
        Assert.True(CBool(c.GetResourcesByResourcesID(a.resourceID).displayCYTEREL))
        b.Title = "Form B"
        c.UpdateResources(b)
        Assert.Equal("Form B", c.GetResourcesByResourcesID(b.resourceID).Title)
        c.DeleteResourcesByResourcesID(a.resourceID)
        ' Deleting by id plus portal; with a already gone by id, the portal is left empty.
        c.DeleteResources(b.resourceID, portal)
        Assert.Empty(c.GetResourcesByPortalID(portal))
        Dim last As New Resources With {.PortalID = portal}
        c.CreateResources(last)
        Assert.Contains(c.GetResourcesAll(), Function(x) x.resourceID = last.resourceID)
        ' Deleting by object, checked by the id lookup returning Nothing.
        c.DeleteResources(last)
        Assert.Null(c.GetResourcesByResourcesID(last.resourceID))
    End Sub

    <Fact>
    Public Sub CurrentResources_EachFilterAlone()
        Dim c As New ResourcesController()
        Dim category = NewId(), word = "k" & NewId()
        Dim a As New Resources With {.categoryID = category, .Title = "About " & word, .displayCYTEREL = "True", .displayGPI = "False"}
        Dim b As New Resources With {.categoryID = category, .Description = "Mentions " & word, .displayCYTEREL = "False", .displayGPI = "True"}
        Dim other As New Resources With {.categoryID = category + 1, .Title = word, .displayCYTEREL = "True", .displayGPI = "True"}
        For Each r In {a, b, other}
            c.CreateResources(r)
        Next
        Dim ours = {a.resourceID, b.resourceID, other.resourceID}
        Dim found = Function(list As IEnumerable(Of Resources)) list.Where(Function(r) ours.Contains(r.resourceID)).Select(Function(r) r.resourceID).OrderBy(Function(i) i).ToArray()

        Assert.Equal({a.resourceID, b.resourceID}, found(c.GetCurrentResources(category, "", "", "")))
        ' A category of -1 and empty or Nothing values leave those filters off, so only the
        ' CYTEREL flag applies: a and other.
        Assert.Equal({a.resourceID, other.resourceID}, found(c.GetCurrentResources(-1, "True", Nothing, Nothing)))
        Assert.Equal({b.resourceID, other.resourceID}, found(c.GetCurrentResources(-1, "", "True", "")))
        ' The word is found in a Title for a and other and in a Description for b. ours must
        ' already be ascending to equal the sorted ids, which holds if ids grow in creation order.
        Assert.Equal(ours, found(c.GetCurrentResources(-1, "", "", word)))
        ' All four filters apply together: category, CYTEREL "False", GPI "True" and the word,
        ' leaving only b.
        Assert.Equal({b.resourceID}, found(c.GetCurrentResources(category, "False", "True", word)))
    End Sub

    <Fact>
    Public Sub ResourceCategories_ByIdParentAndPortal()
        Dim c As New ResourcesCategoriesController()
        Dim portal = NewId()
        Dim root As New ResourcesCategories With {.PortalID = portal, .categoryName = "Root"}
        c.CreateResourcesCategories(root)
        ' parentCategory holds the parent's categoryID as text.
        Dim child As New ResourcesCategories With {.PortalID = portal, .categoryName = "Child", .parentCategory = CStr(root.categoryID)}
        ' Same parent but on the next portal.
        Dim elsewhere As New ResourcesCategories With {.PortalID = portal + 1, .categoryName = "Elsewhere", .parentCategory = CStr(root.categoryID)}
        c.CreateResourcesCategories(child)
        c.CreateResourcesCategories(elsewhere)

        Assert.Equal("Root", c.GetResourcesCategoriesByCategoryID(root.categoryID).categoryName)
        Assert.Equal("Child", c.GetResourcesCategories(child.categoryID, portal).categoryName)
        ' The portal must match too: the right id on the wrong portal gives Nothing.
        Assert.Null(c.GetResourcesCategories(child.categoryID, portal + 1))
        ' The parent lookup ignores portals, so Elsewhere is listed beside Child.
        Assert.Equal({"Child", "Elsewhere"}, c.GetResourcesCategoriesByParentCategory(root.categoryID).Select(Function(x) x.categoryName).OrderBy(Function(n) n))
        ' The portal lookup lists Root and Child but not Elsewhere.
        Assert.Equal({"Child", "Root"}, c.GetResourcesCategoriesByPortalID(portal).Select(Function(x) x.categoryName).OrderBy(Function(n) n))
        child.categoryName = "Child renamed"
        c.UpdateResourcesCategories(child)
        Assert.Equal("Child renamed", c.GetResourcesCategoriesByCategoryID(child.categoryID).categoryName)
        c.DeleteResourcesCategoriesByCategoryID(elsewhere.categoryID)
        ' After both children are removed, one by id alone and one by id plus portal, the root has
        ' no children left.
        c.DeleteResourcesCategories(child.categoryID, portal)
        Assert.Empty(c.GetResourcesCategoriesByParentCategory(root.categoryID))
        Assert.Contains(c.GetResourcesCategoriesAll(), Function(x) x.categoryID = root.categoryID)
        c.DeleteResourcesCategories(root)
        Assert.Null(c.GetResourcesCategoriesByCategoryID(root.categoryID))
    End Sub
End Class
