' Reads and writes dashboards, the widget catalog and the widget rows placed on each dashboard.
' Each method opens its own DocuProDataContext and disposes it before returning, so the only
' shared state is the connection string set by a constructor. Because of this, entities returned
' by one call are no longer tracked by the next. That is why UpdateDashboard has to attach its
' argument again and mark it Modified. Saving a layout takes two commits: SaveUserDashboardWidgets
' calls RemoveUserDashboardWidgets, which deletes and saves in its own context, and then it
' inserts the new rows and saves again.
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports SoldaZa.Data

Namespace DAL

    Public Class DashboardDal

        ''' <summary>
        ''' Fixed at construction; every method builds a new context from this value.
        ''' </summary>
        Private ReadOnly _connectionString As String

        ''' <summary>
        ''' Parameterless constructor takes the connection from application settings.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Default)>
        Public Sub New()
            ' uses built-in connection string
            _connectionString = My.Settings.PrimaryConnectionString
        End Sub

        ''' <summary>
        ''' Lets callers point the class at a different database by passing a connection string
        ''' directly.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Default)>
        Public Sub New(connectionString As String)
            _connectionString = connectionString
        End Sub

        ''' <summary>
        ''' Add a New Dashboard based on a Dashboard Entity
        ''' </summary>
        ''' <param name="currentDashboard">Dashboard Entity</param>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UnderDevelopment)>
        Public Function AddDashboard(currentDashboard As DashboardEntity) As Long
            ' Id is read after SaveChanges, so when the database generates the key, the returned
            ' value is the new row's key.
            Using context = New DocuProDataContext(_connectionString)
                context.DashboardEntities.Add(currentDashboard)
                context.SaveChanges()
                Return currentDashboard.Id
            End Using
        End Function

        ''' <summary>
        ''' Delete a Dashboard based on the identifier
        ''' </summary>
        ''' <param name="dashboardId">Dashboard ID</param>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseDelete)>
        Public Sub DeleteDashboard(dashboardId As Long)
            Using context = New DocuProDataContext(_connectionString)
                ' SingleOrDefault gives Nothing when no row matches, so deleting an unknown id
                ' does nothing. It throws if more than one row shares the id.
                Dim currentDeleteDashboard = (From dashboardEntity In context.DashboardEntities Where dashboardEntity.Id = dashboardId Select dashboardEntity).SingleOrDefault()
                If currentDeleteDashboard IsNot Nothing Then
                    context.DashboardEntities.Remove(currentDeleteDashboard)
                    context.SaveChanges()
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Gets all Widget Categories and attaches its child Widgets based on Catalog
        ''' </summary>
        ''' <returns>Widget Category list</returns>
        Public Function GetWidgetCategories(criteria As DashboardCriteria) As List(Of WidgetCategory)
            Dim widgetCatalogList As List(Of WidgetCategory)
            Using context = New DocuProDataContext(_connectionString)

                ' The query is still deferred here, so the Where filters below become part of the
                ' same database query before it runs.
                Dim widgetCategories = (From widgetCategoryEntity In context.WidgetCatalogEntities Order By widgetCategoryEntity.Name Select New WidgetCategory With {.Id = widgetCategoryEntity.Id, .Name = widgetCategoryEntity.Name})

                ' HasWorkflow is nullable. Nothing means no filtering, and only an explicit False
                ' hides the category whose name is exactly "Workflow".
                If criteria.HasWorkflow IsNot Nothing AndAlso criteria.HasWorkflow = False Then
                    widgetCategories = widgetCategories.Where(Function(item) item.Name <> "Workflow")
                End If

                ' Same rule as above for the category named exactly "eRecording".
                If criteria.HasErecording IsNot Nothing AndAlso criteria.HasErecording = False Then
                    widgetCategories = widgetCategories.Where(Function(item) item.Name <> "eRecording")
                End If

                ' ToList runs the category query now, so the loop below can assign Widgets to
                ' objects already in memory.
                Dim groupedWidgets = widgetCategories.ToList()


                For Each widgetCategory In groupedWidgets
                    ' Copies the loop variable into a local so the query below captures this
                    ' iteration's category.
                    Dim tempWidgetCategory = widgetCategory
                    ' Joins widgets to the catalog link rows and keeps those linked to this
                    ' category, ordered by widget name. This runs one query per category, so three
                    ' categories cost 1 + 3 = 4 round trips.
                    Dim widgets = From widgetEntity In context.WidgetEntities Join widgetCatalogWidget In context.WidgetCatalogWidgetEntities On widgetEntity.Id Equals widgetCatalogWidget.WidgetID Order By widgetEntity.Name Where widgetCatalogWidget.CatalogID = tempWidgetCategory.Id Select widgetEntity
                    widgetCategory.Widgets = widgets.ToList()
                Next
                ' Each category's Widgets was filled by ToList, so the list stays usable after the
                ' context is disposed.
                widgetCatalogList = groupedWidgets
            End Using

            Return widgetCatalogList
        End Function

        Public Function DoesDashboardNameExist(dashboardName As String, dashboardIdToIgnore As Integer) As Boolean
            Using Context As New DocuProDataContext(_connectionString)
                ' True when a different dashboard already uses the name. Excluding
                ' dashboardIdToIgnore lets dashboard 5 keep its own name without it counting as a
                ' clash. The comparison runs in the database, so case handling follows its
                ' collation.
                Return (From dashboards In Context.DashboardEntities Where dashboards.Name = dashboardName And dashboards.Id <> dashboardIdToIgnore).Any()
            End Using
        End Function

        ''' <summary>
        '''  Update a Dashboard based on a Dashboard Entity (with PK)
        ''' </summary>
        ''' <param name="currentDashboard">Dashboard Entity, must have PK</param>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseUpdate)>
        Public Function UpdateDashboard(ByRef currentDashboard As DashboardEntity) As Long
            Using Context As New DocuProDataContext(_connectionString)
                ' Attaching and setting Modified marks every mapped property as changed, so
                ' SaveChanges writes the whole row. The entity must carry the key of an existing
                ' row, and any property left at its default overwrites the stored value.
                Context.DashboardEntities.Attach(currentDashboard)
                Context.Entry(currentDashboard).State = Entity.EntityState.Modified
                Context.SaveChanges()
                Return currentDashboard.Id
            End Using
        End Function

        Public Function GetUserDashboardList(userId As Integer, canViewUserSharedDashboards As Boolean) As List(Of UserDashboard)
            Using Context As New DocuProDataContext(_connectionString)
                ' A dashboard is a candidate if the user owns it, if it has no owner, or if it is
                ' shared by anyone.
                Dim userDashboards = (From dashboardEntity As DashboardEntity In Context.DashboardEntities Where dashboardEntity.UserId = userId Or dashboardEntity.UserId Is Nothing Or dashboardEntity.IsShared = True Order By dashboardEntity.Name Select dashboardEntity.Id, dashboardEntity.Name, dashboardEntity.IsShared, DashboardUserId = dashboardEntity.UserId)

                ' Without the permission, shared dashboards survive only if they have no owner or
                ' belong to this user. For user 7, a shared dashboard owned by user 9 is dropped,
                ' while a shared one with no UserId is kept. Unshared rows pass, since the first
                ' query already limited them to own or ownerless.
                If Not canViewUserSharedDashboards Then
                    userDashboards = userDashboards.Where(Function(result) Not result.IsShared OrElse (result.IsShared AndAlso Not result.DashboardUserId.HasValue) OrElse (result.IsShared AndAlso result.DashboardUserId.HasValue AndAlso result.DashboardUserId.Value = userId))
                End If

                ' IsShared is not carried into the result. A UserId of Nothing marks a dashboard
                ' that belongs to no one user.
                Dim finalList = (From result In userDashboards Select New UserDashboard With {.Id = result.Id, .Name = result.Name, .UserId = result.DashboardUserId}).ToList()
                Return finalList
            End Using
        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PerformanceSensitive)>
        Public Function GetUserDashboardWidgets(userId As Integer, dashboardId As Integer) As List(Of UserDashboardLoader)
            Using Context As New DocuProDataContext(_connectionString)
                ' Returns this user's rows plus rows with no user for the dashboard. They are
                ' ordered by stack and then index, so the widgets in each stack come out in
                ' display order. The inner join drops any row whose WidgetId has no matching
                ' widget.
                Dim dashboardWidgets = (From userDashboards In Context.UserDashboardWidgetEntities Join widgets In Context.WidgetEntities On userDashboards.WidgetId Equals widgets.Id Where userDashboards.DashboardId = dashboardId And (userDashboards.UserId = userId Or userDashboards.UserId Is Nothing) Order By userDashboards.DisplayStack, userDashboards.DisplayIndex Select New UserDashboardLoader With
                                        {
                                            .Id = userDashboards.Id,
                                            .DashboardId = userDashboards.DashboardId,
                                            .DisplayIndex = userDashboards.DisplayIndex,
                                            .DisplayStack = userDashboards.DisplayStack,
                                            .DocumentName = userDashboards.DocumentName,
                                            .UserId = userDashboards.UserId,
                                            .WidgetId = userDashboards.WidgetId,
                                            .InternalKey = widgets.InternalKey
                                        }).ToList()
                Return dashboardWidgets
            End Using
        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UnderDevelopment)>
        Public Sub SaveUserDashboardWidgets(currentUserDashboardWidgets As List(Of UserDashboardWidgetEntity))
            ' This deletes the first row's user's widget rows of the dashboard and commits in its
            ' own context before the inserts below. An empty list throws from First() before
            ' anything is deleted. All rows are assumed to share the first row's DashboardId and
            ' UserId.
            RemoveUserDashboardWidgets(currentUserDashboardWidgets.First().DashboardId, currentUserDashboardWidgets.First().UserId)
            ' A second context handles the inserts, and all of them are saved in one SaveChanges.
            ' If this save fails, the deletes done above are already committed.
            Using Context As New DocuProDataContext(_connectionString)
                For Each currentUserDashboardWidget In currentUserDashboardWidgets
                    Context.UserDashboardWidgetEntities.Add(currentUserDashboardWidget)
                Next

                Context.SaveChanges()
            End Using
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseDelete)>
        Public Sub RemoveUserDashboardWidgets(dashboardId As Long, userId As Integer?)
            Using Context As New DocuProDataContext(_connectionString)
                ' Deletes only the rows of this dashboard for the given user, leaving other users'
                ' rows in place.
                Dim currentUserDashboardWidgets = (From userDashboardWidgets In Context.UserDashboardWidgetEntities Where userDashboardWidgets.DashboardId = dashboardId And userDashboardWidgets.UserId = userId).ToList()
                Context.UserDashboardWidgetEntities.RemoveRange(currentUserDashboardWidgets)
                Context.SaveChanges()
            End Using
        End Sub

        ''' <summary>
        ''' Gets a boolean to determine whether the Document Name exists
        ''' </summary>
        ''' <param name="widgetName">Document Name to check for</param>
        ''' <returns>Boolean to determine whether document name exist</returns>
        Public Function IsWidgetNameUsed(widgetName As String, dashboardId As Long) As Boolean
            Using context = New DocuProDataContext(_connectionString)
                ' The name check covers every row of this one dashboard, whatever its user, and
                ' ignores other dashboards.
                Return (From udwe In context.UserDashboardWidgetEntities
                        Where udwe.DashboardId = dashboardId And udwe.DocumentName = widgetName).Any()
            End Using
        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseDelete)>
        Public Sub RemoveDashboardWidgets(dashboardId As Long)
            Using Context As New DocuProDataContext(_connectionString)
                ' Unlike RemoveUserDashboardWidgets, this removes the rows of every user of the
                ' dashboard.
                Dim currentUserDashboardWidgets = (From userDashboardWidgets In Context.UserDashboardWidgetEntities Where userDashboardWidgets.DashboardId = dashboardId).ToList()
                Context.UserDashboardWidgetEntities.RemoveRange(currentUserDashboardWidgets)
                Context.SaveChanges()
            End Using
        End Sub

        Public Function GetDashboardWidgets(dashboardId As Long) As List(Of UserDashboardLoader)
            ' This empty list is replaced by the query result inside the Using block.
            Dim dashboardWidgets As New List(Of UserDashboardLoader)

            Using Context As New DocuProDataContext(_connectionString)
                ' Same projection and order as GetUserDashboardWidgets, but without the user
                ' filter, so every user's rows for the dashboard come back.
                dashboardWidgets = (From userDashboards In Context.UserDashboardWidgetEntities Join widgets In Context.WidgetEntities On userDashboards.WidgetId Equals widgets.Id Where userDashboards.DashboardId = dashboardId Order By userDashboards.DisplayStack, userDashboards.DisplayIndex Select New UserDashboardLoader With
                                        {
                                            .Id = userDashboards.Id,
                                            .DashboardId = userDashboards.DashboardId,
                                            .DisplayIndex = userDashboards.DisplayIndex,
                                            .DisplayStack = userDashboards.DisplayStack,
                                            .DocumentName = userDashboards.DocumentName,
                                            .UserId = userDashboards.UserId,
                                            .WidgetId = userDashboards.WidgetId,
                                            .InternalKey = widgets.InternalKey
                                        }).ToList()
            End Using

            Return dashboardWidgets
        End Function

        Public Function GetCatalogIDFromName(catalogName As String) As Integer
            Using Context As New DocuProDataContext(_connectionString)
                ' When no catalog has this name, SingleOrDefault yields the numeric default, so
                ' the method returns 0. It throws when two catalogs share the name.
                Dim catalogID = (From wce In Context.WidgetCatalogEntities Where wce.Name = catalogName Select wce.Id).SingleOrDefault
                ' CInt throws an overflow if the stored key is outside the Integer range.
                Return CInt(catalogID)
            End Using
        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PerformanceSensitive)>
        Public Function GetDashboardById(dashboardId As Long) As DashboardEntity
            Using Context As New DocuProDataContext(_connectionString)
                ' Returns Nothing when the id is unknown. The entity is detached once the context
                ' is disposed, so UpdateDashboard can attach it again.
                Dim dashboardEntity = (From dashboards In Context.DashboardEntities Where dashboards.Id = dashboardId).FirstOrDefault()
                Return dashboardEntity
            End Using
        End Function

        Public Function GetWidgetIdFromInternalKey(internalId As Integer) As Integer
            Using Context As New DocuProDataContext(_connectionString)
                ' The InternalKey column is converted to Integer inside the query before
                ' comparing. The method returns 0 when nothing matches and throws on more than one
                ' match.
                Dim widgetID = (From we In Context.WidgetEntities Where CInt(we.InternalKey) = internalId Select we.Id).SingleOrDefault()
                Return CInt(widgetID)
            End Using
        End Function

        Public Function GetWidgetIdFromName(widgetName As String) As Integer
            Using Context As New DocuProDataContext(_connectionString)
                ' Matches the widget name exactly, as the database compares it. Returns 0 when
                ' nothing matches and throws when the name is duplicated.
                Dim widgetId = (From we In Context.WidgetEntities Where we.Name = widgetName Select we.Id).SingleOrDefault()
                Return CInt(widgetId)
            End Using
        End Function
    End Class

End Namespace
