''' <summary>
''' The database of the node chosen in the settings; LoadConnection sets ConnectionString.
''' </summary>
<DbConfigurationType(GetType(MySql.Data.Entity.MySqlEFConfiguration))>
Public Class ContextMain
    Inherits DbContext

    ''' <summary>
    ''' Shared by every ContextMain. Each new instance reads it in its constructor, so
    ''' LoadConnection must set it before the first context is made, and a later change affects only
    ''' contexts created afterwards.
    ''' </summary>
    Public Shared ConnectionString As String

    Shared Sub New()
        ' With no initializer, Entity Framework never creates, migrates or checks the schema, so
        ' every mapped table must already exist on the node.
        Database.SetInitializer(Of ContextMain)(Nothing)
        ' MySql.Data 6.9 does not know utf8mb3, MariaDB's name for its utf8: it is read as utf8.
        Dim Map As IDictionary = GetType(MySqlConnection).Assembly.GetType("MySql.Data.MySqlClient.CharSetMap") _
            .GetField("mapping", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        ' The shared constructor runs once per process, before any connection opens, so every
        ' connection sees the alias. If the private field is not found, the call fails and every
        ' later use of ContextMain throws TypeInitializationException.
        Map("utf8mb3") = Map("utf8")
    End Sub

    Public Sub New()
        ' True makes the context own the connection, so disposing the context also disposes it,
        ' including the connection that CallProcedure leaves open.
        MyBase.New(New MySqlConnection(ConnectionString), True)
    End Sub

    Public Property TMT_CITIES As DbSet(Of TMT_CITIES)
    Public Property TMT_PLANTS As DbSet(Of TMT_PLANTS)
    Public Property TMT_OWNERS As DbSet(Of TMT_OWNERS)
    Public Property TMT_TERMINALS As DbSet(Of TMT_TERMINALS)
    Public Property TMT_MENU_ITEMS As DbSet(Of TMT_MENU_ITEMS)
    Public Property TMT_QUERIES As DbSet(Of TMT_QUERIES)
    Public Property TSC_USERS As DbSet(Of TSC_USERS)
    Public Property TSC_USERS_RESOURCES As DbSet(Of TSC_USERS_RESOURCES)
    Public Property TRP_CONNECTION_LOGS As DbSet(Of TRP_CONNECTION_LOGS)
    Public Property TRP_VERSION_CONTROL As DbSet(Of TRP_VERSION_CONTROL)
    Public Property TRP_REPOSITORIES As DbSet(Of TRP_REPOSITORIES)
    Public Property VSC_USERS_RATING_VO1 As DbSet(Of VSC_USERS_RATING_VO1)
    Public Property VMT_TASKS_RATING_VO1 As DbSet(Of VMT_TASKS_RATING_VO1)
    Public Property VMT_KPI_DEPOTS_VO1 As DbSet(Of VMT_KPI_DEPOTS_VO1)

    Protected Overrides Sub OnModelCreating(modelBuilder As DbModelBuilder)
        ' Without this, Entity Framework would pluralize class names into table names. Removing it
        ' keeps each table named exactly as its DbSet type.
        modelBuilder.Conventions.Remove(Of PluralizingTableNameConvention)()
        ' Each table's key is its prefix and _ID (CIT_ID, LOG_ID ...), set by the program.
        modelBuilder.Properties().Where(Function(p) p.Name Like "???_ID").Configure(Sub(c) c.IsKey().HasDatabaseGeneratedOption(DatabaseGeneratedOption.None))
    End Sub

    Public Sub PK_SECURE_SP_LOGIN(p_USERNAME As String, p_PASSWORD As String, p_OWNER_ID As Decimal?, p_DEPOT_ID As Decimal?,
                                  p_TERMINAL As String, p_APPTYPE As String, p_APPVERSION As String,
                                  ParamArray Outputs As Data.Objects.ObjectParameter())
        ' Inputs alternate parameter name and value. An empty Outputs array only runs the
        ' procedure.
        CallProcedure("PK_SECURE_SP_LOGIN", {"p_USERNAME", p_USERNAME, "p_PASSWORD", p_PASSWORD, "p_OWNER_ID", p_OWNER_ID, "p_DEPOT_ID", p_DEPOT_ID,
                      "p_TERMINAL", p_TERMINAL, "p_APPTYPE", p_APPTYPE, "p_APPVERSION", p_APPVERSION}, Outputs)
    End Sub

    Public Sub PK_MAINTENANCE_SP_SET_USER_PASSOWRD(p_USR_ID As Integer, p_OLD_PASS As String, p_NEW_PASS As String, p_USERNAME As String,
                                                   ParamArray Outputs As Data.Objects.ObjectParameter())
        CallProcedure("PK_MAINTENANCE_SP_SET_USER_PASSOWRD", {"p_USR_ID", p_USR_ID, "p_OLD_PASS", p_OLD_PASS, "p_NEW_PASS", p_NEW_PASS, "p_USERNAME", p_USERNAME}, Outputs)
    End Sub

    ''' <summary>
    ''' Calls the procedure with the inputs (name, value pairs) and puts every output into the
    ''' ObjectParameter's Value.
    ''' </summary>
    Private Sub CallProcedure(Name As String, Inputs As Object(), Outputs As Data.Objects.ObjectParameter())
        Using cmd As New MySqlCommand(Name, Database.Connection)
            cmd.CommandType = CommandType.StoredProcedure
            ' Steps by two over the name/value pairs. An odd-length Inputs makes Inputs(i + 1)
            ' fall outside the array on the last step.
            For i = 0 To Inputs.Length - 1 Step 2
                cmd.Parameters.AddWithValue(Inputs(i), Inputs(i + 1))
            Next
            For Each o In Outputs
                ' Every output is declared VarChar, so its Value comes back as text or DBNull.
                ' o.Name must match the procedure's parameter name.
                cmd.Parameters.Add(o.Name, MySqlDbType.VarChar).Direction = ParameterDirection.Output
            Next
            ' Opened explicitly because the command does not open the connection itself. It stays
            ' open until the context is disposed.
            Database.Connection.Open()
            cmd.ExecuteNonQuery()
            For Each o In Outputs
                ' Outputs are read only after execution, by the same name used to add them.
                o.Value = cmd.Parameters(o.Name).Value
            Next
        End Using
    End Sub
End Class
