<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test starts on the node of the settings, as the program's start does, and every modal
''' dialog is answered as a user would: OK, or AnswerWith on a question. Answered then holds the
''' caption of the last one.
''' </summary>
Public MustInherit Class NodeTests
    Implements IDisposable

    Protected Answered, AnswerWith As String
    ReadOnly Answering As New Timer With {.Interval = 100, .Enabled = True}

    Sub New()
        LoadConnection(True)
        AddHandler Answering.Tick, Sub()
                                       For Each f In Application.OpenForms.Cast(Of Form).Where(Function(o) o.Modal).ToList
                                           For Each b In f.Controls.OfType(Of Button).Where(Function(o) o.Text = "OK" OrElse o.Text = AnswerWith).ToList
                                               Answered = f.Text
                                               b.PerformClick()
                                           Next
                                       Next
                                   End Sub
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Answering.Dispose()
    End Sub

    Shared Sub Exec(Sql As String, Optional Value As String = Nothing)
        Using c As New MySqlConnection(ContextMain.ConnectionString), Command As New MySqlCommand(Sql, c)
            Command.Parameters.AddWithValue("@v", Value)
            c.Open()
            Command.ExecuteNonQuery()
        End Using
    End Sub
End Class
