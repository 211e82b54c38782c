''' <summary>
''' Finds one non-deleted terminal by UID through the injected context.
''' </summary>
Public Class TmtTerminalsDao

	Private Context As ContextMain

	Sub New(Context As ContextMain)
		Me.Context = Context
	End Sub


	Public Function GetByKey(Uid As String) As TMT_TERMINALS
		Try
			Dim Sql = From o In Context.TMT_TERMINALS
					  Where o.TER_DELETED = "N" AndAlso o.TER_UID = Uid
					  Select o

			' Returns Nothing when no live terminal has that UID.
			Return Sql.FirstOrDefault

		Catch ex As Exception
			Throw

		End Try
	End Function

End Class
