''' <summary>
''' The program's services; each call works on its own ContextMain on the current connection.
''' </summary>
Public Class ServiceMain
    Implements IServiceMain

    ''' <summary>
    ''' Copies each readable property of src onto the writable property of the same name on dst,
    ''' even across types, and returns dst itself. For example, CIT_ID 7 and CIT_NAME "Soria" are
    ''' copied onto a new TMT_CITIES. A value whose type does not fit the target makes SetValue
    ''' throw.
    ''' </summary>
    Public Function CopyObject(src As Object, dst As Object) As Object Implements IServiceMain.CopyObject
        For Each p In src.GetType.GetProperties
            Dim d = dst.GetType.GetProperty(p.Name)
            If p.CanRead AndAlso d IsNot Nothing AndAlso d.CanWrite Then d.SetValue(dst, p.GetValue(src))
        Next
        Return dst
    End Function

    Public Function TmtMenuItemsGetList() As List(Of TMT_MENU_ITEMS) Implements IServiceMain.TmtMenuItemsGetList
        Using Context As New ContextMain
            ' ToList runs the query before Using disposes the context. A query enumerated after
            ' that would have no open context.
            Return Context.TMT_MENU_ITEMS.Where(Function(o) o.MNU_DELETED = "N").ToList
        End Using
    End Function

    ''' <summary>
    ''' The stored queries, name to SQL text.
    ''' </summary>
    Public Function QueryHashTables() As Hashtable Implements IServiceMain.QueryHashTables
        Dim Result As New Hashtable
        Using Context As New ContextMain
            For Each q In Context.TMT_QUERIES.ToList
                ' Assigning through the indexer lets a repeated QRY_NAME overwrite the earlier
                ' SQL. A Nothing name makes Hashtable throw ArgumentNullException.
                Result(q.QRY_NAME) = q.QRY_SQL
            Next
        End Using
        Return Result
    End Function

    Public Function TrpConnectionLogsCreate(ByRef o As TRP_CONNECTION_LOGS, UName As String) As TRP_CONNECTION_LOGS Implements IServiceMain.TrpConnectionLogsCreate
        Using Context As New ContextMain
            Dim Dao As New TrpConnectionLogsDao(Context)
            Dao.Create(o, UName)
            ' Whatever Create adds to the context is written only here. o is the object passed in,
            ' so the caller sees what Create put on it.
            Context.SaveChanges()
            Return o
        End Using
    End Function

    Public Function TscResourcesByUserList(UName As String) As List(Of String) Implements IServiceMain.TscResourcesByUserList
        Using Context As New ContextMain
            ' An inner join: a user with no resource rows gives an empty list, and every user row
            ' with that name adds its codes.
            Return (From u In Context.TSC_USERS Join r In Context.TSC_USERS_RESOURCES On u.USR_ID Equals r.URS_USR_ID
                    Where u.USR_NAME = UName Select r.URS_RES_CODE).ToList
        End Using
    End Function

    Public Function TrpVersionControlEnableVersion(AppVersion As String, Type As String) As Boolean Implements IServiceMain.TrpVersionControlEnableVersion
        Using Context As New ContextMain
            Return Context.TRP_VERSION_CONTROL.Any(Function(o) o.VER_APP_VERSION = AppVersion AndAlso o.VER_APP_TYPE = Type AndAlso o.VER_ENABLED = "S")
        End Using
    End Function

    Public Function GetCurrentRepositoyUrl() As String Implements IServiceMain.GetCurrentRepositoyUrl
        Using Context As New ContextMain
            ' Nothing when no row is flagged "S". With several flagged rows, the query sets no
            ' order for which one comes first.
            Return Context.TRP_REPOSITORIES.Where(Function(o) o.REP_CURRENT = "S").Select(Function(o) o.REP_URL).FirstOrDefault
        End Using
    End Function

    Public Function GetListUsersRating(OwnerId As Long, DepotId As Long) As List(Of VSC_USERS_RATING_VO1) Implements IServiceMain.GetListUsersRating
        Using Context As New ContextMain
            ' Both owner and depot must match. The two lists below filter the same way.
            Return Context.VSC_USERS_RATING_VO1.Where(Function(o) o.URA_OWNER_ID = OwnerId AndAlso o.URA_DEPOT_ID = DepotId).ToList
        End Using
    End Function

    Public Function GetListTasksRating(OwnerId As Long, DepotId As Long) As List(Of VMT_TASKS_RATING_VO1) Implements IServiceMain.GetListTasksRating
        Using Context As New ContextMain
            Return Context.VMT_TASKS_RATING_VO1.Where(Function(o) o.TRA_OWNER_ID = OwnerId AndAlso o.TRA_DEPOT_ID = DepotId).ToList
        End Using
    End Function

    Public Function GetListKpiDepots(OwnerId As Long, DepotId As Long) As List(Of VMT_KPI_DEPOTS_VO1) Implements IServiceMain.GetListKpiDepots
        Using Context As New ContextMain
            Return Context.VMT_KPI_DEPOTS_VO1.Where(Function(o) o.KPI_OWNER_ID = OwnerId AndAlso o.KPI_DEPOT_ID = DepotId).ToList
        End Using
    End Function

    ''' <summary>
    ''' Runs a stored query with @owner_id and @depot_id, sorted by SortExpression when one is given.
    ''' </summary>
    Public Function GetQueryResultSet(Query As String, owner_id As Long, depot_id As Long, SortExpression As String) As DataTable Implements IServiceMain.GetQueryResultSet
        Dim Result As New DataTable
        ' The adapter uses the context's connection, and Fill opens and closes it itself when it
        ' is closed.
        Using Context As New ContextMain, Adapter As New MySqlDataAdapter(Query, Context.Database.Connection)
            ' The stored SQL must use these parameter names. The values are bound, not joined into
            ' the text.
            Adapter.SelectCommand.Parameters.AddWithValue("@owner_id", owner_id)
            Adapter.SelectCommand.Parameters.AddWithValue("@depot_id", depot_id)
            Adapter.Fill(Result)
        End Using
        ' Null or empty keeps the rows in the order the server sent them.
        If String.IsNullOrEmpty(SortExpression) Then Return Result
        Result.DefaultView.Sort = SortExpression
        ' Sort takes DataView syntax, and ToTable copies the rows in view order. With "KPI_ID
        ' DESC" the tests get ids 4 then 1.
        Return Result.DefaultView.ToTable
    End Function

    Public Function Login(p_USERNAME As String, p_PASSWORD As String, p_OWNER_ID As Decimal?, p_DEPOT_ID As Decimal?, p_TERMINAL As String, p_APPTYPE As String, p_APPVERSION As String) As Boolean Implements IServiceMain.Login
        Using Context As New ContextMain
            ' In the tests a wrong password comes out of here as an exception, not as False.
            Return New TmtUsersDao(Context).Login(p_USERNAME, p_PASSWORD, p_OWNER_ID, p_DEPOT_ID, p_TERMINAL, p_APPTYPE, p_APPVERSION)
        End Using
    End Function

    Public Function GetUser(User As String) As TSC_USERS Implements IServiceMain.GetUser
        Using Context As New ContextMain
            Return New TmtUsersDao(Context).GetUser(User)
        End Using
    End Function

    Public Function SP_SET_USER_PASSWORD(p_USR_ID As Integer, p_OLD_PASS As String, p_NEW_PASS As String, p_USERNAME As String) As Boolean Implements IServiceMain.SP_SET_USER_PASSWORD
        Using Context As New ContextMain
            Return New TmtUsersDao(Context).SP_SET_USER_PASSWORD(p_USR_ID, p_OLD_PASS, p_NEW_PASS, p_USERNAME)
        End Using
    End Function
End Class
