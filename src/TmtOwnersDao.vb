''' <summary>
''' Queries the non-deleted owners of one depot through the injected context, sorted by lowercased
''' name.
''' </summary>
Public Class TmtOwnersDao

Private Context As ContextMain

Sub New(Context As ContextMain)
Me.Context = Context
End Sub

Public Function GetListByDepot(DepotId As Long, Optional State As String = Nothing) As List(Of TMT_OWNERS)
Try
Dim sql = From o In Context.TMT_OWNERS
		  Where o.OWN_DELETED = "N" AndAlso o.OWN_DEPOT_ID = DepotId AndAlso
					(o.OWN_STATE = State OrElse State Is Nothing)
		  Order By o.OWN_NAME.ToLower
		  Select o

Return sql.ToList

Catch ex As Exception
Throw
End Try
End Function

End Class
