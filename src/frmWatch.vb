''' <summary>
''' Blocks closing unless DialogResult is set first, as vw_StopWatcher does.
''' </summary>
Public Class frmWatch

    Private Sub frmWatch_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Me.DialogResult = DialogResult.None Then e.Cancel = True
    End Sub

End Class
