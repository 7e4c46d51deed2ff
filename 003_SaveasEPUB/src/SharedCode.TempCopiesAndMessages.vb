Imports System.IO
Imports System.IO.Compression
Imports System.Xml
Imports OpenXmlPowerTools
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports DocumentFormat.OpenXml
Imports Ionic.Zip
Imports System.Drawing.Imaging
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Partial Module SharedCode


    ''' <summary>
    ''' Works by counting each Roman unit from the top down, then using subtractive pairs wherever a
    ''' lower count reaches 4. For example, 1994 gives "M", then "CM", "XC", "IV", which is MCMXCIV.
    ''' An input of 0 returns "". Values of 4000 and above repeat "M", so 4000 gives "MMMM".
    ''' Negative values make StrDup throw.
    ''' </summary>
    Public Function NumberToRoman(ByVal nArabicValue As Integer) As String

        '**************************************************
        '--- Purpose, Inputs, Outputs, Notes -------------
        '     Convert an Arabic number to a Roman number
        'Inputs:  nArabicValue (1 - 3999)
        'Returns: A string containing a roman numeral
        '**************************************************------

        '--- variables
        Dim nNum As Integer             'nArabicValue
        Dim nThousands As Integer       'Number of thousands
        Dim n500s As Integer            'Number of five-hundreds
        Dim n100s As Integer
        Dim n50s As Integer
        Dim n10s As Integer
        Dim n5s As Integer
        Dim n1s As Integer

        'set the working value to the input
        nNum = nArabicValue

        'find the number of 1000's and subtract that value from nNum
        nThousands = nNum \ 1000
        nNum = nNum - (nThousands * 1000)

        'find the number of 500's and subtract that value from nNum
        n500s = nNum \ 500
        nNum = nNum - (n500s * 500)

        'find the number of 100's and subtract that value from nNum
        n100s = nNum \ 100
        nNum = nNum - (n100s * 100)

        'find the number of 50's and subtract that value from nNum
        n50s = nNum \ 50
        nNum = nNum - (n50s * 50)

        'find the number of 10's and subtract that value from nNum
        n10s = nNum \ 10
        nNum = nNum - (n10s * 10)

        'find the number of 5's and subtract that value from nNum
        n5s = nNum \ 5
        nNum = nNum - (n5s * 5)

        'the remainder should be 4 or less and represents the 1's
        n1s = nNum

        Dim sRoman As String = StrDup(nThousands, "M")

        ' After the 500s are taken out, n100s is at most 4. A count of 4 means either 400 ("CD")
        ' or, when a 500 was also taken, 900 ("CM").
        If n100s = 4 Then
            If n500s = 1 Then
                sRoman = sRoman & "CM"
            Else
                sRoman = sRoman & "CD"
            End If
        Else
            sRoman = sRoman & StrDup(n500s, "D")
            sRoman = sRoman & StrDup(n100s, "C")
        End If

        ' Same rule one place down: 40 gives "XL", 90 gives "XC".
        If n10s = 4 Then
            If n50s = 1 Then
                sRoman = sRoman & "XC"
            Else
                sRoman = sRoman & "XL"
            End If
        Else
            sRoman = sRoman & StrDup(n50s, "L")
            sRoman = sRoman & StrDup(n10s, "X")
        End If

        ' Same rule for units: 4 gives "IV", 9 gives "IX".
        If n1s = 4 Then
            If n5s = 1 Then
                sRoman = sRoman & "IX"
            Else
                sRoman = sRoman & "IV"
            End If
        Else
            sRoman = sRoman & StrDup(n5s, "V")
            sRoman = sRoman & StrDup(n1s, "I")
        End If

        'return the roman numeral
        Return sRoman

    End Function

    ''' <summary>
    ''' Returns 0 when fout exists at the end. It returns 1 when the process was still running and
    ''' responding, or when no output file appears. It returns 2 when the process had to be killed.
    ''' </summary>
    Public Function ConvertODTtoDOCX(ByVal fin As String, ByVal fout As String) As Integer

        'Conversion is done either with pandoc or LibreOffice Writer

        'Timing
        Dim stopwatchObject As New Stopwatch
        stopwatchObject.Start()

        '--- Variables
        Dim appName As String
        Dim args As String

        'Which application to use?
        If FrmWordToEPUB.WriterAppDetected Then
            appName = GetPathToWriter() & "\" & "soffice.com"
            ' LibreOffice takes only an output folder and names the result after the input with a
            ' .docx extension. The rename further down depends on this. Paths are quoted so spaces
            ' in them survive.
            args = "--convert-to docx --outdir """ & System.IO.Path.GetDirectoryName(fout) & """ """ & fin & """"
            FrmWordToEPUB.logger.Debug("Converting odt to docx with LibreOffice Writer")
        Else
            appName = Application.StartupPath & "\pandoc.exe"
            ' Pandoc writes straight to fout, so no rename is needed on this path.
            args = """" & fin & """ -f odt -t docx -o """ & fout & """"
            FrmWordToEPUB.logger.Debug("Converting odt to docx with pandoc")
        End If


        '--- Start the conversion process
        Using p As New Process
            p.StartInfo.FileName = appName
            p.StartInfo.Arguments = args
            p.StartInfo.UseShellExecute = False
            p.StartInfo.RedirectStandardOutput = True
            p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            p.StartInfo.CreateNoWindow = True

            '--- Timeout variables
            Dim timeOutLoop As Integer
            ' One initial wait plus up to 3500 more waits of 1000 ms gives a limit of about 3501
            ' seconds, just under an hour.
            Dim sleepInt As Integer = 1000
            Dim sysPath As String = Environment.GetFolderPath(Environment.SpecialFolder.System)

            FrmWordToEPUB.logger.Debug("Start process")
            p.Start()
            FrmWordToEPUB.logger.Debug("Process started")

            If p.HasExited Then
                FrmWordToEPUB.logger.Debug("The process exited already")
            Else
                FrmWordToEPUB.logger.Debug("Initial wait starting for ms: " & sleepInt)
                '--- Wait for the conversion to finish
                p.WaitForExit(sleepInt)
                FrmWordToEPUB.logger.Debug("Start timeout loop")
                timeOutLoop = 1
                FrmWordToEPUB.logger.Debug("Entering loop with timeOutLoop as " & timeOutLoop & " and p.HasExited as " & p.HasExited)
                Do While timeOutLoop <= 3500 And Not p.HasExited
                    FrmWordToEPUB.logger.Debug("In loop with timeOutLoop count as " & timeOutLoop)
                    p.WaitForExit(sleepInt)
                    timeOutLoop += 1
                Loop

            End If

            stopwatchObject.Stop()
            FrmWordToEPUB.logger.Debug("timeOutLoop is " & timeOutLoop)

            ' Returning here skips the rename and the existence checks below.
            If Not p.HasExited Then 'Conversion did not complete before timeout
                If p.Responding Then
                    p.CloseMainWindow()
                    p.Dispose()
                    Return 1
                Else
                    p.Kill()
                    Return 2
                End If
            End If

            If p.ExitCode <> 0 Then
                MsgBox(String.Format("Debugging message- exit code was {0}", p.ExitCode) & vbLf &
                       p.StartInfo.FileName & " " & args)
                ConvertODTtoDOCX = p.ExitCode
            ElseIf Not IO.File.Exists(fout) Then
                '--- Renamed wrongly by LibreOffice?
                If IO.File.Exists(Path.ChangeExtension(fout, "docx")) Then
                    FrmWordToEPUB.logger.Debug("ODT file was converted to : " & Path.ChangeExtension(fout, "docx"))
                    Try
                        ' RenameFile takes a bare new name, not a path, so the file stays in the
                        ' same folder.
                        My.Computer.FileSystem.RenameFile(Path.ChangeExtension(fout, "docx"), Path.GetFileName(fout))
                        If IO.File.Exists(fout) Then
                            FrmWordToEPUB.logger.Debug("Renamed file")
                        End If
                        FrmWordToEPUB.logger.Debug("ODT file was converted to : " & Path.ChangeExtension(fout, "w2e"))
                    Catch ex As Exception
                        FrmWordToEPUB.logger.Debug("Exception thrown when renaming file")
                    End Try
                End If
            End If

            ' Whatever the exit code, this check decides the result. It overwrites any value set
            ' above with 0 or 1.
            If IO.File.Exists(fout) Then
                FrmWordToEPUB.logger.Debug("Soffice conversion completed with exit code 0 and the docx file is there")
                ConvertODTtoDOCX = 0
            Else
                FrmWordToEPUB.logger.Debug($"Debugging message- the file was not created - {""""c}{fout}{""""c}")
                FrmWordToEPUB.logger.Debug("Debugging message- exit code was " & p.ExitCode)
                ConvertODTtoDOCX = 1
            End If

            p.Dispose()

        End Using

    End Function


    ''' <summary>
    ''' Returns 3 when the name does not end in ".odt", and 1 when a stale working file cannot be
    ''' removed. It returns 2 when the copy fails or no converted file appears, and 0 on success.
    ''' </summary>
    Public Function ConvertAndCopyWriterDocumentToTemp(ByVal filename As String, ByVal tempFolder As String) As Integer

        'Copies an odt (Writer) document to the temporary working directory

        '--- Check parameters are valid
        If Right(filename, 4) <> ".odt" Then
            VerboseMessage(My.Resources.Resources.TheFilenameAppearsNotToEndWithOdt)
            Return 3
        End If

        '--- Delete working file if it exists
        Dim tempFHandle As String = tempFolder & "\" & FrmWordToEPUB.TempWordFile
        If File.Exists(tempFHandle) Then
            Try
                VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_CopyWordDocumentToTemp_Deleting_a_previous_instance_of_the_temporary_file)
                File.Delete(tempFHandle)
            Catch ex As Exception
                VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_CopyWordDocumentToTemp_Error_when_deleting_temporary_file_ & ex.Message)
            End Try
            '--- Check file was deleted
            If File.Exists(tempFHandle) Then
                VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_CopyWordDocumentToTemp_Unable_to_delete_a_previous_instance_of_the_temporary_file_before_copying)
                Return 1
            End If
        End If

        '--- Copy Writer file to temp working directory
        Try
            System.IO.File.Copy(filename, tempFolder & "\WordToEPUB.odt", True)
        Catch ex As Exception
            VerboseMessage(ex.Message)
            Return 2
        End Try

        '--- Convert odt to the useful docx format
        '--- Use *.w2e extension for the converted Wordprocessing ML
        ConvertODTtoDOCX(tempFolder & "\WordToEPUB.odt", tempFHandle)

        If File.Exists(tempFHandle) Then
            VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_CopyWordDocumentToTemp_File_copy_success)
            ValidateWordDocument(tempFHandle)
            Return 0
        Else
            VerboseMessage(My.Resources.Resources.FileCopyError)
            Return 2
        End If

    End Function


    ''' <summary>
    ''' Same return codes as ConvertAndCopyWriterDocumentToTemp, but for ".docx". The file is copied
    ''' as-is under the .w2e working name.
    ''' </summary>
    Public Function CopyWordDocumentToTemp(ByVal filename As String, ByVal tempFolder As String) As Integer

        'Copies a Word (.docx) file to the temporary working directory

        '--- Check parameters are valid
        If Right(filename, 5) <> ".docx" Then
            VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_CopyWordDocumentToTemp_The_filename_appears_not_to_end_with__docx)
            Return 3
        End If

        '--- Delete working file if it exists
        Dim tempFHandle As String = tempFolder & "\" & FrmWordToEPUB.TempWordFile
        ' File.Copy without overwrite throws if the destination exists, so any earlier working
        ' copy must be deleted first.
        If File.Exists(tempFHandle) Then
            Try
                VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_CopyWordDocumentToTemp_Deleting_a_previous_instance_of_the_temporary_file)
                File.Delete(tempFHandle)
            Catch ex As Exception
                VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_CopyWordDocumentToTemp_Error_when_deleting_temporary_file_ & ex.Message)
            End Try
            '--- Check file was deleted
            If File.Exists(tempFHandle) Then
                VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_CopyWordDocumentToTemp_Unable_to_delete_a_previous_instance_of_the_temporary_file_before_copying)
                Return 1
            End If
        End If

        '--- Copy Word file to temp working directory
        Try
            System.IO.File.Copy(filename, tempFHandle)
        Catch ex As Exception
            VerboseMessage(ex.Message)
            FrmWordToEPUB.logger.Debug("Exception when attempting to copy the source Word file to the temporary folder: " & ex.Message)
        End Try

        ' Copy errors are only reported above. This existence check is what decides the return
        ' value.
        If File.Exists(tempFHandle) Then
            VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_CopyWordDocumentToTemp_File_copy_success)
            Return 0
        Else
            VerboseMessage(My.Resources.Resources.FileCopyError)
            FrmWordToEPUB.logger.Debug("Unable to copy the source Word file to the temporary folder")
            Return 2
        End If

    End Function


    ''' <summary>
    ''' Keeps the source file name in the temporary folder. Returns 3 when the source is missing, 1
    ''' when an existing copy cannot be deleted, 2 when the copy fails, and 0 on success.
    ''' </summary>
    Public Function CopyFileToTemp(ByVal filename As String, ByVal tempFolder As String) As Integer

        'Copies a file to the temporary working directory

        '--- Check source file exists
        If Not System.IO.File.Exists(filename) Then
            VerboseMessage("Cannot find source file when trying to copy in CopyFileToTemp (" & filename & ")")
            Return 3
        End If

        '--- Delete working file if it exists
        Dim tempFHandle As String = tempFolder & "\" & Path.GetFileName(filename)
        If File.Exists(tempFHandle) Then
            Try
                File.Delete(tempFHandle)
            Catch ex As Exception
                VerboseMessage("Exception thrown when trying to delete a file in CopyFileToTemp: " & ex.Message)
            End Try
            '--- Check file was deleted
            If File.Exists(tempFHandle) Then
                VerboseMessage("Unable to delete a file in the temporary folder")
                Return 1
            End If
        End If

        '--- Copy file to temp working directory
        Try
            File.Copy(filename, tempFHandle)
        Catch ex As Exception
            VerboseMessage("Exception thrown when trying to copy a file in CopyFileToTemp: " & ex.Message)
        End Try

        If File.Exists(tempFHandle) Then
            Return 0
        Else
            VerboseMessage("Unsuccessful when trying to copy a file in CopyFileToTemp: ")
            Return 2
        End If

    End Function


    ''' <summary>
    ''' In console mode there is nothing to clear.
    ''' </summary>
    Public Sub ClearMessages()

        If showGUI Then
            FrmWordToEPUB.TxtMessages.Text = ""
        End If

    End Sub


    ''' <summary>
    ''' With append False the box is cleared first, so only this message remains. The console always
    ''' gets a full line.
    ''' </summary>
    Public Sub ShowMessage(ByVal info As String, ByVal append As Boolean)

        If showGUI Then
            If append Then
                FrmWordToEPUB.TxtMessages.AppendText(vbCrLf & info)
            Else
                FrmWordToEPUB.TxtMessages.Text = ""
                FrmWordToEPUB.TxtMessages.AppendText(info)
            End If
        Else
            Console.WriteLine(info)
        End If

    End Sub


    ''' <summary>
    ''' No line break is added, so callers can build one line from several pieces. With the form
    ''' shown but verbose messages turned off, the text goes to the console instead.
    ''' </summary>
    Public Sub AddToMessage(ByVal info As String)

        If (showGUI And My.Settings.VerboseMessages) Then
            FrmWordToEPUB.TxtMessages.AppendText(info)
        Else
            Console.Write(info)
        End If

    End Sub


    ''' <summary>
    ''' Replaces the whole box with the latest progress line rather than appending. Nothing is
    ''' written in console mode or when verbose messages are off.
    ''' </summary>
    Public Sub DynamicMessage(ByVal info As String)
        'For progress messages

        If (showGUI And My.Settings.VerboseMessages) Then
            FrmWordToEPUB.TxtMessages.Text = vbCrLf & info
            ' Places the caret at the end of the text.
            FrmWordToEPUB.TxtMessages.SelectionStart = FrmWordToEPUB.TxtMessages.Text.Length + 1
        End If

    End Sub


    ''' <summary>
    ''' As with AddToMessage, with the form shown but verbose messages off, output goes to the
    ''' console.
    ''' </summary>
    Public Sub VerboseMessage(ByVal info As String)
        'For progress messages

        If (showGUI And My.Settings.VerboseMessages) Then
            FrmWordToEPUB.TxtMessages.AppendText(vbCrLf & info)
        Else
            Console.WriteLine(info)
        End If

    End Sub

    Public Sub ImportantMessage(ByVal msgText As String)

        If showGUI Then
            ' Blocks until the user closes the box.
            MsgBox(msgText)
        Else
            Console.WriteLine(msgText)
        End If

    End Sub

    ''' <summary>
    ''' attributes must not be Nothing, since its Length is read. Pass "" when there are no
    ''' attributes. The text is wrapped as opening tag, text, then the closing marker with the same
    ''' name.
    ''' </summary>
    Public Sub InsertTag(ByVal run As Run, ByVal name As String, ByVal attributes As String)

        Dim tag As Object

        '--- Build the opening tag
        If attributes.Length > 0 Then

            ' A single space separates the name from the attribute string.
            tag = tagOpenStartMarker + name + " " + attributes + tagEndMarker

        Else

            tag = tagOpenStartMarker + name + tagEndMarker

        End If
        '--- Insert it
        For Each child In run.ChildElements.ToList()
            ' Only Text elements directly under the run are changed; tabs, breaks and other
            ' children are left alone. A run with two Text elements gets two separate tag pairs.
            If child.GetType Is GetType(DocumentFormat.OpenXml.Wordprocessing.Text) Then
                run.ReplaceChild(Of DocumentFormat.OpenXml.Wordprocessing.Text)(
                    New DocumentFormat.OpenXml.Wordprocessing.Text(
                        tag + child.InnerText + tagCloseStartMarker + name + tagEndMarker
                    ), child)
            End If

        Next

    End Sub


    ''' <summary>
    ''' Returns True only if at least one paragraph style with a heading level was recorded. Any
    ''' exception while reading ends the scan and keeps the result reached so far.
    ''' </summary>
    Public Function BuildHeadingsArray(ByVal filename As String) As Boolean
        'Builds an array of Headings levels.  XML for style.xml looks like:
        '  <w:style w:type="paragraph" w:styleId="Heading1">
        '    <w:name w:val="heading 1"/>
        '    <w:basedOn w:val="Normal"/>
        '    ... (MANY LINES)
        '    <w:outlineLvl w:val="1"/>
        '    ... (MANY LINES)
        '  </w:style>
        'So need to get document styles, then look for outlineLvl tag and value
        '  to convert from styleID to 0 to 9 levels.

        '-- Initialise array
        For n As Integer = 0 To 9
            ' Each entry becomes a "|"-delimited list such as "|Heading1|Title|". A search for "|"
            ' & id & "|" then cannot match part of a longer ID. Index 0 is never filled and stays
            ' "|".
            ParaStyleID(n) = "|"
        Next

        BuildHeadingsArray = False

        Try

            Using wordDoc As WordprocessingDocument = WordprocessingDocument.Open(filename, True)

                '--- Get styles part
                Dim partStyleDefinitions As StyleDefinitionsPart = wordDoc.MainDocumentPart.StyleDefinitionsPart
                Dim styleDefinitionsDoc As XElement = OpenXmlPowerTools.PtOpenXmlExtensions.GetXDocument(partStyleDefinitions).Root
                Dim w As XNamespace = "http://schemas.openxmlformats.org/wordprocessingml/2006/main"
                For Each style As XElement In styleDefinitionsDoc.Descendants(w + "style")
                    Dim StyleID As String = ""
                    If (style.Attribute(w + "styleId") IsNot Nothing) Then
                        StyleID = style.Attribute(w + "styleId").Value
                    End If
                    Dim StyleType As String = ""
                    If (style.Attribute(w + "type") IsNot Nothing) Then
                        StyleType = style.Attribute(w + "type").Value
                    End If
                    If StyleType = "paragraph" Then
                        Dim lev As String = OpenXmlPowerToolsUtilities.GetEffectiveHeadingLevel(partStyleDefinitions, StyleID)
                        If lev <> "" Then
                            Dim levNum As Integer = 0
                            Try
                                ' "/" is the character just below "0". So level "0" gives index 1
                                ' and level "8" gives index 9.
                                levNum = Asc(lev) - Asc("/")
                            Catch ex As Exception
                                FrmWordToEPUB.logger.Debug("Exception thrown getting heading level: " & ex.Message)
                            End Try
                            If levNum > 0 Then
                                ' lev is converted to a number for this comparison. Levels "0" to
                                ' "8" pass, and each maps one place higher in ParaStyleID.
                                If lev >= 0 And lev < 9 Then
                                    'Heading level styles start at "0", not "1"
                                    ParaStyleID(levNum) &= StyleID & "|"
                                    FrmWordToEPUB.logger.Debug("Heading style analysis: " & StyleID & " " & lev)
                                    BuildHeadingsArray = True
                                End If
                            End If
                        End If
                    End If
                Next
            End Using
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown when gettinh heading styles: " & ex.Message)
        End Try

    End Function

End Module
