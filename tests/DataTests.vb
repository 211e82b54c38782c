''' <summary>
''' Checks the Dao classes against the node's data, each test on its own ContextMain over the
''' connection that the NodeTests constructor sets up. Assert.Equal compares the expected array with
''' the result element by element, so the Dao's sort order is part of what is tested. The expected
''' orders are case-insensitive: "bilbao" comes before "Lugo", although an ordinal sort would put it
''' after every capitalised name.
''' </summary>
Public Class DaoTests
    Inherits NodeTests

    <Fact> Sub CitiesLeaveOutDeletedAndFilterStateSortedByName()
        Using c As New ContextMain
            Dim Dao As New TmtCitiesDao(c)
            ' With no state argument all three names come back. Passing "A" on the next line drops
            ' Lugo.
            Assert.Equal({"bilbao", "Lugo", "Zaragoza"}, Dao.GetList().Select(Function(o) o.CIT_NAME))
            Assert.Equal({"bilbao", "Zaragoza"}, Dao.GetList("A").Select(Function(o) o.CIT_NAME))
            ' Bilbao has two plants, Lugo's are inactive: each active city with plants once, sorted.
            Assert.Equal({"bilbao", "Zaragoza"}, Dao.GetListOnPlants().Select(Function(o) o.CIT_NAME))
        End Using
    End Sub

    <Fact> Sub OwnersPlantsAndTerminals()
        Using c As New ContextMain
            ' Owners of depot 1, sorted by name. The next call adds state "A" and keeps one of
            ' them.
            Assert.Equal({"almacenes Sur", "Transportes Norte"}, New TmtOwnersDao(c).GetListByDepot(1).Select(Function(o) o.OWN_NAME))
            Assert.Equal({"Transportes Norte"}, New TmtOwnersDao(c).GetListByDepot(1, "A").Select(Function(o) o.OWN_NAME))
            ' "planta Bilbao" comes before "Planta Bilbao 2": a name that is a prefix of another
            ' sorts first, whatever its case.
            Assert.Equal({"planta Bilbao", "Planta Bilbao 2", "Planta Lugo", "Planta Zaragoza"}, New TmtPlantsDao(c).GetList().Select(Function(o) o.PLT_NAME))
            ' State "I" keeps only Lugo's plant, the inactive one that GetListOnPlants skips.
            Assert.Equal({"Planta Lugo"}, New TmtPlantsDao(c).GetList("I").Select(Function(o) o.PLT_NAME))
            Dim Terminals As New TmtTerminalsDao(c)
            ' Looks a terminal up by its key text. The one found has TER_ID 1.
            Assert.Equal(1, Terminals.GetByKey("TERM-01").TER_ID)
            ' A key with no matching terminal gives Nothing rather than an exception, as the
            ' unknown key on the next line does too.
            Assert.Null(Terminals.GetByKey("TERM-02"))
            Assert.Null(Terminals.GetByKey("NINGUNO"))
        End Using
    End Sub
End Class

Public Class ServiceMainTests
    Inherits NodeTests

    ReadOnly Service As IServiceMain = New ServiceMain()

    <Fact> Sub LoginAndUsers()
        Assert.True(Service.Login("admin", "admin", 1, 1, "TERM-01", "DESKTOP", "1.0.0.0"))
        Assert.Equal("Usuario o contraseña incorrectos", Assert.ThrowsAny(Of Exception)(Function() Service.Login("admin", "mala", 1, 1, "TERM-01", "DESKTOP", "1.0.0.0")).Message)
        Assert.Equal(2, Service.GetUser("operador").USR_ID)
        Assert.Throws(Of InvalidOperationException)(Function() Service.GetUser("nadie"))
    End Sub

    <Fact> Sub SetUserPassword()
        Assert.Equal("La contraseña actual no es correcta", Assert.ThrowsAny(Of Exception)(Function() Service.SP_SET_USER_PASSWORD(2, "mala", "nueva", "admin")).Message)
        Assert.True(Service.SP_SET_USER_PASSWORD(2, "operador", "nueva", "admin"))
        Assert.True(Service.Login("operador", "nueva", Nothing, Nothing, "TERM-01", "DESKTOP", "1.0.0.0"))
        Service.SP_SET_USER_PASSWORD(2, "nueva", "operador", "admin")
    End Sub

    <Fact> Sub ConnectionLogIsSavedWithSequenceAndServerDate()
        Dim Log = Service.TrpConnectionLogsCreate(New TRP_CONNECTION_LOGS, "admin")
        Using c As New ContextMain
            Dim Saved = c.TRP_CONNECTION_LOGS.Find(Log.LOG_ID)
            Assert.Equal("admin", Saved.LOG_CREATED_BY)
            Assert.Equal(Saved.LOG_CREATED_ON, Saved.LOG_DATE)
        End Using
        Assert.Equal(Log.LOG_ID + 1, Service.TrpConnectionLogsCreate(New TRP_CONNECTION_LOGS, "admin").LOG_ID)
    End Sub

    <Fact> Sub ListsLeaveOutDeletedAndOtherOwnersAndDepots()
        Assert.Equal({1L, 2L}, Service.TmtMenuItemsGetList().Select(Function(o) o.MNU_ID))
        Assert.Equal({"UPDATES"}, Service.TscResourcesByUserList("operador"))
        Assert.Equal({1L}, Service.GetListUsersRating(1, 1).Select(Function(o) o.URA_ID))
        Assert.Equal({1L}, Service.GetListTasksRating(1, 1).Select(Function(o) o.TRA_ID))
        Assert.Equal({1L, 4L}, Service.GetListKpiDepots(1, 1).Select(Function(o) o.KPI_ID))
    End Sub

    <Fact> Sub VersionControlAndRepository()
        Assert.True(Service.TrpVersionControlEnableVersion("1.0.0.0", "DESKTOP"))
        Assert.False(Service.TrpVersionControlEnableVersion("0.9.0.0", "DESKTOP"))
        Assert.Equal("http://127.0.0.1:8089/", Service.GetCurrentRepositoyUrl())
    End Sub

    <Fact> Sub StoredQueryRunsForOwnerAndDepotSorted()
        Dim Result = Service.GetQueryResultSet(Service.QueryHashTables()("KPI_DEPOTS"), 1, 1, "KPI_ID DESC")
        Assert.Equal({4L, 1L}, Result.Rows.Cast(Of DataRow).Select(Function(r) CLng(r("KPI_ID"))))
    End Sub

    <Fact> Sub CopyObjectCopiesSameNamedProperties()
        Dim Dst As New TMT_CITIES
        Assert.Same(Dst, Service.CopyObject(New TMT_CITIES With {.CIT_ID = 7, .CIT_NAME = "Soria"}, Dst))
        Assert.Equal("Soria", Dst.CIT_NAME)
    End Sub
End Class
