Imports System.Configuration
Imports System.IO

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When the node is absent, returnvalue is left untouched, so the caller's default survives.
    ''' </summary>
    Private Function SetPrefValue(preferencesXDocument As XDocument, pref As String, ByRef returnvalue As String) As Boolean
        ' Sets the value from the Settings.xml file with the given node name (pref)
        Dim strValue As String = preferencesXDocument.Element("WordToEPUBPreferences").Element(pref)

        ' If the value is missing from the file then we get Nothing
        If strValue IsNot Nothing Then
            returnvalue = strValue
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub btnResetPreferences_Click(sender As Object, e As EventArgs) Handles btnResetPreferences.Click
        ' FilePath names the user.config file, so going up two levels reaches the folder holding
        ' its version folder, and the delete clears stored settings for every version.
        Dim settingsFolder As String = Path.GetFullPath(Path.Combine(ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.PerUserRoamingAndLocal).FilePath, "..\..\"))

        If (MessageBox.Show(My.Resources.ResetPreferencesToDefault, "WordToEPUB Preferences", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes) Then

            ' Order matters: defaults are written and saved before reloading. Any failure is only
            ' logged, skipping the remaining steps.
            Try
                ' A folder that does not exist (no settings saved there yet) has nothing to delete.
                If Directory.Exists(settingsFolder) Then System.IO.Directory.Delete(settingsFolder, True)
                LoadInitialSettings(True) ' writes settings to XML
                My.Settings.Save()
                LoadInitialSettings(False) ' reloads settings from file
            Catch ex As Exception
                FrmWordToEPUB.logger.Debug("Exception when trying to delete user settings : " & ex.Message)
            End Try

        End If

    End Sub

    Private Sub chkOfferMobiFormat_CheckedChanged(sender As Object, e As EventArgs) Handles chkOfferMobiFormat.CheckedChanged
        ' Offering the Kindle format requires the wizard; the two handlers keep that pairing.
        If chkOfferMobiFormat.Checked Then chkQAWizard.Checked = True
    End Sub

    Private Sub chkQAWizard_CheckedChanged(sender As Object, e As EventArgs) Handles chkQAWizard.CheckedChanged
        If chkQAWizard.Checked = False Then chkOfferMobiFormat.Checked = False
    End Sub

    Private Sub btnResetCoverImage_Click(sender As Object, e As EventArgs) Handles btnResetCoverImage.Click
        picCoverImage.AccessibleDescription = Application.StartupPath & "\CoverImages\DefaultCoverImage.png"
        Call MaybeShowThumbnail(picCoverImage.AccessibleDescription)
    End Sub
End Class
