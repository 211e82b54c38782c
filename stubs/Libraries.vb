' Stand-ins for two outside libraries that cannot be had here, with only the members that the
' program calls: CCLControls (message boxes) and SWSecure (security context).
Namespace Global.CCLControls
    Public Class CCLUtilidades
        Public Shared Sub ShowError(Message As String)
            MessageBox.Show(Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub

        Public Shared Sub ShowError(ex As Exception)
            ShowError(ex.Message)
        End Sub

        Public Shared Sub ShowAlert(Message As String)
            MessageBox.Show(Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Sub

        ''' <summary>
        ''' A Yes/No question; True on Yes.
        ''' </summary>
        Public Shared Function Confirmacion(Message As String, DefaultButton As MessageBoxDefaultButton) As Boolean
            Return MessageBox.Show(Message, "Confirmación", MessageBoxButtons.YesNo, MessageBoxIcon.Question, DefaultButton) = DialogResult.Yes
        End Function
    End Class
End Namespace

Namespace Global.SWSecure
    Public Class SecurityContext
    End Class
End Namespace
