' Drives the About/help dialog. Load fills the localized About text, the saved conversion counters
' and the state of the help-docs and log buttons. The click handlers then open related files,
' folders or a feedback email through the shell. Several handlers repeat the same existence checks
' as Load because files can change while the dialog stays open.
Imports System.IO

Public Class Help
    Private Sub BoxAbout_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Initialise
        Text = My.Resources.Resource.BoxAbout_BoxAbout_Load_About_WordToEPUB_version_ & FrmWordToEPUB.AppVersion

        'Open a .txt stream reader for the About file, depending on the language. If not found, enter a message.
        Dim txtAboutFilename = Application.StartupPath & "\About-" & FrmWordToEPUB.UIcode & ".txt"
        ' This falls back to the English About file when there is no file for the UI language, so
        ' a UIcode of "fr" without About-fr.txt next tests About-en.txt. If that is also missing,
        ' the Else branch shows the missing-file message with the English path appended.
        If Not IO.File.Exists(txtAboutFilename) Then txtAboutFilename = Application.StartupPath & "\About-en.txt"
        If IO.File.Exists(txtAboutFilename) Then
            Dim txtAbout As IO.StreamReader
            txtAbout = New IO.StreamReader(txtAboutFilename)
            txtAboutText.Text = txtAbout.ReadToEnd
            ' The reader is disposed right after reading so the About file is not kept open while
            ' the dialog is shown.
            txtAbout.Dispose()
        Else
            txtAboutText.Text = My.Resources.Resources.AboutHelpFileMissing & txtAboutFilename
        End If

        txtAboutText.SelectionStart = 0 'Select the beginning of the text box (do not select all the text in it)
        txtAboutText.SelectionLength = 0

        'Display total conversion counters
        txtPagesTotal.Text = My.Resources.Resource.BoxAbout_BoxAbout_Load_Total_pages_converted_to_EPUB__ & " " _
             & My.Settings.ConversionCounterPages.ToString("N0")
        ' "N0" adds group separators and drops decimals, so 12345 shows as "12,345" under an
        ' English culture.
        txtFilesTotal.Text = My.Resources.Resource.BoxAbout_BoxAbout_Load_Total_files_converted_To_EPUB__ & " " _
             & My.Settings.ConversionCounterFiles.ToString("N0")

        'Disable the "Open help docs" button if there are no help docs for this language.
        Dim sHelpFolder As String = Application.StartupPath & "\Help\" & FrmWordToEPUB.UIcode
        If Not My.Computer.FileSystem.DirectoryExists(sHelpFolder) Then sHelpFolder = Application.StartupPath & "\Help\en" 'Help docs are roadmap.docx and quickstart.docx; default them to English if not in the required language.
        Try
            ' Any is True only if the chosen folder holds at least one .docx file. GetFiles throws
            ' if even the English fallback folder is missing, and the Catch then disables the
            ' button.
            btnHelpDocs.Enabled = Directory.GetFiles(sHelpFolder, "*.docx").Any
        Catch ex As Exception
            btnHelpDocs.Enabled = False
        End Try

        'Hide the "Open log" button if there is no log.
        If File.Exists(My.Computer.FileSystem.SpecialDirectories.Temp & "\" & "wordtoepublog.txt") Then
            ' The log sits in the user's temp folder under a fixed name. btnLog_Click checks it
            ' again because the file may be deleted after the dialog loads.
            btnLog.Visible = True
        Else
            btnLog.Visible = False
        End If
    End Sub
    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Close()
    End Sub
    Private Sub BtnZeroCounters_Click(sender As Object, e As EventArgs)
        ' Resets both persistent counters to zero and saves them at once, so the reset survives a
        ' restart. It then rewrites the two labels with the new values.
        My.Settings.ConversionCounterPages = 0
        My.Settings.ConversionCounterFiles = 0
        My.Settings.Save()

        'Display total conversion counters
        txtPagesTotal.Text = My.Resources.Resource.BoxAbout_BoxAbout_Load_Total_pages_converted_to_EPUB__ & My.Settings.ConversionCounterPages
        txtFilesTotal.Text = My.Resources.Resource.BoxAbout_BoxAbout_Load_Total_files_converted_To_EPUB__ & My.Settings.ConversionCounterFiles
    End Sub

    Private Sub BtnReleaseNotes_Click(sender As Object, e As EventArgs) Handles btnReleaseNotes.Click
        If File.Exists(Application.StartupPath & "\Release_notes.txt") Then
            With New Process()
                .StartInfo.FileName = Application.StartupPath & "\Release_notes.txt"
                ' With UseShellExecute the .txt file opens in its associated application instead
                ' of being run. If the file is absent, the click does nothing.
                .StartInfo.UseShellExecute = True
                .StartInfo.WindowStyle = ProcessWindowStyle.Maximized
                .StartInfo.RedirectStandardOutput = False
                OpenWithDesktop(.StartInfo)
                .Start()
            End With
        End If

    End Sub

    Private Sub BtnEmailFeedback_Click(sender As Object, e As EventArgs) Handles btnEmailFeedback.Click
        With New Process()
            ' Builds a mailto URI whose subject carries the running version, so the default mail
            ' handler opens a prefilled message.
            .StartInfo.FileName = "mailto:feedback@support.example" _
                & "?subject=WordToEPUB feedback for version " & FrmWordToEPUB.AppVersion
            .StartInfo.UseShellExecute = True
            .StartInfo.RedirectStandardOutput = False
            .StartInfo.WindowStyle = ProcessWindowStyle.Maximized
            OpenWithDesktop(.StartInfo)
            .Start()
        End With
    End Sub

    Private Sub btnHelpDocs_Click(sender As Object, e As EventArgs) Handles btnHelpDocs.Click
        Dim sHelpFolder As String = Application.StartupPath & "\Help\" & FrmWordToEPUB.UIcode
        ' Uses the same folder choice as Load, so it opens the folder whose .docx files enabled
        ' the button.
        If Not My.Computer.FileSystem.DirectoryExists(sHelpFolder) Then sHelpFolder = Application.StartupPath & "\Help\en"

        'Open the sHelpFolder directory in File Explorer
        Process.Start("explorer.exe", """" & sHelpFolder & """")
    End Sub

    Private Sub txtPagesTotal_Enter(sender As Object, e As EventArgs) Handles txtPagesTotal.Enter
        'Don't select all the text in the textbox
        txtPagesTotal.Select(0, 0)
    End Sub

    Private Sub txtFilesTotal_Enter(sender As Object, e As EventArgs) Handles txtFilesTotal.Enter
        'Don't select all the text in the textbox
        txtFilesTotal.Select(0, 0)
    End Sub

    Private Sub btnLicenses_Click(sender As Object, e As EventArgs) Handles btnLicenses.Click
        If File.Exists(Application.StartupPath & "\Licenses.txt") Then
            With New Process()
                .StartInfo.FileName = Application.StartupPath & "\Licenses.txt"
                .StartInfo.UseShellExecute = True
                .StartInfo.WindowStyle = ProcessWindowStyle.Maximized
                .StartInfo.RedirectStandardOutput = False
                OpenWithDesktop(.StartInfo)
                .Start()
            End With
        End If
    End Sub

    Private Sub btnLog_Click(sender As Object, e As EventArgs) Handles btnLog.Click
        ' Opens the log only if it still exists, through the same shell-execute path as the
        ' release notes.
        If File.Exists(My.Computer.FileSystem.SpecialDirectories.Temp & "\" & "wordtoepublog.txt") Then
            With New Process()
                .StartInfo.FileName = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & "wordtoepublog.txt"
                .StartInfo.UseShellExecute = True
                .StartInfo.WindowStyle = ProcessWindowStyle.Maximized
                .StartInfo.RedirectStandardOutput = False
                OpenWithDesktop(.StartInfo)
                .Start()
            End With
        End If
    End Sub

    Private Sub btnAboutDAISY_Click(sender As Object, e As EventArgs) Handles btnAboutDAISY.Click
        ' Shows the localized DAISY description in a plain OK-only message box.
        MsgBox(My.Resources.Resources.AboutDAISY, MsgBoxStyle.OkOnly, My.Resources.Resources.AboutTheDAISYConsortium)
    End Sub
End Class
