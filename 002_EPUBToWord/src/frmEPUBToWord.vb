' A Windows form that turns EPUB files into Word .docx files by running an external Pandoc
' executable. A single file comes from the command line or the browse dialog, fills the source and
' target boxes, and btnOK builds the paths and calls MakeDocxFromEPUB. Choosing several files
' skips the boxes and converts each one next to its source. MakeDocxFromEPUB finds Pandoc, runs it
' hidden, waits a bounded time while adding progress marks to txtAbout, and reports the outcome as
' an integer code.
Imports System.IO

Public Class frmEPUBToWord
    Private Const EPUBToWordVersion = "1.1.1"
    Private Sub frmEPUBToWord_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Select(0, 0) puts the caret at the start with nothing selected, so the guidance text is
        ' not shown highlighted.
        txtAbout.Text = My.Resources.Step1guidance
        txtAbout.Select(0, 0)

        Dim args As String() = Environment.GetCommandLineArgs()
        ' Index 0 is the program's own path, so a file to open can only be at index 1 or later.
        ' Only that first argument is used.
        If args.Count > 1 Then
            Dim fname As String = args(1)
            Try
                ' ToLower makes the extension check case-insensitive, so "Book.EPUB" is accepted.
                ' Any exception here is swallowed, and the form stays at the step 1 guidance.
                If File.Exists(fname) AndAlso Path.GetExtension(fname).ToLower = ".epub" Then
                    updateOnSourceFileChosen(fname)
                    txtAbout.Text = My.Resources.Step2guidance
                    txtAbout.Select(0, 0)
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub
    Private Sub btnBrowseSource_Click(sender As Object, e As EventArgs) Handles btnBrowseSource.Click
        With dlgBrowseForEPUB
            .Title = My.Resources.SelectTheEPUBFileToConvert
            .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            .Filter = "EPUB |*.epub"
            ' Multiselect is on, so the single-file and batch paths below are chosen by how many
            ' names come back.
            .Multiselect = True ' false = only one file name, true = alows user to select multiple file names
            .RestoreDirectory = True
            .FileName = ""
        End With
        If dlgBrowseForEPUB.ShowDialog = Windows.Forms.DialogResult.OK Then
            If dlgBrowseForEPUB.FileNames.Count = 1 Then
                txtAbout.Text = My.Resources.Step2guidance
                txtAbout.Select(0, 0)
                updateOnSourceFileChosen(dlgBrowseForEPUB.FileName)
            Else
                ' Cancelling this prompt converts nothing and leaves the form open.
                If MsgBox(My.Resources.MultipleEPUBFilesSelected, MsgBoxStyle.OkCancel, My.Resources.EPUBToWordCreateWordDocumentsFromEPUBs) = MsgBoxResult.Ok Then
                    Dim multiConvertedNames As String = ""
                    Dim countConverted As Integer = 0
                    For Each Source As String In dlgBrowseForEPUB.FileNames
                        Try
                            If File.Exists(Source) AndAlso Path.GetExtension(Source).ToLower = ".epub" Then
                                ' The output goes beside the source, so C:\Books\novel.epub
                                ' becomes C:\Books\novel.docx. Unlike btnOK, this path does not
                                ' check whether that .docx already exists.
                                Dim Target As String = Path.GetDirectoryName(Source) & "\" & Path.GetFileNameWithoutExtension(Source) & ".docx"
                                ' Only a return of 0 counts toward the total and the name list. A
                                ' failed or skipped file is left out without its own message,
                                ' apart from any message MakeDocxFromEPUB shows.
                                If 0 = MakeDocxFromEPUB(Source, Target) Then
                                    countConverted += 1
                                    If multiConvertedNames = "" Then
                                        multiConvertedNames = Path.GetFileName(Source)
                                    Else
                                        multiConvertedNames += ", " & Path.GetFileName(Source)
                                    End If
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                    MsgBox(String.Format(My.Resources.ConvertedWordDocuments, countConverted, multiConvertedNames))
                    ' Index 1 exists because this branch runs only with two or more names. The
                    ' folder is quoted so Explorer handles paths with spaces.
                    System.Diagnostics.Process.Start("explorer.exe", """" & Path.GetDirectoryName(dlgBrowseForEPUB.FileNames(1)) & """")
                    Me.Close()
                End If
            End If
        End If
    End Sub
    Private Sub updateOnSourceFileChosen(fname As String)
        txtSourceFilename.Text = Path.GetFileName(fname)
        ' Each box is scrolled to its end so the tail of a long path or name stays visible.
        txtSourceFilename.Select(txtSourceFilename.Text.Length, 0)
        txtSourceFolder.Text = Path.GetDirectoryName(fname)
        txtSourceFolder.Select(txtSourceFolder.Text.Length, 0)
        ' The target name is the source name with no extension, so "novel.epub" gives "novel".
        ' btnOK adds ".docx" later.
        txtTargetFilename.Text = Path.GetFileNameWithoutExtension(txtSourceFilename.Text)
        txtTargetFilename.Select(txtTargetFilename.Text.Length, 0)

        ' The target folder defaults to the source folder until the user picks another with
        ' btnBrowseTargetFolder.
        txtTargetFolder.Text = txtSourceFolder.Text
        txtTargetFolder.Select(txtTargetFolder.Text.Length, 0)

    End Sub
    Private Sub btnBrowseTargetFolder_Click(sender As Object, e As EventArgs) Handles btnBrowseTargetFolder.Click
        ' The current target folder is used both as the dialog's caption and as its starting
        ' selection.
        dlgBrowseFolder.Description = txtTargetFolder.Text
        dlgBrowseFolder.ShowNewFolderButton = True
        dlgBrowseFolder.SelectedPath = txtTargetFolder.Text
        If dlgBrowseFolder.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            txtTargetFolder.Text = dlgBrowseFolder.SelectedPath
            txtTargetFolder.Select(txtTargetFolder.Text.Length, 0)
        End If
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' The path is rebuilt from the two boxes joined by "\", so "C:\Books" and "novel.epub"
        ' give "C:\Books\novel.epub". Edits to either box change which file is used.
        Dim Source As String = txtSourceFolder.Text & "\" & txtSourceFilename.Text
        If File.Exists(Source) Then
            Dim Target As String = txtTargetFolder.Text & "\" & txtTargetFilename.Text & ".docx"
            ' An existing .docx is never overwritten here. The user must rename the target or
            ' choose another folder.
            If File.Exists(Target) Then
                MsgBox(My.Resources.AWordDocumentOfThatNameAlreadyExists)
                Exit Sub
            Else
                ' On any nonzero code the form stays open with its values, so the user can change
                ' them and retry.
                If 0 = MakeDocxFromEPUB(Source, Target) Then
                    MsgBox(String.Format(My.Resources.YourEPUBHasBeenConvertedToAWordDocument, txtSourceFilename.Text, txtTargetFilename.Text & ".docx"))
                    ' /Select opens Explorer on the folder with the new file highlighted.
                    System.Diagnostics.Process.Start("explorer.exe", "/Select,""" & Target & """")
                    Me.Close()
                    Exit Sub
                End If
            End If
        Else
            MsgBox(My.Resources.PleaseChooseAnEPUBFileToConvert)
        End If
    End Sub
    ''' <summary>
    ''' Converts one EPUB with Pandoc and returns 0 only when Pandoc exits with 0 and the .docx
    ''' exists. Otherwise it returns 1 if Pandoc was still running and responding, 2 if it was
    ''' killed, not found or could not be run, 3 if it exited with 0 but wrote no file, or else
    ''' Pandoc's own exit code. Callers count only 0 as success.
    ''' </summary>
    Function MakeDocxFromEPUB(EPUBFile As String, docxFile As String) As Integer
        ' Pandoc is searched for in order: beside this program, then under Program Files, then
        ' under Program Files (x86). The last path tried is the one named in the not-found
        ' message.
        Dim PandocExe As String = Application.StartupPath & "\pandoc.exe"
        If Not File.Exists(PandocExe) Then PandocExe = My.Computer.FileSystem.SpecialDirectories.ProgramFiles & "\DAISY\WordToEPUB\pandoc.exe"
        If Not File.Exists(PandocExe) Then PandocExe = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86) & "\DAISY\WordToEPUB\pandoc.exe"
        If File.Exists(PandocExe) Then
            ' txtAbout is overwritten with the conversion status, and progress squares are
            ' appended to it below.
            txtAbout.Text = String.Format(My.Resources.Converting0To1, EPUBFile, docxFile)
            ' One first wait plus up to MaxRetries more, at 250 ms each, gives about 101 × 250
            ' ms = 25.25 seconds before giving up.
            Dim WaitMilliseconds As Integer = 250
            Dim MaxRetries As Integer = 100
            Dim arguments As String
            Try
                Using p As New Process
                    Dim retry As Integer
                    Dim errorText As String
                    ' The input and output paths are quoted so spaces survive. -s asks for a
                    ' standalone document, and -o names the output, whose .docx extension lets
                    ' Pandoc pick the format.
                    arguments = """" & EPUBFile & """ "
                    arguments &= " -s  -o "
                    arguments &= """" & docxFile & """"
                    p.StartInfo.FileName = PandocExe
                    p.StartInfo.Arguments = arguments
                    ' Streams can be redirected only when UseShellExecute is False.
                    p.StartInfo.UseShellExecute = False
                    p.StartInfo.RedirectStandardOutput = True
                    p.StartInfo.RedirectStandardError = True
                    p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                    p.StartInfo.CreateNoWindow = True
                    p.Start()
                    ' The first wait plus up to MaxRetries further waits bounds how long this loop
                    ' blocks before the code falls through to the still-running checks.
                    If Not p.HasExited Then
                        ' Give it chance to run/exit
                        p.WaitForExit(WaitMilliseconds)
                        retry = 1
                        Do While retry <= MaxRetries And p.HasExited = False
                            ' One square is added per extra wait, as a progress indicator.
                            txtAbout.Text &= "□"
                            p.WaitForExit(WaitMilliseconds)
                            retry += 1
                        Loop
                    End If
                    ' ReadToEnd returns only when Pandoc closes its error stream, normally when it
                    ' exits. So this call can wait beyond the retry loop.
                    Using textReader As StreamReader = p.StandardError
                        errorText = textReader.ReadToEnd()
                    End Using
                    ' This branch runs only if Pandoc is still running after its error stream
                    ' closed. Code 1 means it was still responding and was asked to close, and
                    ' code 2 means it was killed.
                    If p.HasExited = False Then
                        If p.Responding Then
                            p.CloseMainWindow()
                            p.Dispose()
                            Return 1
                        Else
                            p.Kill()
                            Return 2
                        End If
                    Else
                        ' Any error output is shown even when the exit code is 0, because Pandoc
                        ' can warn and still succeed.
                        If errorText <> "" Then
                            MsgBox(String.Format(My.Resources.ErrorsWhenConverting, errorText, EPUBFile), MsgBoxStyle.OkCancel, My.Resources.ErrorMessages)
                        End If
                        If p.ExitCode <> 0 Then
                            ' http://pandoc.org/MANUAL.html
                            Select Case p.ExitCode
                                Case 64
                                    MsgBox("Pandoc reports 'Parse Error (64)' - aborting conversion")
                                Case 65
                                    MsgBox("Pandoc reports 'Parsec Error (65)' - aborting conversion")
                                Case 92
                                    MsgBox("Pandoc reports 'UTF8 Decoding Error (92)' - aborting conversion")
                                Case Else
                                    MsgBox(String.Format("Debugging message- pandoc exit code was {0}", p.ExitCode) & vbLf & p.StartInfo.FileName & " " & arguments)
                            End Select
                            ' Assigning to the function name sets the return value without
                            ' leaving. Control then runs to the end of the Using block, and that
                            ' value is returned.
                            MakeDocxFromEPUB = p.ExitCode
                        Else
                            ' An exit code of 0 alone is not trusted. The output file must also
                            ' exist, or code 3 is returned.
                            If Not File.Exists(docxFile) Then
                                MsgBox("Debugging message- pandoc exit code was 0 but the file was not created - " & Chr(34) & docxFile & Chr(34))
                                MakeDocxFromEPUB = 3
                            Else
                                MakeDocxFromEPUB = 0
                            End If
                        End If
                    End If
                    p.Dispose()
                End Using
            Catch ex As Exception
                ' Any exception, for example Start failing, is shown and reported as code 2, the
                ' same as Pandoc not being found.
                MsgBox(ex.Message, Title:=My.Resources.ErrorMessages)
                Return 2
            End Try
        Else
            ' Pandoc converter exe is not found
            MsgBox(My.Resources.CouldNotFindPandocAt & PandocExe & "'")
            Return 2
        End If
    End Function
    Private Sub btnAbout_Click(sender As Object, e As EventArgs) Handles btnAbout.Click
        ' The version constant is formatted into the resource text shown in the About box.
        MsgBox(String.Format(My.Resources.AboutEPUBToWord, EPUBToWordVersion), Title:=My.Resources.AboutEPUBToWordTitle)
    End Sub
End Class
