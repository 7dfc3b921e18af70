''' <summary>
''' Dialog that stores a non-empty Site Server name in the shared gsSiteServer; cancelling closes
''' without changing it.
''' </summary>
Public Class frmSiteServer

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' An empty entry keeps the form open for retry; text of only spaces still passes.
        If txtSiteServer.Text = "" Then
            MsgBox("Please enter your Site Server name")
            Exit Sub
        End If
        gsSiteServer = txtSiteServer.Text
        Me.Close()
    End Sub
End Class
