''' <summary>
''' Wraps user operations on the injected context: a login stored procedure, a lookup of a user by
''' name, and a password-change procedure. Both procedures report their status through the output
''' parameter p_MSG. Any value other than EXIT_SUCCESS is raised as an exception carrying that text,
''' so a return of True always means success.
''' </summary>
Public Class TmtUsersDao

    Private Context As ContextMain

    Sub New(Context As ContextMain)
        Me.Context = Context
    End Sub

    Public Function Login(p_USERNAME As String, p_PASSWORD As String, p_OWNER_ID As Decimal?, p_DEPOT_ID As Decimal?,
                        p_TERMINAL As String, p_APPTYPE As String, p_APPVERSION As String) As Boolean

        Try
            ' Output parameters start with a placeholder string and are filled in by the stored
            ' procedure call.
            Dim p_MSG As New Data.Objects.ObjectParameter("p_MSG", "NULL")
            Dim p_USR_ID As New Data.Objects.ObjectParameter("p_USR_ID", "NULL")
            Dim p_DATE As New Data.Objects.ObjectParameter("p_DATE", "NULL")
            Dim p_RESOURCES As New Data.Objects.ObjectParameter("p_RESOURCES", "NULL")
            Dim p_MESSAGES As New Data.Objects.ObjectParameter("p_MESSAGES", "NULL")

            Context.PK_SECURE_SP_LOGIN(p_USERNAME, p_PASSWORD, p_OWNER_ID, p_DEPOT_ID, p_TERMINAL, p_APPTYPE, p_APPVERSION,
                                    p_MSG, p_USR_ID, p_DATE, p_RESOURCES, p_MESSAGES)

            If p_MSG.Value <> "EXIT_SUCCESS" Then
                Throw New Exception(p_MSG.Value)
            End If

            ' After a successful login, any non-null p_MESSAGES text is shown as an alert before
            ' True is returned.
            If Not IsDBNull(p_MESSAGES.Value) Then
                CCLControls.CCLUtilidades.ShowAlert(p_MESSAGES.Value)
            End If

        Catch ex As Exception
            Throw ex

        End Try

        Return True
    End Function

    Public Function GetUser(User As String) As TSC_USERS
        Dim Result As New TSC_USERS

        Try
            Dim sql = From o In Context.TSC_USERS
                      Where o.USR_NAME = User
                      Select o

            ' First throws when no user has that name, so the empty TSC_USERS created above is
            ' never returned.
            Result = sql.First

        Catch ex As Exception
            Throw

        End Try

        Return Result

    End Function

#Region "Password"

    Public Function SP_SET_USER_PASSWORD(p_USR_ID As Integer, p_OLD_PASS As String, p_NEW_PASS As String, p_USERNAME As String) As Boolean

        Try
            Dim p_MSG As New Data.Objects.ObjectParameter("p_MSG", "NULL")

            Context.PK_MAINTENANCE_SP_SET_USER_PASSOWRD(p_USR_ID, p_OLD_PASS, p_NEW_PASS, p_USERNAME, p_MSG)
            If p_MSG.Value <> "EXIT_SUCCESS" Then
                Throw New Exception(p_MSG.Value)
            End If

        Catch ex As Exception
            Throw

        End Try

        Return True

    End Function
#End Region

End Class
