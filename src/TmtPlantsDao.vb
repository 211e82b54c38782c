''' <summary>
''' Lists non-deleted plants through the injected context, sorted by lowercased name.
''' </summary>
Public Class TmtPlantsDao

	Private Context As ContextMain

	Sub New(Context As ContextMain)
		Me.Context = Context
	End Sub

	Public Function GetList(Optional State As String = Nothing) As List(Of TMT_PLANTS)
		Try
			Dim sql = From o In Context.TMT_PLANTS
					  Where o.PLT_DELETED = "N" AndAlso
							(o.PLT_STATE = State OrElse State Is Nothing)
					  Order By o.PLT_NAME.ToLower

			Return sql.ToList

		Catch ex As Exception
			Throw
		End Try
	End Function

End Class
