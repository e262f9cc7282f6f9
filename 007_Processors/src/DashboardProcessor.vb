' Wraps the dashboard and user data access layers and adds the rules that sit between callers and
' the database. Both layers are built lazily on first use. They use the connection string given to
' the constructor or, when that is blank, their own parameterless constructors. Saving a dashboard
' runs validation first and reaches the data layer only when no issues come back. The user
' dashboard list is filtered and extended according to permission checks made through the user
' layer, while most other methods pass straight through to the dashboard layer.
Imports System.ServiceModel
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes
Imports SoldaZa.DAL
Imports DocuProCommon.Events
Imports DocuProCommon.POCO
Imports DocuProCommon.Criteria
Imports DocuProCommon.Core
Imports DocuProCommon.Entities

''' <summary>
''' A processor for the dashboard processes 
''' </summary>
Public Class DashboardProcessor

    ''' <summary>
    ''' Held as Lazy so constructing the processor creates no data layer; the factory lambdas read
    ''' _connectionString only when Value is first touched.
    ''' </summary>
    Private _userDal As Lazy(Of UserDal)
    Private _dashboardDal As Lazy(Of DashboardDal)
    ''' <summary>
    ''' Stays Nothing when the parameterless constructor is used, which sends both loaders down
    ''' their config-driven parameterless path.
    ''' </summary>
    Private ReadOnly _connectionString As String

    ''' <summary>
    ''' Loads dependencies using config driven connection strings.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Initilization)>
    Public Sub New()
        _InitializeDals()
    End Sub

    ''' <summary>
    ''' Loads dependencies using the specified connection strings.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Initilization)>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
        _InitializeDals()
    End Sub

#Region "Helpers"

#Region "Initiatlization"
    ''' <summary>
    ''' Loads the data access dependencies
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Initilization)>
    Private Sub _InitializeDals()
        ' Lazy(Of T) built from a factory defaults to thread-safe execution-and-publication mode,
        ' so concurrent first calls still create a single instance of each layer.
        _dashboardDal = New Lazy(Of DashboardDal)(Function() _LoadDashboardDal())
        _userDal = New Lazy(Of UserDal)(Function() _LoadUserDal())
    End Sub

    ''' <summary>
    ''' Loads the dashboard Data Access Layer
    ''' </summary>
    ''' <returns></returns>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Initilization)>
    Private Function _LoadDashboardDal() As DashboardDal

        ' Whitespace counts as blank here, so a connection string made only of spaces also falls
        ' back to the parameterless constructor.
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New DashboardDal()
        Else
            Return New DashboardDal(_connectionString)
        End If

    End Function

    ''' <summary>
    ''' Loads the user Data Access Layer
    ''' </summary>
    ''' <returns></returns>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Initilization)>
    Private Function _LoadUserDal() As UserDal

        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New UserDal()
        Else
            Return New UserDal(_connectionString)
        End If

    End Function


#End Region

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Sub DeleteDashboard(dashboardId As Long)
        _dashboardDal.Value.DeleteDashboard(dashboardId)
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Function DoesDashboardNameExist(dashboardName As String, dashboardIdToIgnore As Integer) As Boolean
        Return _dashboardDal.Value.DoesDashboardNameExist(dashboardName, dashboardIdToIgnore)
    End Function

    ''' <summary>
    ''' Returns the data layer's categories, optionally preceded by a synthetic "All" category with
    ''' Id 0 that holds each distinct widget once, sorted by name. Example: categories A with
    ''' widgets {1,2} and B with {2,3} give All {1,2,3} ordered by Name, then A and B unchanged.
    ''' </summary>
    Public Function GetWidgetCategories(criteria As DashboardCriteria) As List(Of WidgetCategory)

        Dim widgetCategories As List(Of WidgetCategory) = _dashboardDal.Value.GetWidgetCategories(criteria)
        If criteria.IncludeAllCategory Then
            'create a category of 'All'
            Dim allCategory As New WidgetCategory With {.Name = "All", .Id = 0}
            Dim allWidgets As New List(Of WidgetEntity)
            'build big list of all widgets across all categories
            For Each category As WidgetCategory In widgetCategories
                For Each widget As WidgetEntity In category.Widgets
                    ' Dedupes by Id because one widget can sit in several categories;
                    ' SingleOrDefault cannot throw here since this check keeps Ids unique in
                    ' allWidgets, though the scan makes the loop quadratic in widget count.
                    If allWidgets.SingleOrDefault(Function(item) item.Id = widget.Id) Is Nothing Then
                        allWidgets.Add(widget)
                    End If
                Next
            Next
            ' Index 0 puts All first; assigning Widgets after the insert still works because the
            ' list holds the same object reference.
            widgetCategories.Insert(0, allCategory)
            allCategory.Widgets = allWidgets.OrderBy(Function(item) item.Name).ToList()
        End If
        Return widgetCategories
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Function GetWidgetIdFromName(widgetName As String) As Integer
        Return _dashboardDal.Value.GetWidgetIdFromName(widgetName)
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Function IsWidgetNameUsed(widgetName As String, dashboardId As Long) As Boolean
        Return _dashboardDal.Value.IsWidgetNameUsed(widgetName, dashboardId)
    End Function

    ''' <summary>
    ''' An Id of 0 marks a new dashboard to add, any other Id is updated; the returned list is empty
    ''' exactly when the save was attempted.
    ''' </summary>
    Public Function SaveDashboard(ByRef currentDashboard As DashboardEntity) As List(Of ValidationItem)
        ' Validation queries the database for a name clash, so every save costs a lookup even
        ' before the write.
        Dim validationIssues As List(Of ValidationItem) = ValidateDashboard(currentDashboard)

        If Not validationIssues.Any Then
            If currentDashboard.Id = 0 Then
                _dashboardDal.Value.AddDashboard(currentDashboard)
            Else
                _dashboardDal.Value.UpdateDashboard(currentDashboard)
            End If

        End If

        Return validationIssues
    End Function

    Public Sub SaveUserDashboardWidgets(currentUserDashboardWidgets As List(Of UserDashboardWidgetEntity), dashboardId As Long, userId As Integer?)
        ' A Nothing or empty list clears the user's widgets on the dashboard. Otherwise the given rows
        ' are saved and dashboardId is not used.
        If currentUserDashboardWidgets Is Nothing OrElse currentUserDashboardWidgets.Count = 0 Then
            _dashboardDal.Value.RemoveUserDashboardWidgets(dashboardId, userId)
        Else
            _dashboardDal.Value.SaveUserDashboardWidgets(currentUserDashboardWidgets)
        End If

    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Function GetDashboardWidgets(dashboardId As Long) As List(Of UserDashboardLoader)
        Return _dashboardDal.Value.GetDashboardWidgets(dashboardId)
    End Function

    ''' <summary>
    ''' Gets the user dashboard list from the database and filters results based on currently logged in user
    ''' </summary>
    ''' <param name="userId"></param>
    ''' <returns></returns>
    Public Function GetUserDashboardList(userId As Integer) As List(Of UserDashboard)
        ' Each permission is a separate call on the user layer keyed by its permission string; the
        ' add permission is checked later, only once the list is built.
        Dim userCanViewDefaultDashboard = _userDal.Value.IsUserAuthorized(userId, "dash_view_default_dashboard")
        Dim userCanViewDashboardsSharedByOthers = _userDal.Value.IsUserAuthorized(userId, "dash_view_shared")

        ' The shared-view permission is handed to the data layer, which decides what the query
        ' returns; only the default-dashboard rule is applied in memory below.
        Dim allUserDashboards = _dashboardDal.Value.GetUserDashboardList(userId, userCanViewDashboardsSharedByOthers)

        'Apply filtering to display only the dashboards available to current user
        If Not userCanViewDefaultDashboard Then allUserDashboards.RemoveAll(Function(x) x.Name = "County Dashboard")

        'Order dashboard by name
        allUserDashboards = allUserDashboards.OrderBy(Function(x) x.Name).ToList()

        'Add "Add New..." dashboard item to the end of list
        If _userDal.Value.IsUserAuthorized(userId, "dash_add_dashboard") Then
            ' A placeholder entry with Id -1, appended after sorting so it always ends the list
            ' instead of being ordered by name.
            Dim addNewDashboard = New UserDashboard() With {
                .Id = -1,
                .Name = "Add New..."
            }
            allUserDashboards.Add(addNewDashboard)
        End If

        Return allUserDashboards
    End Function

    ''' <summary>
    ''' When any row carries a UserId, rows without one are dropped; otherwise every row is returned
    ''' unchanged. Example: rows with UserId {Nothing, Nothing, 7} leave only the row with 7, while
    ''' {Nothing, Nothing} are both kept.
    ''' </summary>
    Public Function GetUserDashboardWidgets(userId As Integer, dashboardId As Integer) As List(Of UserDashboardLoader)
        Dim userWidgetsForDashboard As List(Of UserDashboardLoader) = _dashboardDal.Value.GetUserDashboardWidgets(userId, dashboardId)


        'If user has stored a version for this dashboard, filter out widgets with no userId.
        If userWidgetsForDashboard.Where(Function(x) x.UserId.HasValue).Any() Then userWidgetsForDashboard.RemoveAll(Function(x) x.UserId Is Nothing)

        Return userWidgetsForDashboard
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Function GetDashboardById(dashboardId As Long) As DashboardEntity
        Return _dashboardDal.Value.GetDashboardById(dashboardId)
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccessLayer)>
    Public Function GetWidgetIdFromInternalKey(internalId As Integer) As Integer
        Return _dashboardDal.Value.GetWidgetIdFromInternalKey(internalId)
    End Function

    Public Function ValidateDashboard(currentDashboard As DashboardEntity) As List(Of ValidationItem)
        Dim ret As New List(Of ValidationItem)

        ' The name lookup runs before the blank-name check, so a blank name still queries the
        ' database and can produce both messages; CInt throws OverflowException for an Id beyond
        ' Integer range.
        Dim nameExists As Boolean = _dashboardDal.Value.DoesDashboardNameExist(currentDashboard.Name, CInt(currentDashboard.Id))

        If String.IsNullOrWhiteSpace(currentDashboard.Name) Then
            ' Both messages use Failed severity and 0 as the third argument, so SaveDashboard
            ' treats either one as blocking.
            ret.Add(New ValidationItem("Please enter a valid name for the new dashboard.", ErrorSeverity.Failed, 0))
        End If

        If nameExists Then
            ret.Add(New ValidationItem("A dashboard with that name already exists.  Please enter a different name.", ErrorSeverity.Failed, 0))
        End If

        Return ret
    End Function

#End Region

End Class
