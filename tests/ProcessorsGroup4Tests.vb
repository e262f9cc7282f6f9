Imports DocuProCommon.Arguments
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Entities.ApexProducts
Imports Processors
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' The first half of the processors over the DALs (products database, business registrations,
''' checkouts, dashboards, marital statuses, error log, field options), each job through its
''' processor on an in-memory store of this class's own (the products processor, which takes no
''' connection string, on the configured products store).
''' </summary>
Public Class ProcessorsGroup4Tests

    ''' <summary>
    ''' Every processor and every _Add call in this class uses this one string, so they all read and
    ''' write the same in-process store. The InstanceId keeps these rows apart from stores that
    ''' other test classes create.
    ''' </summary>
    Private Const ConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=ProcessorsGroup4Tests"

    ''' <summary>
    ''' Runs once, before the first test of the class. All tests therefore share one store, and each
    ''' test uses its own keys (document 4201, items 4301–4304, form 44/45) so that one test's rows
    ''' do not match another test's queries.
    ''' </summary>
    Shared Sub New()
        ' The products context gets no connection string. This matches the ApexProductsProcessor
        ' in the telemetry test, which is also constructed without one.
        TestStore.Create(New DocuProDataContext(ConnectionString), New ApexProductsDataContext())
    End Sub

    ''' <summary>
    ''' Inserts the given entities into this class's store. The tests read generated keys (UserId,
    ''' RoleId, Id) off the same objects after the call. That is why rows referring to those keys
    ''' are passed in a later _Add call.
    ''' </summary>
    Private Shared Sub _Add(ParamArray rows() As Object)
        TestStore.Add(ConnectionString, rows)
    End Sub

    <Fact>
    Public Sub ApexTelemetryKeepsOneServerRowAndOneWorkstationRowPerUser()
        ' The customer goes in through its own context and SaveChanges. This fills CustomerId
        ' before the processor looks the customer up by its key "PINE-G4".
        Dim customer As New ApexCustomerEntity With {.CustomerName = "Pine County", .CustomerKey = "PINE-G4", .DocuproVersion = "2019.2",
            .CustomerType = New ApexCustomerTypeEntity With {.Description = "County"}}
        Using ctx As New ApexProductsDataContext()
            ctx.ApexCustomerEntities.Add(customer)
            ctx.SaveChanges()
        End Using
        Dim processor As New ApexProductsProcessor()
        Assert.Equal("2019.2", processor.GetAssignedDocumentProVersion("PINE-G4"))
        ' The id is converted with CInt because the comparison below and the CountyID and
        ' CustomerId arguments use it as an Integer.
        Dim countyId = CInt(processor.GetCustomerIdFromCustomerKey("PINE-G4"))
        Assert.Equal(customer.CustomerId, countyId)

        ' Looping over "6.0" and then "6.1" makes the second pass hit the same server and the same
        ' user/workstation again. The assertions below expect it to update the rows from the first
        ' pass, leaving the later version in place.
        For Each version In {"6.0", "6.1"}
            processor.UpdateServerInformation(New DPServerInfoArgs With {.CountyID = countyId, .ServerName = "PINE-SQL", .ServerIP = "127.0.0.1", .DocuProServerVersion = version,
                .OperatingSystem = "Windows Server 2019", .SQLServerName = "PINE-SQL", .SQLServerVersion = "14.0", .CPU = "Xeon", .Memory = "32 GB", .FreeDiskSpace = "1 TB"})
            processor.UpdateWorkstationDetails(New UpdateWorkstationDetailsArgs With {.CustomerId = countyId, .WindowsUser = "clerk", .WorkstationName = "FRONT1",
                .OperatingSystem = "Windows 10", .Memory = "8 GB", .CPU = "i5", .IsInternetConnected = True, .DocuProVersion = version, .MaxDotNetVersion = "4.8"})
        Next
        ' The same machine under another Windows user is a row of its own.
        processor.UpdateWorkstationDetails(New UpdateWorkstationDetailsArgs With {.CustomerId = countyId, .WindowsUser = "deputy", .WorkstationName = "FRONT1",
            .OperatingSystem = "Windows 10", .Memory = "8 GB", .CPU = "i5", .IsInternetConnected = False, .DocuProVersion = "6.0", .MaxDotNetVersion = "4.8"})

        ' Single() fails if the second server update inserted a new row instead of updating the
        ' first one.
        Assert.Equal("6.1", processor.GetServerInfo(countyId).Single().DPServerVersion)
        Dim details = processor.GetWorkstationDetails(countyId)
        ' Two rows are expected, clerk then deputy. Clerk's row holds the later version 6.1 from
        ' the loop. Deputy's row holds its own 6.0, so a different user on FRONT1 is not merged
        ' with clerk.
        Assert.Equal({"clerk:6.1", "deputy:6.0"}, details.Select(Function(d) d.WindowsUser & ":" & d.DPVersion))
    End Sub

    <Fact>
    Public Sub BusinessRegistrationIsFoundByItsDocument()
        ' The registration is keyed by DocumentID 4201. Its generated BusinessRegistrationID is
        ' what the lookup must return.
        Dim registration As New BusinessRegistrationEntity With {.BusinessName = "Pine Feed & Seed", .DocumentID = 4201}
        _Add(registration)
        Dim processor As New BusinessRegistrationProcessor(ConnectionString)
        Assert.Equal(registration.BusinessRegistrationID, processor.GetBusinessRegistrationIdByDocumentId(4201))
        ' A document with no registration (4202) yields 0, not Nothing or an exception.
        Assert.Equal(0, processor.GetBusinessRegistrationIdByDocumentId(4202))
    End Sub

    <Fact>
    Public Sub CheckoutLocksAnItemForOthersUntilCheckedIn()
        Dim ann As New UserEntity With {.UserName = "ann", .FullName = "Ann Smith"}
        Dim bob As New UserEntity With {.UserName = "bob", .FullName = "Bob Jones"}
        _Add(ann, bob)
        _Add(New CheckoutEntity With {.ItemID = 4304, .ItemType = 1, .UserId = ann.UserId, .Workstation = "WS1", .ApplicationId = "app-a", .Expiration = Now.AddHours(-1), .CheckedOut = True})
        Dim processor As New CheckoutProcessor(ConnectionString)

        processor.CheckOut(4301, 1, ann.UserId, "WS1", "app-a")
        ' The holder asking with the same user, workstation and application gets False. The flag
        ' means the item is locked against the caller, not that it is checked out at all.
        Assert.False(processor.IsCheckedOut(4301, 1, ann.UserId, "WS1", "app-a").IsCheckedOut)
        Dim response = processor.IsCheckedOut(4301, 1, bob.UserId, "WS2", "app-b")
        Assert.True(response.IsCheckedOut)
        ' Another user is told the item is locked, along with the holder's FullName (not UserName)
        ' and workstation.
        Assert.Equal({"Ann Smith", "WS1"}, {response.UserName, response.Workstation})
        ' The holder is free only on its own workstation and application; another item type and an expired checkout are free.
        Assert.True(processor.IsCheckedOut(4301, 1, ann.UserId, "WS9", "app-a").IsCheckedOut)
        Assert.True(processor.IsCheckedOut(4301, 1, ann.UserId, "WS1", "app-other").IsCheckedOut)
        ' Item type is part of the lock key: 4301 as type 2 is free even though 4301 as type 1 is
        ' held.
        Assert.False(processor.IsCheckedOut(4301, 2, bob.UserId, "WS2", "app-b").IsCheckedOut)
        Assert.False(processor.IsCheckedOut(4304, 1, bob.UserId, "WS2", "app-b").IsCheckedOut)
        processor.CheckIn(4301, 1, bob.UserId, "WS2", "app-b")
        ' Bob's check-in matches no checkout of his own, so ann's lock stays.
        Assert.True(processor.IsCheckedOut(4301, 1, bob.UserId, "WS2", "app-b").IsCheckedOut)
        processor.CheckIn(4301, 1, ann.UserId, "WS1", "app-a")
        ' Only the holder's own user, workstation and application release the item.
        Assert.False(processor.IsCheckedOut(4301, 1, bob.UserId, "WS2", "app-b").IsCheckedOut)

        processor.CheckOut(4302, 1, bob.UserId, "WS2", "app-b")
        processor.CheckOut(4303, 1, bob.UserId, "WS2", "app-b")
        ' The two-argument CheckIn releases by item and type alone, without naming a user. This
        ' leaves 4303 as bob's only checkout.
        processor.CheckIn(4302, 1)
        Dim held = processor.GetCheckouts().Single(Function(c) c.UserId = bob.UserId)
        Assert.Equal(4303, held.ItemId)
        ' The checkout is deleted by the CheckoutId read back from GetCheckouts, not by item.
        processor.DeleteCheckout(held.CheckoutId)
        Assert.DoesNotContain(processor.GetCheckouts(), Function(c) c.UserId = bob.UserId)
    End Sub

    <Fact>
    Public Sub DashboardsAreValidatedListedByPermissionAndLaidOutPerUser()
        Dim dora As New UserEntity With {.UserName = "dora", .FullName = "Dora Lee", .Active = True}
        Dim eli As New UserEntity With {.UserName = "eli", .FullName = "Eli Park", .Active = True}
        Dim role As New RoleEntity With {.RoleName = "Dashboard designers"}
        _Add(dora, eli, role)
        _Add(New UserRoleEntity With {.UserId = dora.UserId, .RoleId = role.RoleId},
             New RoleKeyEntity With {.RoleId = role.RoleId, .KeyId = "dash_view_default_dashboard"},
             New RoleKeyEntity With {.RoleId = role.RoleId, .KeyId = "dash_add_dashboard"})
        Dim documents As New WidgetCatalogEntity With {.Name = "Documents"}
        Dim receipts As New WidgetCatalogEntity With {.Name = "Receipts"}
        Dim recorded As New WidgetEntity With {.Name = "Recorded today", .InternalKey = 41}
        Dim cash As New WidgetEntity With {.Name = "Cash drawer", .InternalKey = 42}
        _Add(documents, receipts, recorded, cash, New WidgetCatalogEntity With {.Name = "Workflow"})
        _Add(New WidgetCatalogWidgetEntity With {.CatalogID = CInt(documents.Id), .WidgetID = CInt(recorded.Id)},
             New WidgetCatalogWidgetEntity With {.CatalogID = CInt(receipts.Id), .WidgetID = CInt(recorded.Id)},
             New WidgetCatalogWidgetEntity With {.CatalogID = CInt(receipts.Id), .WidgetID = CInt(cash.Id)})
        Dim processor As New DashboardProcessor(ConnectionString)

        Dim categories = processor.GetWidgetCategories(New DashboardCriteria With {.IncludeAllCategory = True})
        ' IncludeAllCategory puts "All" first, followed by the catalogs in name order.
        Assert.Equal({"All", "Documents", "Receipts", "Workflow"}, categories.Select(Function(c) c.Name))
        Assert.Equal({"Cash drawer", "Recorded today"}, categories(0).Widgets.Select(Function(w) w.Name))
        Assert.Equal({"Documents", "Receipts"}, processor.GetWidgetCategories(New DashboardCriteria With {.HasWorkflow = False}).Select(Function(c) c.Name))
        ' The InternalKey 42 maps back to the generated Id of the cash widget.
        Assert.Equal(CInt(cash.Id), processor.GetWidgetIdFromInternalKey(42))

        Dim county As New DashboardEntity With {.Name = "County Dashboard", .IsShared = True, .DashboardConfig = "{}"}
        ' SaveDashboard returns a list of validation messages; an empty list means the dashboard
        ' was stored.
        Assert.Empty(processor.SaveDashboard(county))
        Dim own As New DashboardEntity With {.Name = "Abstracts", .UserId = dora.UserId, .DashboardConfig = "{}"}
        Assert.Empty(processor.SaveDashboard(own))
        ' A second dashboard named "Abstracts" is refused with exactly this message.
        Assert.Equal("A dashboard with that name already exists.  Please enter a different name.",
                     processor.SaveDashboard(New DashboardEntity With {.Name = "Abstracts", .DashboardConfig = "{}"}).Single().Message)
        ' A name of only a space yields one message.
        Assert.Single(processor.SaveDashboard(New DashboardEntity With {.Name = " ", .DashboardConfig = "{}"}))
        own.Name = "Abstracts and liens"
        ' Resaving the same entity (its Id already set) under a new name counts as an update. It
        ' is not flagged as a duplicate of itself, and GetDashboardById then sees the new name.
        Assert.Empty(processor.SaveDashboard(own))
        Assert.Equal("Abstracts and liens", processor.GetDashboardById(own.Id).Name)

        Dim doraList = processor.GetUserDashboardList(dora.UserId)
        ' Dora's list holds her own dashboard, then the shared one, then an "Add New..." entry
        ' whose Id is -1.
        Assert.Equal({"Abstracts and liens", "County Dashboard", "Add New..."}, doraList.Select(Function(d) d.Name))
        Assert.Equal(-1L, doraList.Last().Id)
        Assert.Empty(processor.GetUserDashboardList(eli.UserId))

        Dim countyId = CInt(county.Id)
        _Add(New UserDashboardWidgetEntity With {.DashboardId = county.Id, .WidgetId = recorded.Id, .DocumentName = "default", .DisplayStack = 0, .DisplayIndex = 0})
        For Each user In {dora, eli}
            ' Each user saves the cash widget with their own UserName as DocumentName, so each
            ' row's owner can be read back.
            processor.SaveUserDashboardWidgets(New List(Of UserDashboardWidgetEntity) From {
                New UserDashboardWidgetEntity With {.DashboardId = county.Id, .UserId = user.UserId, .WidgetId = cash.Id, .DocumentName = user.UserName, .DisplayStack = 0, .DisplayIndex = 0}},
                county.Id, user.UserId)
        Next
        ' Eli gets only his own row, not the default one. A user's saved widgets take the place of
        ' the default layout.
        Assert.Equal({"eli"}, processor.GetUserDashboardWidgets(eli.UserId, countyId).Select(Function(w) w.DocumentName))
        ' An empty layout clears only the saving user's widgets.
        processor.SaveUserDashboardWidgets(New List(Of UserDashboardWidgetEntity), county.Id, dora.UserId)
        ' Once dora's own widgets are cleared, she sees the default layout again.
        Assert.Equal({"default"}, processor.GetUserDashboardWidgets(dora.UserId, countyId).Select(Function(w) w.DocumentName))
        Assert.Equal({"eli"}, processor.GetUserDashboardWidgets(eli.UserId, countyId).Select(Function(w) w.DocumentName))
        ' The returned widget carries the widget's InternalKey (42 for cash) as well as the layout
        ' fields.
        Assert.Equal(42, processor.GetUserDashboardWidgets(eli.UserId, countyId).Single().InternalKey)
        ' The order of GetDashboardWidgets is not asserted, hence the OrderBy. After dora's clear
        ' it holds the default row and eli's row.
        Assert.Equal({"default", "eli"}, processor.GetDashboardWidgets(county.Id).Select(Function(w) w.DocumentName).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub MaritalStatusesAreListedWithTheirIdsAndDescriptions()
        ' This processor is built without a connection string. The six values are expected in
        ' exactly this order, starting at 0.
        Dim items = New DeathRecordsProcessor().GetMaritalStatusTypes()
        Assert.Equal({"0:Unknown", "1:Never Married", "2:Married", "3:Married, Separated", "4:Widowed", "5:Divorced"},
                     items.Select(Function(i) i.Value & ":" & i.DisplayText))
    End Sub

    <Fact>
    Public Sub ErrorLogRowIsAddedAndMarkedEmailed()
        Dim logged As New ErrorLogEntity With {.UserName = "ann", .StackTrace = "at Intake.Save()", .DateStamp = Now, .Workstation = "WS1",
            .ExceptionType = "System.InvalidOperationException", .ExceptionMessage = "No book type"}
        Dim processor As New ErrorLogProcessor(ConnectionString)
        ' AddErrorLog fills ErrorLogId on the entity it is given, which is what the next line
        ' checks.
        processor.AddErrorLog(logged)
        Assert.NotEqual(0L, logged.ErrorLogId)
        ' LogEmail takes an Integer, so the Long id is narrowed with CInt.
        processor.LogEmail(CInt(logged.ErrorLogId))
        ' A separate context reads the EmailSent flag, so the check sees what reached the store
        ' rather than the entity held here.
        Using ctx As New DocuProDataContext(ConnectionString)
            Assert.True(ctx.ErrorLogEntities.Single(Function(e) e.ErrorLogId = logged.ErrorLogId).EmailSent)
        End Using
    End Sub

    <Fact>
    Public Sub FieldOptionsOfAFormAreListedInOrderAndTheirTabStopsSaved()
        _Add(New FieldOptionEntity With {.FieldID = 4401, .FormID = 44, .FieldName = "Grantor", .TabStop = True, .SortOrder = 2},
             New FieldOptionEntity With {.FieldID = 4402, .FormID = 44, .FieldName = "Book", .TabStop = True, .SortOrder = 1},
             New FieldOptionEntity With {.FieldID = 4501, .FormID = 45, .FieldName = "Page", .TabStop = True, .SortOrder = 1})
        Dim processor As New FieldOptionProcessor(ConnectionString)
        Dim options = processor.GetFieldOptions(44)
        Assert.Equal({"Book", "Grantor"}, options.Select(Function(o) o.FieldName))
        ' Only the tab stop is saved.
        options(0).TabStop = False
        options(0).FieldName = "Renamed"
        processor.SaveFieldOptions(options)
        ' TabStop is read through .Value, so it is a nullable Boolean.
        Assert.Equal({"Book False", "Grantor True"}, processor.GetFieldOptions(44).Select(Function(o) o.FieldName & " " & o.TabStop.Value))
        Assert.True(processor.GetFieldOptions(45).Single().TabStop.Value)
    End Sub

End Class
