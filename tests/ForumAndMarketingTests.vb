''' <summary>
''' Tests forum groups, forums, threads, read markers and notifications, then marketing templates,
''' types, versions and headers, each through its own controller against the database. Each test
''' creates rows, reads them back through the lookups, updates them and deletes them, asserting
''' after each step. Several records point at others: a forum takes its group's GroupID, a reply
''' takes its parent's ThreadID, versions take a type's TypeID, and a header takes a member's
''' memberID. These tests therefore rely on every create call writing the new key back into the
''' object. Fresh NewId values keep each test's filters away from rows left by other tests.
''' </summary>
Public Class ForumAndMarketingTests

    <Fact>
    Public Sub GroupsAndForums_Crud()
        Dim groups As New ForumGroupsController()
        Dim g As New ForumGroups With {.PortalID = NewId(), .GroupName = "General"}
        groups.CreateForumGroups(g)
        g.GroupDescription = "Talk"
        groups.UpdateForumGroups(g)
        Assert.Equal("Talk", groups.GetForumGroups(g.GroupID).GroupDescription)
        Assert.Contains(groups.GetForumGroupss(), Function(x) x.GroupID = g.GroupID)

        Dim forums As New ForumForumsController()
        Dim a As New ForumForums With {.GroupID = g.GroupID, .ForumName = "Tips"}
        Dim b As New ForumForums With {.GroupID = g.GroupID, .ForumName = "News"}
        forums.CreateForumForums(a)
        forums.CreateForumForums(b)
        a.ForumName = "Tips and tricks"
        forums.UpdateForumForums(a)
        Assert.Equal("Tips and tricks", forums.GetForumForums(a.ForumID).ForumName)
        Assert.Equal(2, forums.GetForumForumsByGroupID(g.GroupID).Count())
        forums.DeleteForumForums(b)
        Assert.Null(forums.GetForumForums(b.ForumID))
        Assert.Contains(forums.GetForumForumss(), Function(x) x.ForumID = a.ForumID)

        ' The group is deleted by id, while forum b above was deleted by passing the object, so
        ' both delete styles are covered.
        groups.DeleteForumGroupsByGroupID(g.GroupID)
        Assert.Null(groups.GetForumGroups(g.GroupID))
    End Sub

    <Fact>
    Public Sub Threads_CrudByForumParentAndFind()
        Dim c As New ForumThreadsController()
        ' The search word is made unique with NewId, so the Find lookup can only match this test's
        ' two threads.
        Dim forum = NewId(), word = "w" & NewId()
        Dim parent As New ForumThreads With {.ForumID = forum, .ThreadSubject = "About " & word, .ThreadBody = "Question"}
        c.CreateForumThreads(parent)
        Dim reply As New ForumThreads With {.ForumID = forum, .ParentThread = parent.ThreadID, .ThreadSubject = "Re", .ThreadBody = "See " & word}
        c.CreateForumThreads(reply)

        Assert.Equal(2, c.GetForumThreadsByForumID(forum).Count())
        Assert.Equal(reply.ThreadID, c.GetForumThreadsByParentThread(parent.ThreadID).Single().ThreadID)
        ' Find is expected to match the word in the parent's subject and in the reply's body,
        ' giving both threads.
        Assert.Equal(2, c.GetForumThreadsFind(word).Count())
        reply.Views = 3
        c.UpdateForumThreads(reply)
        Assert.Equal(3, c.GetForumThreads(reply.ThreadID).Views)
        c.DeleteForumThreadsByThreadID(reply.ThreadID)
        Assert.Null(c.GetForumThreads(reply.ThreadID))
        Assert.Contains(c.GetForumThreadss(), Function(x) x.ThreadID = parent.ThreadID)
        c.DeleteForumThreads(parent)
        Assert.Empty(c.GetForumThreadsByForumID(forum))
    End Sub

    <Fact>
    Public Sub SearchThreads_BySubjectOrBody()
        Dim c As New ForumThreadsController()
        Dim word = "s" & NewId()
        Dim bySubject As New ForumThreads With {.ThreadSubject = "Pets " & word, .ThreadBody = "cats"}
        Dim byBody As New ForumThreads With {.ThreadSubject = "Dogs", .ThreadBody = "about " & word & " here"}
        c.CreateForumThreads(bySubject)
        c.CreateForumThreads(byBody)

        ' An empty string or Nothing in one argument is expected to contribute no matches. Each
        ' single-field call therefore finds only the thread holding the word in the other field,
        ' and passing the word for both finds the two threads.
        Assert.Equal(bySubject.ThreadID, c.GetForumThreadsSearchThreads(word, "").Single().ThreadID)
        Assert.Equal(byBody.ThreadID, c.GetForumThreadsSearchThreads(Nothing, word).Single().ThreadID)
        Assert.Equal(2, c.GetForumThreadsSearchThreads(word, word).Count())
    End Sub

    <Fact>
    Public Sub UnreadThreads_ReadMarkersAndNewerPosts()
        Dim threads As New ForumThreadsController()
        Dim reads As New ForumReadController()
        Dim forum = NewId(), user = NewId()
        ' Both threads are top-level with ParentThread 0 and share one posted time, so they differ
        ' only in whether a read marker covers them.
        Dim t As New ForumThreads With {.ForumID = forum, .ParentThread = 0, .LastPostedDate = #2024-05-01 10:00:00#}
        threads.CreateForumThreads(t)
        Dim other As New ForumThreads With {.ForumID = forum, .ParentThread = 0, .LastPostedDate = #2024-05-01 10:00:00#}
        threads.CreateForumThreads(other)
        ' Wrapped in a lambda so each assertion below reruns the query and sees the markers and
        ' posts written since the last one.
        Dim unread = Function() threads.GetForumThreadsGetUnReadThreads(forum, 0, user).Select(Function(x) x.ThreadID).ToList()

        Assert.Equal(2, unread().Count)
        Dim marker As New ForumRead With {.userID = user, .forumID = forum, .threadID = t.ThreadID, .lastViewed = #2024-05-01 11:00:00#}
        reads.CreateForumRead(marker)
        ' The marker's lastViewed of 11:00 is after t's 10:00 post, so t counts as read and only
        ' the other thread stays unread.
        Assert.Equal({other.ThreadID}, unread())
        ' Another user's marker does not count.
        reads.CreateForumRead(New ForumRead With {.userID = user + 1, .forumID = forum, .threadID = other.ThreadID, .lastViewed = #2024-06-01#})
        Assert.Equal({other.ThreadID}, unread())
        t.LastPostedDate = #2024-05-02#
        threads.UpdateForumThreads(t)
        ' t's last post moves to 2 May, later than the marker's 11:00 on 1 May, so t is unread
        ' again and both threads show.
        Assert.Equal(2, unread().Count)

        Assert.Equal(marker.ID, reads.GetForumReadByUserIDForumIDThreadID(user, forum, t.ThreadID).ID)
        marker.lastViewed = #2024-05-03#
        reads.UpdateForumRead(marker)
        ' The marker now reads 3 May, later than t's 2 May post, so t counts as read once more.
        Assert.Equal({other.ThreadID}, unread())
        ' Only this user's one marker matches. The other user's marker on the same forum is left
        ' out by the userID filter.
        Assert.Single(reads.GetForumReadByUserIDForumID(user, forum))
        Assert.Contains(reads.GetForumReads(), Function(x) x.ID = marker.ID)
        reads.DeleteForumReadByID(marker.ID)
        Assert.Null(reads.GetForumRead(marker.ID))
    End Sub

    <Fact>
    Public Sub Notifications_Crud()
        Dim c As New ForumNotificationController()
        Dim thread = NewId()
        Dim a As New ForumNotification With {.ThreadID = thread, .UserID = 1}
        Dim b As New ForumNotification With {.ThreadID = thread, .UserID = 2}
        c.CreateForumNotification(a)
        c.CreateForumNotification(b)
        ' Both notifications share the thread, so the thread-and-user lookup must also filter on
        ' UserID to return b alone.
        Assert.Equal(b.NotificationID, c.GetForumNotificationByThreadIDUserID(thread, 2).NotificationID)
        Assert.Equal(2, c.GetForumNotificationsByThreadID(thread).Count())
        a.CreatedDate = #2024-01-01#
        c.UpdateForumNotification(a)
        Assert.Equal(#2024-01-01#, c.GetForumNotification(a.NotificationID).CreatedDate)
        c.DeleteForumNotificationByNotificationID(a.NotificationID)
        c.DeleteForumNotification(b)
        Assert.Empty(c.GetForumNotificationsByThreadID(thread))
        Assert.DoesNotContain(c.GetForumNotifications(), Function(x) x.ThreadID = thread)
    End Sub

    <Fact>
    Public Sub EmailTemplates_Crud()
        Dim c As New MarketingController()
        ' Only two fields are set, so every other template field stays at its default when the row
        ' is created.
        Dim a As New Marketing With {.NPIfirstEmailSubject = "Welcome", .CYTERELEmail = "hq@example.com"}
        c.CreateMarketing(a)
        a.GPIfirstEmail = "Hello"
        c.UpdateMarketing(a)
        Assert.Equal("Hello", c.GetMarketingByMarketingID(a.marketingID).GPIfirstEmail)
        Assert.Contains(c.GetMarketingAll(), Function(x) x.marketingID = a.marketingID)
        c.DeleteMarketingByMarketingID(a.marketingID)
        Assert.Null(c.GetMarketingByMarketingID(a.marketingID))
        ' A template with every field at its default is created and then deleted by passing the
        ' object, not its id.
        Dim b As New Marketing()
        c.CreateMarketing(b)
        c.DeleteMarketing(b)
        Assert.DoesNotContain(c.GetMarketing(), Function(x) x.marketingID = b.marketingID)
    End Sub

    <Fact>
    Public Sub TypesAndVersions_ActiveFlagsAndTypeName()
        Dim types As New MarketingTypeController()
        Dim type As New MarketingType With {.Name = "Postcard", .Active = True}
        Dim old As New MarketingType With {.Name = "Fax"}
        types.CreateMarketingType(type)
        types.CreateMarketingType(old)
        ' type is Active and old keeps the default False, so each one appears only under its own
        ' flag value.
        Assert.Contains(types.GetMarketingTypeByActive(True), Function(x) x.TypeID = type.TypeID)
        Assert.Contains(types.GetMarketingTypeByActive(False), Function(x) x.TypeID = old.TypeID)
        old.Name = "Telefax"
        types.UpdateMarketingType(old)
        Assert.Equal("Telefax", types.GetMarketingTypeByTypeID(old.TypeID).Name)
        types.DeleteMarketingTypeByMarketingTypeID(old.TypeID)
        Assert.Null(types.GetMarketingTypeByTypeID(old.TypeID))
        Assert.Contains(types.GetMarketingTypeAll(), Function(x) x.TypeID = type.TypeID)

        Dim versions As New MarketingVersionController()
        Dim live As New MarketingVersion With {.TypeID = type.TypeID, .Name = "Live", .Active = True, .IsCYTEREL = True}
        Dim draft As New MarketingVersion With {.TypeID = type.TypeID, .Name = "Draft", .IsCYTEREL = True}
        Dim partner As New MarketingVersion With {.TypeID = type.TypeID, .Name = "Partner", .Active = True}
        versions.CreateMarketingVersion(live)
        versions.CreateMarketingVersion(draft)
        versions.CreateMarketingVersion(partner)
        ' The three versions cover different flag combinations: live has Active and IsCYTEREL,
        ' draft has only IsCYTEREL, and partner has only Active. Each pair of flag values
        ' therefore picks out exactly one version.
        Assert.Equal("Live", versions.GetMarketingVersionByTypeIDActiveIsCYTEREL(type.TypeID, True, True).Single().Name)
        Assert.Equal("Draft", versions.GetMarketingVersionByTypeIDActiveIsCYTEREL(type.TypeID, False, True).Single().Name)
        Assert.Equal("Partner", versions.GetMarketingVersionByTypeIDActiveIsCYTEREL(type.TypeID, True, False).Single().Name)
        Assert.Contains(versions.GetMarketingVersionByActive(False), Function(x) x.VersionID = draft.VersionID)
        ' GetAllWithTypeName is expected to join each version to its type, so that TypeName
        ' carries the type's Name. All three versions belong to Postcard.
        Assert.Equal({"Draft Postcard", "Live Postcard", "Partner Postcard"}, versions.GetAllWithTypeName(type.TypeID).Select(Function(x) x.Name & " " & x.TypeName).OrderBy(Function(n) n))
        draft.HTMLContent = "<p>hi</p>"
        versions.UpdateMarketingVersion(draft)
        Assert.Equal("<p>hi</p>", versions.GetMarketingVersionByVersionID(draft.VersionID).HTMLContent)
        versions.DeleteMarketingVersionByMarketingVersionID(draft.VersionID)
        versions.DeleteMarketingVersion(partner)
        ' After draft is deleted by id and partner by object, live is the only version left for
        ' the type.
        Assert.Equal({live.VersionID}, versions.GetAllWithTypeName(type.TypeID).Select(Function(x) x.VersionID))
        Assert.Contains(versions.GetMarketingVersionAll(), Function(x) x.VersionID = live.VersionID)
        types.DeleteMarketingType(type)
        Assert.Null(types.GetMarketingTypeByTypeID(type.TypeID))
    End Sub

    <Fact>
    Public Sub Headers_GlobalAndMembersActiveOnly()
        Dim c As New MarketingHeaderController()
        Dim member As New MembersInfo With {.displayname = "Header Owner"}
        ' Call lets a method be invoked on a new object as a statement. The created member
        ' supplies the memberID that the member headers below point at.
        Call New MembersInfoController().CreateMembersInfo(member)
        ' The test treats the two headers with MemberID 0 and IsCYTEREL set as the global ones.
        Dim globalLive As New MarketingHeader With {.MemberID = 0, .HeaderName = "Global", .Active = True, .IsCYTEREL = True}
        Dim globalOff As New MarketingHeader With {.MemberID = 0, .HeaderName = "Global off", .IsCYTEREL = True}
        Dim mine As New MarketingHeader With {.MemberID = member.memberID, .HeaderName = "Mine", .Active = True}
        Dim mineOff As New MarketingHeader With {.MemberID = member.memberID, .HeaderName = "Mine off"}
        For Each h In {globalLive, globalOff, mine, mineOff}
            c.CreateMarketingHeader(h)
        Next
        Dim ids = {globalLive.HeaderID, globalOff.HeaderID, mine.HeaderID, mineOff.HeaderID}
        ' Keeps only this test's four headers, because the lookups can also return rows from other
        ' tests, and sorts the names so the comparison is stable.
        Dim names = Function(found As IEnumerable(Of MarketingHeader)) found.Where(Function(h) ids.Contains(h.HeaderID)).Select(Function(h) h.HeaderName).OrderBy(Function(n) n).ToArray()

        ' With True, the lookup is expected to add the active global header to the member's own
        ' active one. With False it returns only the member's own. The inactive headers never
        ' appear.
        Assert.Equal({"Global", "Mine"}, names(c.GetMarketingHeaderByGlobalAndMemberID(member.memberID, True)))
        Assert.Equal({"Mine"}, names(c.GetMarketingHeaderByGlobalAndMemberID(member.memberID, False)))
        Assert.Equal({"Global", "Mine"}, names(c.GetMarketingHeaderByActive(True)))
        Dim owners = c.GetMarketingHeaderWithMemberName().Where(Function(h) ids.Contains(h.HeaderID)).ToDictionary(Function(h) h.HeaderName, Function(h) h.MemberName)
        Assert.Equal(4, owners.Count)
        Assert.Equal("Header Owner", owners("Mine off"))
        ' A global header has MemberID 0, which matches no member. Its MemberName is expected to
        ' be Nothing, yet all four rows are still returned.
        Assert.Null(owners("Global"))

        mineOff.Active = True
        c.UpdateMarketingHeader(mineOff)
        Assert.True(c.GetMarketingHeaderByHeaderID(mineOff.HeaderID).Active)
        c.DeleteMarketingHeaderByMarketingHeaderID(globalOff.HeaderID)
        c.DeleteMarketingHeader(globalLive)
        ' Both global headers are gone and mineOff is now active, so the two member headers
        ' remain.
        Assert.Equal({"Mine", "Mine off"}, names(c.GetMarketingHeaderAll()))
    End Sub
End Class
