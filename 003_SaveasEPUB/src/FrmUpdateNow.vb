''' <summary>
''' Tells the user that a newer release exists and offers four responses. Load builds the message
''' from Updater.LatestVersion, the running FrmWordToEPUB.AppVersion and the release blurb, which
''' follows the current version after a blank line. Shown sets TopMost and then clears it, which
''' brings the window to the front without keeping it pinned there. Later simply closes the window.
''' Skip stores the latest version in CheckNewVersionLaterThan and saves the settings before
''' closing. Update Now and the release-notes preview hand off to Updater and leave the window open.
''' </summary>
Public Class FrmUpdateNow

    Private Sub FrmUpdateNow_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sMessage As String

        sMessage = String.Format("Version {0} is now available. You are currently using version {1}", Updater.LatestVersion, FrmWordToEPUB.AppVersion & vbCrLf & vbCrLf & Updater.LatestVersionBlurb())
        txtUpdateMessage.Text = sMessage
        txtUpdateMessage.SelectionStart = 0 'Select the beginning of the text box (do not select all the text in it)
        txtUpdateMessage.SelectionLength = 0
    End Sub

    Private Sub FrmUpdateNow_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        'Show this window above all others
        TopMost = True
        TopMost = False
        Activate()
    End Sub

    Private Sub BtnLater_Click(sender As Object, e As EventArgs) Handles btnLater.Click
        Me.Close()
    End Sub

    Private Sub BtnSkip_Click(sender As Object, e As EventArgs) Handles btnSkip.Click
        'Skip this version
        My.Settings.CheckNewVersionLaterThan = Updater.LatestVersion
        My.Settings.Save()

        Me.Close()
    End Sub

    Private Sub BtnUpdateNow_Click(sender As Object, e As EventArgs) Handles btnUpdateNow.Click
        Updater.UpdateSoftware(FrmWordToEPUB.AppVersion, Updater.LatestVersion)
    End Sub

    Private Sub BtnPreviewReleaseNotes_Click(sender As Object, e As EventArgs) Handles btnPreviewReleaseNotes.Click
        Updater.LoadPreviewOfReleaseNotes()
    End Sub
End Class
