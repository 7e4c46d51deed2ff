Imports System.IO
Imports System.Runtime.InteropServices
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Validation
Imports DocumentFormat.OpenXml.CustomProperties
Imports DocumentFormat.OpenXml.VariantTypes
Imports Microsoft.Win32

Partial Module SharedCode

    ''' <summary>
    ''' The pandoc version this program was built and tested with. It is only logged beside the
    ''' version found by GetPandocVersion, so a different pandoc shows up in the log.
    ''' </summary>
    Private Const testedPandocVersion As String = "2.17.1.1"

    ''' <summary>
    ''' Names of the custom document properties that hold the metadata Word has no built-in
    ''' property for. Title, creator, description and subject go to the core properties.
    ''' </summary>
    Private ReadOnly customMetadataNames As String() = {"Contributor", "Subtitle", "Publisher", "Rights", "ISBN", "Date", "Source", "A11ySummary", "SourceDate"}

    ''' <summary>
    ''' Replaces every ampersand with a plus, so the text can go into the EPUB's XML as it stands.
    ''' Nothing gives "".
    ''' </summary>
    Public Function ReplaceAmpersandWithPlus(ByVal thisText As String) As String
        If String.IsNullOrEmpty(thisText) Then Return ""
        Return thisText.Replace("&", "+")
    End Function

    ''' <summary>
    ''' Replaces every ampersand with a semicolon, so "Smith &amp; Jones" becomes two entries when
    ''' the caller splits on semicolons. Nothing gives "".
    ''' </summary>
    Public Function ReplaceAmpersandWithSemicolon(ByVal thisText As String) As String
        If String.IsNullOrEmpty(thisText) Then Return ""
        Return thisText.Replace("&", ";")
    End Function

    ''' <summary>
    ''' The primary language subtag of a language code in lower case: "en-US" gives "en", "fr"
    ''' gives "fr". Nothing gives "".
    ''' </summary>
    Public Function JustTwoLanguageLetters(ByVal languageCode As String) As String
        If String.IsNullOrEmpty(languageCode) Then Return ""
        Return languageCode.Split("-"c, "_"c)(0).Trim.ToLower
    End Function

    ''' <summary>
    ''' Writes the metadata into the document: title, creator, description and subject into the
    ''' core properties, the rest into the custom properties named in customMetadataNames. An
    ''' empty value removes the property. A document open in Word is changed and saved through
    ''' Word, otherwise the file is changed with Open XML. Failures are logged only; the caller
    ''' checks the result with CheckDocumentProperties.
    ''' </summary>
    Public Sub SetDocumentProperties(fileName As String, title As String, creator As String, contributor As String,
                                     subtitle As String, publisher As String, rights As String, isbn As String,
                                     pubDate As String, description As String, source As String, a11ySummary As String,
                                     sourceDate As String, subject As String)
        Dim customValues As String() = {contributor, subtitle, publisher, rights, isbn, pubDate, source, a11ySummary, sourceDate}

        If ThisDocumentIsOpenInWord(fileName) Then
            FrmWordToEPUB.logger.Debug("Saving document properties through Word")
            Try
                Dim thisDocument As Object = GetOpenWordDocument(fileName)
                thisDocument.BuiltInDocumentProperties("Title").Value = title
                thisDocument.BuiltInDocumentProperties("Author").Value = creator
                thisDocument.BuiltInDocumentProperties("Comments").Value = description
                thisDocument.BuiltInDocumentProperties("Subject").Value = subject
                For i As Integer = 0 To customMetadataNames.Length - 1
                    SetDocumentCustomPropertyInterop(thisDocument.CustomDocumentProperties, customMetadataNames(i), customValues(i))
                Next
                thisDocument.Save()
            Catch ex As Exception
                FrmWordToEPUB.logger.Debug("Exception thrown when saving document properties through Word: " & ex.Message)
            End Try
            Exit Sub
        End If

        Try
            Using myDoc As WordprocessingDocument = WordprocessingDocument.Open(fileName, True)
                With myDoc.PackageProperties
                    .Title = EmptyToNothing(title)
                    .Creator = EmptyToNothing(creator)
                    .Description = EmptyToNothing(description)
                    .Subject = EmptyToNothing(subject)
                End With

                Dim myCustomProps As CustomFilePropertiesPart = myDoc.CustomFilePropertiesPart
                If myCustomProps Is Nothing Then
                    myCustomProps = myDoc.AddCustomFilePropertiesPart
                End If
                If myCustomProps.Properties Is Nothing Then
                    myCustomProps.Properties = New Properties()
                End If
                Dim props As Properties = myCustomProps.Properties

                For i As Integer = 0 To customMetadataNames.Length - 1
                    Dim thisName As String = customMetadataNames(i)
                    For Each oldProp As CustomDocumentProperty In props.Elements(Of CustomDocumentProperty)().Where(Function(p) p.Name IsNot Nothing AndAlso p.Name.Value = thisName).ToList()
                        oldProp.Remove()
                    Next
                    If Not String.IsNullOrEmpty(customValues(i)) Then
                        ' Property ids start at 2 and must be unique within the part.
                        Dim nextId As Integer = 2
                        For Each p As CustomDocumentProperty In props.Elements(Of CustomDocumentProperty)()
                            If p.PropertyId IsNot Nothing AndAlso p.PropertyId.Value >= nextId Then nextId = p.PropertyId.Value + 1
                        Next
                        Dim newProp As New CustomDocumentProperty()
                        newProp.FormatId = "{D5CDD505-2E9C-101B-9397-08002B2CF9AE}"
                        newProp.PropertyId = nextId
                        newProp.Name = thisName
                        newProp.VTLPWSTR = New VTLPWSTR(customValues(i))
                        props.AppendChild(newProp)
                    End If
                Next
                props.Save()
            End Using
            FrmWordToEPUB.logger.Debug("Document properties saved to " & fileName)
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown when saving document properties: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the properties SetDocumentProperties writes and returns True when every one holds
    ''' the given value. A missing property counts as "", and a document that cannot be read
    ''' gives False.
    ''' </summary>
    Public Function CheckDocumentProperties(fileName As String, title As String, creator As String, contributor As String,
                                            subtitle As String, publisher As String, rights As String, isbn As String,
                                            pubDate As String, description As String, source As String, a11ySummary As String,
                                            sourceDate As String, subject As String) As Boolean
        Dim customValues As String() = {contributor, subtitle, publisher, rights, isbn, pubDate, source, a11ySummary, sourceDate}
        Dim coreValues As String() = {title, creator, description, subject}
        Dim foundValues As String()

        If ThisDocumentIsOpenInWord(fileName) Then
            Try
                Dim thisDocument As Object = GetOpenWordDocument(fileName)
                foundValues = {CStr(thisDocument.BuiltInDocumentProperties("Title").Value), CStr(thisDocument.BuiltInDocumentProperties("Author").Value),
                               CStr(thisDocument.BuiltInDocumentProperties("Comments").Value), CStr(thisDocument.BuiltInDocumentProperties("Subject").Value)}
                For i As Integer = 0 To customMetadataNames.Length - 1
                    If Not CheckDocumentCustomPropertyInterop(thisDocument.CustomDocumentProperties, customMetadataNames(i), customValues(i)) Then Return False
                Next
            Catch ex As Exception
                FrmWordToEPUB.logger.Debug("Exception thrown when checking document properties through Word: " & ex.Message)
                Return False
            End Try
        Else
            Try
                Using myDoc As WordprocessingDocument = WordprocessingDocument.Open(fileName, False)
                    With myDoc.PackageProperties
                        foundValues = { .Title, .Creator, .Description, .Subject}
                    End With
                End Using
            Catch ex As Exception
                FrmWordToEPUB.logger.Debug("Exception thrown when checking document properties: " & ex.Message)
                Return False
            End Try
            For i As Integer = 0 To customMetadataNames.Length - 1
                If Not CheckDocumentCustomProperty(fileName, customMetadataNames(i), customValues(i)) Then
                    FrmWordToEPUB.logger.Debug("Custom document property differs: " & customMetadataNames(i))
                    Return False
                End If
            Next
        End If

        For i As Integer = 0 To coreValues.Length - 1
            ' Nothing compares equal to "" here, as in the custom property checks.
            If foundValues(i) <> coreValues(i) Then
                FrmWordToEPUB.logger.Debug("Core document property differs: " & i)
                Return False
            End If
        Next
        Return True
    End Function

    Private Function EmptyToNothing(thisValue As String) As String
        If String.IsNullOrEmpty(thisValue) Then Return Nothing
        Return thisValue
    End Function

    ''' <summary>
    ''' The document of that name among those open in Word, found as ThisDocumentIsOpenInWord
    ''' finds it; Nothing when Word does not hold it.
    ''' </summary>
    Private Function GetOpenWordDocument(fileName As String) As Object
        Dim wordApplication As Object = Marshal.GetActiveObject("Word.Application")
        For Each document As Object In wordApplication.Documents
            Dim thisFullPath As String = document.FullName
            If Left(thisFullPath, 8) = "https://" Then thisFullPath = ConvertToLocalFilePath(thisFullPath)
            If thisFullPath = fileName Then Return document
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Checks the document against the Open XML schema and logs what is wrong with it. Returns
    ''' the number of errors found, or -1 when the document cannot be opened.
    ''' </summary>
    Public Function ValidateWordDocument(ByVal fileName As String) As Integer
        Try
            Using myDoc As WordprocessingDocument = WordprocessingDocument.Open(fileName, False)
                Dim validator As New OpenXmlValidator()
                Dim errorCount As Integer = 0
                For Each validationError As ValidationErrorInfo In validator.Validate(myDoc)
                    errorCount += 1
                    ' The first few are enough to tell what went wrong.
                    If errorCount <= 10 Then
                        FrmWordToEPUB.logger.Debug("Validation error in " & validationError.Path?.XPath & ": " & validationError.Description)
                    End If
                Next
                FrmWordToEPUB.logger.Debug("Document validated with " & errorCount & " errors: " & fileName)
                Return errorCount
            End Using
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown when validating the document: " & ex.Message)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' The font file for a font family on this machine: from the Windows font list where there is
    ''' one, otherwise from fontconfig (its closest match), otherwise the first file in
    ''' /usr/share/fonts whose name starts with the family name. Returns "" when none is found.
    ''' </summary>
    Public Function GetFontPathAndFileName(ByVal fontFamily As String) As String
        If String.IsNullOrEmpty(fontFamily) Then Return ""

        ' Windows lists each font as "Family (TrueType)" or "Family Bold (TrueType)" pointing to a
        ' file, either a bare name in the Fonts folder or a full path for per-user fonts.
        Dim fontsFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Fonts)
        For Each hive As RegistryKey In {Registry.LocalMachine, Registry.CurrentUser}
            Try
                Using fontsKey As RegistryKey = hive.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Fonts")
                    If fontsKey IsNot Nothing Then
                        For Each valueName As String In fontsKey.GetValueNames()
                            If valueName.StartsWith(fontFamily & " (", StringComparison.OrdinalIgnoreCase) OrElse valueName.Equals(fontFamily, StringComparison.OrdinalIgnoreCase) Then
                                Dim fontFile As String = CStr(fontsKey.GetValue(valueName))
                                If Not Path.IsPathRooted(fontFile) Then fontFile = Path.Combine(fontsFolder, fontFile)
                                If File.Exists(fontFile) Then Return fontFile
                            End If
                        Next
                    End If
                End Using
            Catch ex As Exception
                FrmWordToEPUB.logger.Debug("Exception thrown when reading the font list: " & ex.Message)
            End Try
        Next

        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
            Try
                Using p As New Process
                    p.StartInfo.FileName = "fc-match"
                    p.StartInfo.Arguments = "-f ""%{file}"" """ & fontFamily.Replace("""", "") & """"
                    p.StartInfo.UseShellExecute = False
                    p.StartInfo.RedirectStandardOutput = True
                    p.StartInfo.CreateNoWindow = True
                    p.Start()
                    Dim fontFile As String = p.StandardOutput.ReadToEnd().Trim()
                    p.WaitForExit(10000)
                    If fontFile <> "" AndAlso File.Exists(fontFile) Then Return fontFile
                End Using
            Catch ex As Exception
                FrmWordToEPUB.logger.Debug("Exception thrown when running fc-match: " & ex.Message)
            End Try

            Try
                If Directory.Exists("/usr/share/fonts") Then
                    Dim familyFileName As String = fontFamily.Replace(" ", "").ToLower
                    For Each fontFile As String In Directory.GetFiles("/usr/share/fonts", "*.*", SearchOption.AllDirectories)
                        Dim ext As String = Path.GetExtension(fontFile).ToLower
                        If (ext = ".ttf" Or ext = ".otf") AndAlso Path.GetFileName(fontFile).ToLower.StartsWith(familyFileName) Then Return fontFile
                    Next
                End If
            Catch ex As Exception
                FrmWordToEPUB.logger.Debug("Exception thrown when searching for font files: " & ex.Message)
            End Try
        End If

        Return ""
    End Function

    ''' <summary>
    ''' The version of the pandoc beside the program, from the first line of "pandoc --version",
    ''' e.g. "2.17.1.1". Returns "" when pandoc does not run.
    ''' </summary>
    Public Function GetPandocVersion() As String
        Try
            Using p As New Process
                p.StartInfo.FileName = System.Windows.Forms.Application.StartupPath & "\pandoc.exe"
                p.StartInfo.Arguments = "--version"
                p.StartInfo.UseShellExecute = False
                p.StartInfo.RedirectStandardOutput = True
                p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                p.StartInfo.CreateNoWindow = True
                p.Start()
                Dim output As String = p.StandardOutput.ReadToEnd()
                p.WaitForExit(10000)
                ' The first line is the program name and its version: "pandoc 2.17.1.1", or
                ' "pandoc.exe 3.1.11" on Windows.
                Dim firstLine As String = output.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault()
                If firstLine Is Nothing Then Return ""
                Dim parts As String() = firstLine.Trim.Split(" "c)
                Return parts(parts.Length - 1)
            End Using
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown when getting the pandoc version: " & ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The newest pandoc version this program is known to work with.
    ''' </summary>
    Public Function LatestPandocVersion() As String
        Return testedPandocVersion
    End Function

    ''' <summary>
    ''' The application id of Thorium Reader installed from the Microsoft Store, found among the
    ''' Start menu apps; "" when it is not installed or there is no Store (any system other than
    ''' Windows).
    ''' </summary>
    Public Function GetThoriumReaderStoreVersionAppID() As String
        ' The caller compares by reference with "", so every miss returns the literal.
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return ""
        Try
            Using p As New Process
                p.StartInfo.FileName = "powershell.exe"
                p.StartInfo.Arguments = "-NoProfile -Command ""Get-StartApps | Where-Object { $_.Name -like '*Thorium*' } | ForEach-Object { $_.AppID }"""
                p.StartInfo.UseShellExecute = False
                p.StartInfo.RedirectStandardOutput = True
                p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                p.StartInfo.CreateNoWindow = True
                p.Start()
                Dim output As String = p.StandardOutput.ReadToEnd()
                p.WaitForExit(10000)
                ' Store apps have ids of the form PackageFamilyName!App; a desktop install shows
                ' up with a path instead.
                For Each appID As String In output.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                    If appID.Contains("!") Then
                        FrmWordToEPUB.logger.Debug("Thorium Reader Store app id: " & appID.Trim)
                        Return appID.Trim
                    End If
                Next
            End Using
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown when looking for Thorium Reader from the Store: " & ex.Message)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Windows opens a document, folder or mailto: link that Process.Start gets with UseShellExecute
    ''' in the program registered for it. Mono elsewhere only runs programs, so there the desktop's
    ''' opener, xdg-open on the PATH, is started with it instead; on Windows nothing changes.
    ''' </summary>
    Public Function OpenWithDesktop(startInfo As ProcessStartInfo) As ProcessStartInfo
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
            startInfo.Arguments = """" & startInfo.FileName.Replace("\", "/") & """"
            startInfo.FileName = "xdg-open"
        End If
        Return startInfo
    End Function

End Module
