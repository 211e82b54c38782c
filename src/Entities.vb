' The tables of ContextMain, with the columns that the program uses.
Public Class TMT_CITIES
    ''' <summary>
    ''' ContextMain makes this the key with no database-generated value, so the program must assign
    ''' it before saving.
    ''' </summary>
    Public Property CIT_ID As Long
    Public Property CIT_NAME As String
    Public Property CIT_STATE As String
    Public Property CIT_DELETED As String
End Class

Public Class TMT_PLANTS
    Public Property PLT_ID As Long
    ''' <summary>
    ''' Not a key: the pattern "???_ID" in ContextMain matches only six-character names such as
    ''' PLT_ID, not PLT_CITY_ID.
    ''' </summary>
    Public Property PLT_CITY_ID As Long
    Public Property PLT_NAME As String
    Public Property PLT_STATE As String
    Public Property PLT_DELETED As String
End Class

Public Class TMT_OWNERS
    Public Property OWN_ID As Long
    Public Property OWN_NAME As String
    Public Property OWN_STATE As String
    Public Property OWN_DELETED As String
    Public Property OWN_DEPOT_ID As Long
End Class

Public Class TMT_TERMINALS
    Public Property TER_ID As Long
    Public Property TER_UID As String
    Public Property TER_DELETED As String
End Class

Public Class TMT_MENU_ITEMS
    Public Property MNU_ID As Long
    ''' <summary>
    ''' A text flag. ServiceMain returns only menu items whose value is "N".
    ''' </summary>
    Public Property MNU_DELETED As String
End Class

Public Class TMT_QUERIES
    Public Property QRY_ID As Long
    ''' <summary>
    ''' Used as the Hashtable key in QueryHashTables, so of two rows with the same name only the
    ''' later one's SQL is kept.
    ''' </summary>
    Public Property QRY_NAME As String
    Public Property QRY_SQL As String
End Class

Public Class TSC_USERS
    Public Property USR_ID As Long
    Public Property USR_NAME As String
End Class

Public Class TSC_USERS_RESOURCES
    Public Property URS_ID As Long
    ''' <summary>
    ''' Joined to TSC_USERS.USR_ID to list a user's resource codes.
    ''' </summary>
    Public Property URS_USR_ID As Long
    Public Property URS_RES_CODE As String
End Class

Public Class TRP_CONNECTION_LOGS
    Public Property LOG_ID As Long
    Public Property LOG_CREATED_BY As String
    Public Property LOG_CREATED_ON As Date
    ''' <summary>
    ''' After a create through the service, the tests expect it to equal LOG_CREATED_ON.
    ''' </summary>
    Public Property LOG_DATE As Date
    Public Property LOG_VERSION As Long
    Public Property LOG_DELETED As String
End Class

Public Class TRP_VERSION_CONTROL
    Public Property VER_ID As Long
    Public Property VER_APP_TYPE As String
    Public Property VER_APP_VERSION As String
    ''' <summary>
    ''' Only "S" counts as enabled in TrpVersionControlEnableVersion.
    ''' </summary>
    Public Property VER_ENABLED As String
End Class

Public Class TRP_REPOSITORIES
    Public Property REP_ID As Long
    Public Property REP_URL As String
    ''' <summary>
    ''' "S" marks the repository that GetCurrentRepositoyUrl returns.
    ''' </summary>
    Public Property REP_CURRENT As String
End Class

Public Class VSC_USERS_RATING_VO1
    Public Property URA_ID As Long
    Public Property URA_OWNER_ID As Long
    Public Property URA_DEPOT_ID As Long
End Class

Public Class VMT_TASKS_RATING_VO1
    Public Property TRA_ID As Long
    Public Property TRA_OWNER_ID As Long
    Public Property TRA_DEPOT_ID As Long
End Class

Public Class VMT_KPI_DEPOTS_VO1
    Public Property KPI_ID As Long
    Public Property KPI_OWNER_ID As Long
    Public Property KPI_DEPOT_ID As Long
End Class
