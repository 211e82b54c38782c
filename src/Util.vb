''' <summary>
''' Runs single-value SQL on a context the caller owns and reads texts from the embedded resource
''' file. Each First throws when its query returns no row.
''' </summary>
Public Module Util
    Public Function GetSequence(Name As String, Context As ContextMain) As Long
        Return Context.Database.SqlQuery(Of Long)("SELECT NEXTVAL(" & Name & ")").First
    End Function

    ''' <summary>
    ''' The database server's date.
    ''' </summary>
    Public Function GetCurrentDate(Context As ContextMain) As Date
        Return Context.Database.SqlQuery(Of Date)("SELECT NOW()").First
    End Function

    Public Function GetResxMessage(Key As String) As String
        Using langFile As New Resources.ResXResourceSet(My.Resources.langFile)
            Return langFile.GetString(Key)
        End Using
    End Function
End Module
