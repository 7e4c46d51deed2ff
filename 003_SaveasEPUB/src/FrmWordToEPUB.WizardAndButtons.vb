' Drives the post-conversion screen of the EPUB form and holds helpers used during conversion.
' WizardButtons lays out the Action, Previous and Next buttons from the shared wizardStep value,
' and the Next and Previous handlers move that value. btnAction_Click then launches the tool for
' the current step on the Output file. Each external tool's path is cached in My.Settings and
' looked up again when missing. Separately, the image, cover, tag and text helpers edit or preview
' pieces of the Word package, and BackgroundWorkerA runs ConvertFromWord off the UI thread.
Imports System.IO
Imports DocumentFormat.OpenXml.Wordprocessing
Imports log4net

Partial Public Class FrmWordToEPUB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads a Decorative property by late binding, so any object type can be passed. Only an
    ''' integer -1, which is True in its integer form, counts as decorative. Any error, such as the
    ''' object lacking the property, is treated as not decorative rather than raised.
    ''' </summary>
    Private Function IsDecorative(ByVal thisImage) As Boolean
        Try
            If CallByName(thisImage, "Decorative", Microsoft.VisualBasic.CallType.Get) = -1 Then
                IsDecorative = True
            Else
                IsDecorative = False
            End If
        Catch
            IsDecorative = False
        End Try
    End Function

    Public Sub WizardButtons()
        ' Negative steps are the optional post-conversion offers and 0 starts the wizard. Steps 1
        ' to 4 are the quality assurance wizard. Previous is shown but disabled on step 1 and Next
        ' is disabled on step 4, so the user cannot leave the 1 to 4 range from inside the wizard.
        Select Case wizardStep
            Case -2
                'EPUB GUI version - open with Sigil
                btnAction.Width = 250
                btnAction.Text = My.Resources.EditEPUBWithSigil
                btnAction.Visible = True
                btnPrevious.Visible = False
                ' Next appears here only when the QA wizard setting is on, because Next is the
                ' only way forward from this offer.
                btnNext.Visible = My.Settings.QAWizard
                btnNext.Enabled = True

            Case -1
                'Option to generate MOBI version
                btnAction.Width = 250
                btnAction.Text = My.Resources.GenerateMobiVersion
                btnAction.Visible = True
                btnPrevious.Visible = False
                btnNext.Visible = My.Settings.QAWizard
                btnNext.Enabled = True

            Case 0
                'Single screen with action to begin the quality assurance wizard
                btnAction.Width = 250
                btnAction.Text = My.Resources.StartQualityAssuranceWizard
                btnAction.Visible = True
                btnPrevious.Visible = False
                btnNext.Visible = False

            Case 1
                Me.Text = My.Resources.WindowTitleWordToEPUBQualityAssuranceWizard
                ' Step 1 clears the message box and shows that step's instructions. SelectionStart
                ' = 0 scrolls the box back to the top.
                ClearMessages()
                ShowMessage(My.Resources.Step1Of4ValidateTheFileWithEPUBcheck, False)
                TxtMessages.SelectionStart = 0
                btnAction.Width = 181
                btnAction.Text = "1 " & My.Resources.WizardButtonLaunchEpubChecker
                btnAction.Visible = True
                btnPrevious.Visible = True
                btnPrevious.Enabled = False
                btnNext.Visible = True
                btnNext.Enabled = True

            Case 2
                ClearMessages()
                ShowMessage(My.Resources.Step2Of4UseAceByDAISYToCheckForCommonAccessibilityIssues, False)
                TxtMessages.SelectionStart = 0
                btnAction.Width = 181
                btnAction.Text = "2 " & My.Resources.WizardButtonLaunchAce
                btnAction.Visible = True
                btnPrevious.Visible = True
                btnPrevious.Enabled = True
                btnNext.Visible = True
                btnNext.Enabled = True

            Case 3
                ClearMessages()
                ShowMessage(My.Resources.Step3Of4CheckTheExperienceInAReadingApp, False)
                TxtMessages.SelectionStart = 0
                btnAction.Width = 181
                btnAction.Text = "3 " & My.Resources.WizardButtonLaunchThoriumReader
                btnAction.Visible = True
                btnPrevious.Visible = True
                btnPrevious.Enabled = True
                btnNext.Visible = True
                btnNext.Enabled = True

            Case 4
                ClearMessages()
                ShowMessage(My.Resources.Step4Of4BrowseToTheFileForAnyFurtherActions, False)
                TxtMessages.SelectionStart = 0
                btnAction.Width = 181
                btnAction.Text = "4 " & My.Resources.WizardButtonOpenFolder
                btnAction.Visible = True
                btnPrevious.Visible = True
                btnPrevious.Enabled = True
                btnNext.Visible = True
                btnNext.Enabled = False

        End Select

    End Sub

    ''' <summary>
    ''' Reading the bytes into a MemoryStream, rather than loading from the path, keeps the image
    ''' file itself from being held open by the Bitmap. Nothing happens when the file does not
    ''' exist.
    ''' </summary>
    Public Sub DisplayCover(filename As String)
        If File.Exists(filename) Then

            Dim imageBytes = File.ReadAllBytes(filename)

            Dim imageStream = New MemoryStream(imageBytes)
            Dim bm = CType(Bitmap.FromStream(imageStream), Bitmap)

            Dim origH = bm.Height
            Dim origW = bm.Width

            ' Fits the image inside the thumbnail box while keeping its aspect ratio. A 1000 wide
            ' by 500 tall image has ratio 0.5. If that is below the box's height to width ratio,
            ' the width is pinned to CoverThumbWidth and the height becomes half of it. Otherwise
            ' the height is pinned and the width is scaled.
            If origH / origW < CoverThumbHeight / CoverThumbWidth Then
                picCoverImage.ClientSize = New System.Drawing.Size(CoverThumbWidth, CInt(CoverThumbWidth * origH / origW))
            Else
                picCoverImage.ClientSize = New System.Drawing.Size(CInt(CoverThumbHeight * origW / origH), CoverThumbHeight)
            End If

            ' The previous cover bitmap is disposed before being replaced, so repeated previews do
            ' not pile up image handles.
            If picCoverImage.Image IsNot Nothing Then picCoverImage.Image.Dispose()
            picCoverImage.Image = bm

            imageStream.Close()
        End If
    End Sub

    'We are assuming the image filenames are image1, image2, etc.
    Public Function GetNextImageFromDOCX(CurrentPath As String, DirectionOfTravel As Integer) As String
        ' Steps through the extracted media folder by the number in the current image name.
        ' DirectionOfTravel is added to that number on each pass. "none" means no cover, and an
        ' empty path means start from the beginning.
        Dim tempPath = TempSpace & "\DOCXexpanded\word\media"

        'User has selected to abandon the process and just show an empty cover!
        If CurrentPath = "none" Then Return "none"

        'Have we passed in an instructional text=""
        Dim imageRef As Integer
        If CurrentPath = "" Then
            If My.Computer.FileSystem.DirectoryExists(tempPath) = False Then Return "none"

            'Check if there are any images
            If Directory.GetFiles(tempPath, "*.png").Count + Directory.GetFiles(tempPath, "*.jpg").Count + Directory.GetFiles(tempPath, "*.jpeg").Count = 0 Then
                Return "none"
            End If

            ' Starting from 0 with a direction of +1, the first candidate is image1.
            imageRef = 0
        Else
            Dim CurrentFilename As String = Path.GetFileNameWithoutExtension(CurrentPath)
            If Strings.Left(CurrentFilename, 5) = "image" Then
                CurrentFilename = Mid(CurrentFilename, 6)
                ' For image12.png, Mid drops the "image" prefix and Val gives 12. A name without
                ' that prefix restarts the count from 0.
                imageRef = Val(CurrentFilename)
            Else
                'Not an image filename?
                imageRef = 0
            End If
        End If

        ' Example: from image3.png going +1, image4 is tried. If no image4 file of any kind
        ' exists, or the count reaches 0 going backwards, the current path is returned unchanged.
        ' When several extensions exist, png wins over jpeg, and jpeg over jpg. If image4 exists
        ' only in another format, the loop moves on to image5.
        Do
            imageRef = imageRef + DirectionOfTravel
            If imageRef = 0 Or Directory.GetFiles(tempPath, "image" & imageRef.ToString & ".*").Count = 0 Then Return CurrentPath
            If My.Computer.FileSystem.FileExists(tempPath & "\image" & imageRef.ToString & ".png") Then
                Return tempPath & "\image" & imageRef.ToString & ".png"
            End If

            If My.Computer.FileSystem.FileExists(tempPath & "\image" & imageRef.ToString & ".jpeg") Then
                Return tempPath & "\image" & imageRef.ToString & ".jpeg"
            End If
            If My.Computer.FileSystem.FileExists(tempPath & "\image" & imageRef.ToString & ".jpg") Then
                Return tempPath & "\image" & imageRef.ToString & ".jpg"
            End If
        Loop
    End Function

    ''' <summary>
    ''' Wraps the text of each Text child of the run in an open and close tag built from the marker
    ''' fields. For example, name "em" with no attributes yields open start marker, em, end marker,
    ''' the text, close start marker, em, end marker. Attributes, when given, follow the name after
    ''' one space inside the open tag.
    ''' </summary>
    Private Sub InsertTag(ByVal run As Run, ByVal name As String, ByVal attributes As String)
        Dim buffer As Object

        'Insert an open tag before the run and a close tag after the run

        If attributes.Length > 0 Then
            buffer = tagOpenStartMarker + name + " " + attributes + tagEndMarker
        Else
            buffer = tagOpenStartMarker + name + tagEndMarker
        End If

        ' ToList takes a snapshot of the children, so replacing Text elements does not disturb the
        ' loop.
        For Each element In run.ChildElements.ToList()
            If element.GetType = GetType(Text) Then
                run.ReplaceChild(Of Text)(New Text(buffer + element.InnerText + tagCloseStartMarker + name + tagEndMarker), DirectCast(element, Text))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same tag building as InsertTag, but every Text child's content is discarded and the
    ''' replacement string is placed between the tags.
    ''' </summary>
    Private Sub InsertTagReplaceText(ByVal run As Run, ByVal name As String, ByVal attributes As String, ByVal replacement As String)
        Dim buffer As Object

        'Insert an open tag before the run and a close tag after the run

        If attributes.Length > 0 Then
            buffer = tagOpenStartMarker + name + " " + attributes + tagEndMarker
        Else
            buffer = tagOpenStartMarker + name + tagEndMarker
        End If

        For Each element In run.ChildElements
            If element.GetType = GetType(Text) Then

                run.ReplaceChild(Of Text)(New Text(buffer + replacement + tagCloseStartMarker + name + tagEndMarker), DirectCast(element, Text))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Swaps each Text child for a new Text holding newText, leaving the run's formatting
    ''' properties in place. A run with several Text children gets newText in each.
    ''' </summary>
    Private Sub ReplaceTextInRun(ByVal run As Run, ByVal newText As String)

        For Each element In run.ChildElements
            If element.GetType = GetType(Text) Then
                run.ReplaceChild(Of Text)(New Text(newText), element)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Only direct Run children are visited. Runs nested inside other elements, such as hyperlinks,
    ''' keep their text.
    ''' </summary>
    Private Sub ReplaceTextInPara(ByVal thisPara As Paragraph, ByVal newText As String)
        'Replace the text in the first text run. Delete the text from any other run.
        For Each element In thisPara.ChildElements
            If element.GetType = GetType(Run) Then
                ReplaceTextInRun(element, newText)
                ' After the first run is filled, newText becomes empty, so later runs are blanked
                ' and the paragraph reads as the new text once.
                newText = ""
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the chosen path, or an empty string if the dialog is closed any other way than with
    ''' OK.
    ''' </summary>
    Public Function SaveAs(defaultFilename, defaultPath) As String
        With SaveFileDialog
            .Title = My.Resources.Resource.FrmSaveAsEPUB_SaveAs_Save_as_EPUB_filename
            .Filter = "EPUB | *.epub"
            .InitialDirectory = defaultPath
            .FileName = defaultFilename

            If (.ShowDialog() = DialogResult.OK) Then
                Return (.FileName)
            End If
            Return ""
        End With
    End Function

    ''' <summary>
    ''' Each tool step follows the same pattern. A cached path that is empty or no longer exists is
    ''' cleared and searched for again, first as an executable and then as a shortcut. A found path
    ''' is stored, otherwise the user is offered the download page, and the settings are saved
    ''' either way. The tool is then started only if a valid path exists.
    ''' </summary>
    Private Sub btnAction_Click(sender As Object, e As EventArgs) Handles btnAction.Click
        'Open Sigil and explain to user the steps to install.
        Select Case wizardStep
            Case -2 'EPUB editor
                If My.Settings.PathToSigil = "" Or File.Exists(My.Settings.PathToSigil) = False Then
                    My.Settings.PathToSigil = ""
                    Dim FilePath As String = FindApp("Sigil.exe")
                    If FilePath = "" Then FilePath = FindApp("Sigil.lnk")
                    If FilePath <> "" Then
                        My.Settings.PathToSigil = FilePath
                        logger.Debug("Path to Sigil is set to: " + FilePath)
                    Else
                        If MsgBox(String.Format("Sigil is not detected in {0} or on your desktop. You need to place the app or a shortcut on your desktop." & vbLf & vbLf & "Visit the download site?", My.Computer.FileSystem.SpecialDirectories.ProgramFiles), MsgBoxStyle.YesNo) = vbYes Then Process.Start(OpenWithDesktop(New ProcessStartInfo("https://sigil-ebook.com/")))
                    End If
                    My.Settings.Save()
                End If

                If My.Settings.PathToSigil <> "" And File.Exists(My.Settings.PathToSigil) Then
                    Dim thisProcess As New System.Diagnostics.Process
                    Try
                        With thisProcess
                            .StartInfo.FileName = My.Settings.PathToSigil
                            ' The output path is wrapped in quotes so paths containing spaces
                            ' reach the tool as one argument.
                            .StartInfo.Arguments = """" & Output & """"
                            .Start()
                        End With
                    Catch ex As Exception
                        logger.Debug(ex.Message)

                    End Try
                    thisProcess.Dispose()
                    Exit Sub
                End If
            Case -1 'MOBI


                Dim calibrePath = GetPathToCalibreApp()
                If calibrePath = "" Then
                    'Need to get path to Calibre

                    If MsgBox(String.Format("You can convert your EPUB to mobi with the free Calibre app." & vbLf & vbLf & "Visit the download site?", My.Computer.FileSystem.SpecialDirectories.ProgramFiles), MsgBoxStyle.YesNo) = vbYes Then Process.Start(OpenWithDesktop(New ProcessStartInfo("https://calibre-ebook.com/download")))

                Else
                    Dim thisProcess As New System.Diagnostics.Process
                    Try
                        With thisProcess
                            .StartInfo.FileName = calibrePath & "\" & "ebook-convert"
                            ' Writes the MOBI beside the EPUB with the same base name, so
                            ' book.epub becomes book.mobi in the same folder.
                            .StartInfo.Arguments = """" & Output & """" & " """ & Path.GetDirectoryName(Output) & "\" & Path.GetFileNameWithoutExtension(Output) & ".mobi" & """" & " --mobi-file-type=both"
                            .StartInfo.UseShellExecute = False
                            .StartInfo.CreateNoWindow = True
                            .StartInfo.RedirectStandardOutput = True
                            .Start()
                            ' The converter runs hidden and synchronously. Standard output is read
                            ' to the end before WaitForExit, so a full output pipe cannot stall
                            ' the child. Its text is then passed to VerboseMessage. The UI waits
                            ' until conversion finishes.
                            Dim convertOutput As String = .StandardOutput.ReadToEnd
                            .WaitForExit()
                            VerboseMessage(convertOutput)
                        End With
                    Catch ex As Exception
                        logger.Debug(ex.Message)
                    End Try
                    thisProcess.Dispose()
                    Exit Sub
                End If

            Case 0
                'Begin the QA Wizard
                wizardStep = 1
                WizardButtons()
            Case 1 'QA wizard
                If My.Settings.PathToEPUBchecker = "" Or File.Exists(My.Settings.PathToEPUBchecker) = False Then
                    My.Settings.PathToEPUBchecker = ""
                    Dim FilePath As String = FindApp("EPUB-Checker.exe")
                    If FilePath = "" Then FilePath = FindApp("EPUB-Checker.lnk")
                    If FilePath <> "" Then
                        My.Settings.PathToEPUBchecker = FilePath
                        logger.Debug("Path to EPUB-Checker is set to: " + FilePath)
                    Else
                        If MsgBox(String.Format("EPUB-Checker is not detected in {0} or on your desktop. You need to place the app or a shortcut on your desktop." & vbLf & vbLf & "Visit the download site?", My.Computer.FileSystem.SpecialDirectories.ProgramFiles), MsgBoxStyle.YesNo) = vbYes Then Process.Start(OpenWithDesktop(New ProcessStartInfo("https://www.pagina.gmbh/produkte/epub-checker/")))
                    End If
                    My.Settings.Save()
                End If

                If My.Settings.PathToEPUBchecker <> "" And File.Exists(My.Settings.PathToEPUBchecker) Then
                    Dim thisProcess As New System.Diagnostics.Process
                    Try
                        With thisProcess
                            .StartInfo.FileName = My.Settings.PathToEPUBchecker
                            .StartInfo.Arguments = """" & Output & """"
                            .Start()
                        End With
                    Catch ex As Exception
                        logger.Debug(ex.Message)
                    End Try
                    thisProcess.Dispose()
                    Exit Sub
                End If
            Case 2 'QA wizard
                If My.Settings.PathToAce = "" Or File.Exists(My.Settings.PathToAce) = False Then
                    My.Settings.PathToAce = ""
                    Dim FilePath As String = FindApp("Ace by DAISY.exe")
                    If FilePath = "" Then FilePath = FindApp("Ace by DAISY.lnk")
                    If FilePath <> "" Then
                        My.Settings.PathToAce = FilePath
                        logger.Debug("Path to Ace is set to: " + FilePath)
                    Else
                        If MsgBox(String.Format("Ace app is not detected in {0} or on your desktop." & vbLf & "Visit the download site?", My.Computer.FileSystem.SpecialDirectories.ProgramFiles), MsgBoxStyle.YesNo) = vbYes Then Process.Start(OpenWithDesktop(New ProcessStartInfo("https://daisy.org/aceappdownload")))
                    End If

                    My.Settings.Save()

                End If

                If My.Settings.PathToAce <> "" And File.Exists(My.Settings.PathToAce) Then
                    Dim thisProcess As New System.Diagnostics.Process
                    Try
                        With thisProcess
                            .StartInfo.FileName = My.Settings.PathToAce
                            .StartInfo.Arguments = """" & Output & """"
                            .Start()
                        End With
                    Catch ex As Exception
                        ' Unlike the two earlier tool steps, a launch failure here is shown to the
                        ' user rather than only logged.
                        MsgBox(ex.Message)
                    End Try
                    thisProcess.Dispose()
                    Exit Sub
                End If
            Case 3 'QA wizard
                ' An installed store version of the reading app takes priority and is launched by
                ' its app ID through the shell apps folder. The cached executable path is used
                ' only when no store ID is found.
                Dim appID As String = GetThoriumReaderStoreVersionAppID()
                'Worked with: Microsoft.WindowsAppRuntime.1.1_1.1.2.0_x86__8wekyb3d8bbwe
                'Microsoft.WindowsAppRuntime.1.1_1.1.2.0_arm__8wekyb3d8bbwe
                If appID IsNot "" Then
                    Try
                        Dim launchPath As String = "shell:appsfolder\" & appID
                        Process.Start("explorer.exe", launchPath)
                    Catch ex As Exception
                        logger.Debug("Exception thrown when launching Thorium Reader from the Windows Store: " + ex.Message)
                    End Try
                Else

                    If My.Settings.PathToThorium = "" Or File.Exists(My.Settings.PathToThorium) = False Then
                        My.Settings.PathToThorium = ""


                        Dim FilePath As String = My.Computer.FileSystem.SpecialDirectories.Temp
                        ' Drops the last four characters of the temp folder path. When that path
                        ' ends in Temp, this leaves its parent folder with a trailing backslash,
                        ' the base for the per-user Programs folder checked next. The app's
                        ' shortcuts are tried after that.
                        If Len(FilePath) > 4 Then FilePath = Strings.Left(FilePath, Len(FilePath) - 4)
                        FilePath += "Programs\EDRLab.ThoriumReader\Thorium.exe"
                        logger.Debug(FilePath)
                        If File.Exists(FilePath) = False Then FilePath = FindApp("Thorium.lnk")
                        If File.Exists(FilePath) = False Then FilePath = FindApp("Thorium Reader.lnk")

                        If File.Exists(FilePath) Then
                            My.Settings.PathToThorium = FilePath
                            logger.Debug("Path to Thorium is set to: " + FilePath)
                        Else
                            If MsgBox(String.Format("Thorium Reader app is not detected in {0} or on your desktop." & vbLf & "Visit the download site?", My.Computer.FileSystem.SpecialDirectories.ProgramFiles), MsgBoxStyle.YesNo) = vbYes Then Process.Start(OpenWithDesktop(New ProcessStartInfo("https://github.com/edrlab/thorium-reader/releases")))
                        End If

                        My.Settings.Save()

                    End If

                    If My.Settings.PathToThorium <> "" And File.Exists(My.Settings.PathToThorium) Then
                        Dim thisProcess As New System.Diagnostics.Process
                        Try
                            With thisProcess
                                .StartInfo.FileName = My.Settings.PathToThorium
                                .StartInfo.Arguments = """" & Output & """"
                                .Start()
                            End With
                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try
                        thisProcess.Dispose()
                        Exit Sub
                    End If
                End If


            Case 4 'QA wizard
                ' Opens Explorer with the EPUB selected. The form then closes, ending the wizard.
                Process.Start("explorer.exe", "/select,""" & Output & """")
                Me.Close()

        End Select
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        ' Advances at most to step 4. Going from -2 lands on -1, which is skipped to 0 when the
        ' MOBI offer is turned off in settings. Focus moves to the Action button so Enter triggers
        ' the new step's action.
        If wizardStep < 4 Then
            wizardStep += 1
            If wizardStep = -1 And My.Settings.OfferMobiFormat = False Then wizardStep += 1 'Skip the MOBI step
            WizardButtons()
            btnAction.Focus()
        End If

    End Sub

    Private Sub btnPrevious_Click(sender As Object, e As EventArgs) Handles btnPrevious.Click
        ' Goes back no further than step 1, so the negative steps and step 0 cannot be reached
        ' again from inside the wizard.
        If wizardStep > 1 Then
            wizardStep -= 1
            WizardButtons()
            btnAction.Focus()
        End If

    End Sub

    Private Sub BtnViewEPUB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        'Launch Reader app

        Dim thisProcess As New Process
        Try
            With thisProcess
                .StartInfo.FileName = Output
                ' With shell execution on, starting the EPUB path opens it in whatever app is
                ' registered for the file type. The form closes afterwards even if the launch
                ' failed and the error was shown.
                .StartInfo.UseShellExecute = True
                .StartInfo.RedirectStandardOutput = False
                OpenWithDesktop(.StartInfo)
                .Start()
            End With
        Catch ex As Exception
            MsgBox(My.Resources.ErrorLaunchingEPUBReader & ex.Message & vbLf + "https://daisy.org/wordtoepubrs")
        End Try

        thisProcess.Dispose()
        Me.Close()
    End Sub

    Private Sub BtnOpenFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenFolder.Click
        Process.Start("explorer.exe", "/select,""" & Output & """")
        Me.Close()
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        logger.Debug("OK button clicked, bye!")
        Me.Close()
    End Sub


    Private Sub BackgroundWorkerA_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerA.DoWork
        ' Runs the conversion on the BackgroundWorker's thread rather than the UI thread. The
        ' ProgressChanged and RunWorkerCompleted handlers below do nothing.
        Call ConvertFromWord(False)
    End Sub

    Private Sub BackgroundWorkerA_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorkerA.ProgressChanged

    End Sub

    Private Sub BackgroundWorkerA_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerA.RunWorkerCompleted

    End Sub
End Class
