Imports System.Data.Entity
Imports System.Linq.Expressions

''' <summary>
''' Holds the injected context but defines no queries of its own.
''' </summary>
Public Class TmtResourcesDao

Private Context As ContextMain

Sub New(Context As ContextMain)
Me.Context = Context
End Sub

End Class
