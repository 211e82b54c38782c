''' <summary>
''' Declares the contract of the main service object, the only implementation of which shown here is
''' ServiceMain. It groups object copying, menu and lookup queries, connection logging, per-user
''' resources, an application version check, the update repository URL, rating and KPI lists
''' filtered by owner and depot, ad hoc queries with sorting, login, user lookup and password
''' change. The update form uses only GetCurrentRepositoyUrl, to find where the update manifest
''' lives.
''' </summary>
Public Interface IServiceMain

    Function CopyObject(src As Object, dst As Object) As Object

    Function TmtMenuItemsGetList() As List(Of TMT_MENU_ITEMS)

    Function QueryHashTables() As Hashtable

    Function TrpConnectionLogsCreate(ByRef o As TRP_CONNECTION_LOGS, ByVal UName As String) As TRP_CONNECTION_LOGS

    Function TscResourcesByUserList(ByVal UName As String) As List(Of String)

    Function TrpVersionControlEnableVersion(AppVersion As String, Type As String) As Boolean

    Function GetCurrentRepositoyUrl() As String

    Function GetListUsersRating(OwnerId As Long, DepotId As Long) As List(Of VSC_USERS_RATING_VO1)

    Function GetListTasksRating(OwnerId As Long, DepotId As Long) As List(Of VMT_TASKS_RATING_VO1)

    Function GetListKpiDepots(OwnerId As Long, DepotId As Long) As List(Of VMT_KPI_DEPOTS_VO1)

    Function GetQueryResultSet(Query As String, owner_id As Long, depot_id As Long, SortExpression As String) As DataTable

    Function Login(p_USERNAME As String, p_PASSWORD As String, p_OWNER_ID As Decimal?, p_DEPOT_ID As Decimal?, p_TERMINAL As String, p_APPTYPE As String, p_APPVERSION As String) As Boolean

    Function GetUser(User As String) As TSC_USERS

    Function SP_SET_USER_PASSWORD(p_USR_ID As Integer, p_OLD_PASS As String, p_NEW_PASS As String, p_USERNAME As String) As Boolean

End Interface
