Imports System.Data.Entity
Imports System.Linq.Expressions

''' <summary>
''' Creates connection-log rows. A zero id is filled from a database sequence, the audit fields are
''' stamped, and the row is added to the context.
''' </summary>
Public Class TrpConnectionLogsDao

    Private Context As ContextMain

    Sub New(Context As ContextMain)
        Me.Context = Context
    End Sub

    Function GetUID() As Long
        Try

            Return Util.GetSequence("TRP_CONECTION_LOGS_SEQ", Context)

        Catch ex As Exception
            Throw

        End Try
    End Function

    Public Function Create(ByRef o As TRP_CONNECTION_LOGS, UName As String) As TRP_CONNECTION_LOGS
        Try

            If o.LOG_ID = 0 Then
                o.LOG_ID = GetUID()
            End If

            o.LOG_CREATED_BY = UName
            o.LOG_CREATED_ON = Util.GetCurrentDate(Context)
            ' LOG_DATE reuses the created-on value, so both timestamps match.
            o.LOG_DATE = o.LOG_CREATED_ON
            o.LOG_VERSION = 1
            o.LOG_DELETED = "N"

            ' Add only marks the row for insertion, and nothing is written until the context saves
            ' its changes.
            Context.TRP_CONNECTION_LOGS.Add(o)
            Return o
        Catch ex As Exception
            Throw

        End Try
    End Function


End Class
