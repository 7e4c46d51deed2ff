''' <summary>
''' Dialog that, on OK, copies the comment text box into the public TxtCommentProperty field for the
''' caller, then closes.
''' </summary>
Public Class PrefsFileComment

    Public TxtCommentProperty As String

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        TxtCommentProperty = txtComment.Text
        Me.Close()

    End Sub

    Private Sub PrefsFileComment_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

End Class
