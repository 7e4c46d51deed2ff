' Startup dialog that can show an optional message text and PNG image from a Custom folder beside
' the executable, loaded when the form opens. OK stores the inverse of the "no start message"
' checkbox in user settings, saves them, and closes with an OK result. Cancel closes with a Cancel
' result and leaves the settings unchanged. The Enter handlers put the caret at the start of each
' text box with nothing selected.
Imports System.IO
Imports System.Drawing
Imports System.Runtime


Public Class StartScreen

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Ticking the checkbox sets ShowStartScreen to False. Save persists the choice so it still
        ' applies after a restart.
        My.Settings.ShowStartScreen = Not chkNoStartMessage.Checked
        My.Settings.Save()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub StartScreen_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Voeg de start message toe vanuit een bestand als die er is
        Dim startMessageFile As String = Application.StartupPath & "\Custom\StartMessage.txt"
        ' When the file is absent, the text box keeps its designer text.
        If File.Exists(startMessageFile) Then

            txtStartMessage.Text = My.Computer.FileSystem.ReadAllText(startMessageFile)
        End If

        Dim startImageFile As String = Application.StartupPath & "\Custom\StartImage.png"
        If File.Exists(startImageFile) Then

            Dim startimage As Bitmap
            ' The image is built from an in-memory copy of the bytes, so the Bitmap does not hold
            ' the PNG file open.
            Dim imagebytes() As Byte = File.ReadAllBytes(startImageFile)
            startimage = CType(Bitmap.FromStream(New MemoryStream(imagebytes)), Bitmap)
            picStartImage.Image = startimage

        End If

    End Sub

    Private Sub txtWordToEPUB_Enter(sender As Object, e As EventArgs) Handles txtWordToEPUB.Enter
        ' Select(0, 0) clears any selection made when the box gains focus.
        txtWordToEPUB.Select(0, 0)
    End Sub

    Private Sub txtVersion_Enter(sender As Object, e As EventArgs) Handles txtVersion.Enter
        txtVersion.Select(0, 0)
    End Sub

    Private Sub txtStartMessage_Enter(sender As Object, e As EventArgs) Handles txtStartMessage.Enter
        txtStartMessage.Select(0, 0)
    End Sub

    Private Sub txtWelcome_Enter(sender As Object, e As EventArgs) Handles txtWelcome.Enter
        txtWelcome.Select(0, 0)
    End Sub

    Private Sub txtupdated_Enter(sender As Object, e As EventArgs) Handles txtUpdated.Enter
        txtUpdated.Select(0, 0)
    End Sub

    Private Sub btnSettings_Click(sender As Object, e As EventArgs) Handles btnSettings.Click
        ' Opens the settings form modally, so control returns here only after it closes.
        FrmSettings.ShowDialog()
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        Help.ShowDialog()
    End Sub

    Private Sub txtWordToEPUB_TextChanged(sender As Object, e As EventArgs) Handles txtWordToEPUB.TextChanged

    End Sub

    Private Sub txtStartMessage_TextChanged(sender As Object, e As EventArgs) Handles txtStartMessage.TextChanged

    End Sub
End Class
