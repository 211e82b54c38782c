''' <summary>
''' Reads city rows from the ContextMain passed to the constructor, keeping only rows whose
''' CIT_DELETED flag is "N" and ordering them by name regardless of case. GetList returns all such
''' cities, while GetListOnPlants returns only cities with a matching non-deleted plant.
''' </summary>
Public Class TmtCitiesDao
    Private Context As ContextMain
    Public Sub New(Context As ContextMain)
        Me.Context = Context
    End Sub
    Public Function GetList(Optional State As String = Nothing) As List(Of TMT_CITIES)
        Try
            Dim query = From o In Context.TMT_CITIES
                        Where
                            ' A Nothing or empty State turns off the state filter, so GetList()
                            ' returns every non-deleted city.
                            o.CIT_DELETED = "N" AndAlso
                            (o.CIT_STATE = State OrElse String.IsNullOrEmpty(State))
                        Order By o.CIT_NAME.ToLower
                            Select o
            Return query.ToList
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetListOnPlants(Optional State As String = Nothing) As List(Of TMT_CITIES)
        Try
            ' A city needs a plant with the same ID, deleted flag and state, and Distinct
            ' collapses a city with several plants into one row.
            Dim query = From o In Context.TMT_CITIES
                        Join plants In Context.TMT_PLANTS On o.CIT_ID Equals plants.PLT_CITY_ID And o.CIT_DELETED Equals plants.PLT_DELETED And o.CIT_STATE Equals plants.PLT_STATE
                        Where
                        ' CIT_STATE is also fixed to "A", so any other non-empty State gives an
                        ' empty list.
                        o.CIT_DELETED = "N" AndAlso
                        plants.PLT_DELETED = "N" AndAlso
                        o.CIT_STATE = "A" AndAlso
                        (o.CIT_STATE = State OrElse String.IsNullOrEmpty(State))
                        Select o Distinct
                    Order By o.CIT_NAME.ToLower
            Return query.ToList
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
