<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test starts on the node of the settings, as the program's start does.
''' </summary>
Public MustInherit Class NodeTests
    Sub New()
        LoadConnection(True)
    End Sub

    Shared Sub Exec(Sql As String, Optional Value As String = Nothing)
        Using c As New MySqlConnection(ContextMain.ConnectionString), Command As New MySqlCommand(Sql, c)
            Command.Parameters.AddWithValue("@v", Value)
            c.Open()
            Command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Presses the button named Button on the next modal dialog, as a user would; Answered
    ''' then holds the dialog's caption.
    ''' </summary>
    Protected Answered As String

    Protected Sub Answer(Button As String)
        Answered = Nothing
        Dim t As New Timer With {.Interval = 100, .Enabled = True}
        AddHandler t.Tick, Sub()
                               For Each f In Application.OpenForms.Cast(Of Form).Where(Function(o) o.Modal).ToList
                                   For Each b In f.Controls.OfType(Of Button).Where(Function(o) o.Text = Button)
                                       t.Dispose()
                                       Answered = f.Text
                                       b.PerformClick()
                                       Return
                                   Next
                               Next
                           End Sub
    End Sub
End Class
