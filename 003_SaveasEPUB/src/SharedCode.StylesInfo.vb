Imports System.Runtime.InteropServices.Marshal
Imports System.Text.RegularExpressions
Imports log4net
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports System.Xml
Imports System.IO
Imports System.IO.Packaging
Imports Ionic.Zip

Partial Module SharedCode

    'Get dictionary of paragraph style names and language 
    Public Function GetStylesInfo(ByVal filename As String) As Boolean
        ' Fills paraStyleLang, runStyleLang, paragraphStyles and characterStyles from the styles
        ' part. paraStyleLang and runStyleLang must already be created. Any exception ends the
        ' work and returns False; otherwise it returns True.
        FrmWordToEPUB.logger.Debug("Getting styles info")
        Try

            Const wNS As String = "http://schemas.openxmlformats.org/wordprocessingml/2006/main"
            Dim XDocStyles As XDocument = Nothing
            Dim pStyleID As String       'Paragraph styleID
            Dim strStyleName As String 'Paragraph style name
            Dim rStyleID As String 'Run styleID
            Dim bolDefault As Boolean 'Flag to note default style

            defaultParaLang = ""

            Using wDoc As Package = Package.Open(filename, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim docRel As PackageRelationship =
            wDoc.GetRelationshipsByType(
                "http://schemas.openxmlformats.org/officeDocument/2006/relationships/" &
                "officeDocument").FirstOrDefault()
                If docRel IsNot Nothing Then
                    ' Package-level relationships are relative to the package root, so the target
                    ' is resolved against "/".
                    Dim partUri As Uri = PackUriHelper _
                        .ResolvePartUri(New Uri("/", UriKind.Relative), docRel.TargetUri)
                    Dim mainPart As PackagePart = wDoc.GetPart(partUri)

                    ' Load main document part
                    Dim mainDoc As XDocument = XDocument.Load(XmlReader.Create(mainPart.GetStream()))

                    ' The relationship type to fetch...
                    Dim stylesRelType As String =
                        "http://schemas.openxmlformats.org/officeDocument/2006/relationships/styles"

                    ' Get the first relationship with that type (there *should* only be ONE)
                    ' ... from ANY not external source.
                    Dim stylesRel As PackageRelationship =
                        mainPart.GetRelationshipsByType(stylesRelType).FirstOrDefault()
                    ' The styles part is found through the main document part's relationships and
                    ' resolved against that part's URI. If either part is missing, XDocStyles
                    ' stays Nothing.
                    If stylesRel IsNot Nothing Then
                        ' Use the relationship URI to get the part Uri
                        Dim stylesUri As Uri = PackUriHelper.ResolvePartUri(partUri, stylesRel.TargetUri)

                        ' Fetch the styles part.
                        XDocStyles = XDocument.Load(XmlReader.Create(wDoc.GetPart(stylesUri).GetStream()))
                    End If
                End If
            End Using

            ' The tables are cleared before XDocStyles is used. A document without a styles part
            ' therefore leaves them empty, and the Nothing reference at the next step sends the
            ' call to the outer handler.
            paraStyleLang.Clear()
            runStyleLang.Clear()
            FrmWordToEPUB.paragraphStyles.Clear()
            FrmWordToEPUB.characterStyles.Clear()

            Dim paraStyleElements As IEnumerable(Of XElement) = XDocStyles.Root.Elements(XName.Get("style", wNS)) _
               .Where(Function(style)
                          Return CStr(style.Attribute(XName.Get("type", wNS))) = "paragraph"
                      End Function) _
               .Select(Function(style) style)

            Dim charStyleElements As IEnumerable(Of XElement) = XDocStyles.Root.Elements(XName.Get("style", wNS)) _
               .Where(Function(style)
                          Return CStr(style.Attribute(XName.Get("type", wNS))) = "character"
                      End Function) _
               .Select(Function(style) style)

            Dim sParas As String
            For Each paraStyle In paraStyleElements
                ' The regexes below match the serialized text, so they depend on the "w:" prefix
                ' and on the order in which attributes are written.
                sParas = paraStyle.ToString
                Dim nameRegex As Regex = New Regex("<w:name w:val=""([^""]*)""")
                Dim nameMatch As Match = nameRegex.Match(sParas)
                If nameMatch.Success Then
                    strStyleName = nameMatch.Groups(1).Value
                End If

                Dim idRegex As Regex = New Regex("w:styleId=""([^""]*)""")
                Dim idMatch As Match = idRegex.Match(sParas)
                If idMatch.Success Then
                    pStyleID = idMatch.Groups(1).Value
                End If

                Dim defaultRegex As Regex = New Regex("w:default=""1""")
                Dim defaultMatch As Match = defaultRegex.Match(sParas)
                If defaultMatch.Success Then
                    bolDefault = True
                Else
                    bolDefault = False
                End If

                ' strStyleName and pStyleID are not reset between styles. A style with no name or
                ' ID match keeps the previous style's value.
                If strStyleName <> "" And pStyleID <> "" Then
                    Try
                        ' The key is the style name with its case kept. A repeated name is only
                        ' logged.
                        FrmWordToEPUB.paragraphStyles.Add(strStyleName, pStyleID)
                    Catch ex As Exception
                        FrmWordToEPUB.logger.Debug("Exception thrown adding to paragraphStyles, probably trying to add duplicate style name")
                    End Try

                End If

                Dim langTag As String = ""

                Dim langRegex As Regex =
                        New Regex("<w:lang w:val=""([^""]*)"".*\/>")  ' latin language
                Dim langMatch As Match = langRegex.Match(sParas)
                If langMatch.Success Then
                    langTag = "lati_"
                Else
                    Dim langRegex2 As Regex =
                            New Regex("<w:lang.*w:bidi=""([^""]*)"".*\/>")  ' Right to left language
                    langMatch = langRegex2.Match(sParas)
                    If langMatch.Success Then
                        langTag = "bidi_"
                    Else
                        Dim langRegex3 As Regex =
                                New Regex("<w:lang.*w:eastAsia=""([^""]*).*"" \/>") ' Chinese/Japanese characters
                        langMatch = langRegex3.Match(sParas)
                        If langMatch.Success Then
                            langTag = "east_"
                        End If
                    End If
                End If

                If langMatch.Success Then
                    Dim lang As String = langMatch.Groups(1).Value
                    ' Example: "en-GB" stays "en-gb" and is stored as "lati_en-gb". "sr-Latn-RS"
                    ' is cut to "sr-la".
                    If lang.Length > 5 Then
                        lang = Left(lang, 5)
                    End If
                    If pStyleID <> "" And lang <> "" Then
                        Try
                            ' Dictionary.Add throws on a repeated style ID, so the first language
                            ' recorded for an ID is the one kept.
                            paraStyleLang.Add(pStyleID, langTag & lang.ToLower())
                            ' defaultParaLang is set only when the default paragraph style carries
                            ' a language. Otherwise it stays "".
                            If bolDefault Then
                                defaultParaLang = langTag & lang.ToLower()
                                FrmWordToEPUB.logger.Debug("Default para style is stylename:" & strStyleName & " styleID:" & pStyleID & " with language: " &
                                         defaultParaLang)
                            End If

                            FrmWordToEPUB.logger.Debug("StyleId " & pStyleID & " with lang " & langTag & " " & lang)
                        Catch ex As Exception
                            FrmWordToEPUB.logger.Debug("Exception thrown adding to langtags, probably trying to add duplicate style name")
                        End Try
                    End If
                End If

            Next

            Dim sRuns As String

            For Each charStyle In charStyleElements

                sRuns = charStyle.ToString

                Dim nameRegex As Regex = New Regex("<w:name w:val=""([^""]*)""")
                Dim nameMatch As Match = nameRegex.Match(sRuns)
                If nameMatch.Success Then
                    strStyleName = nameMatch.Groups(1).Value
                End If

                Dim idRegex As Regex = New Regex("w:styleId=""([^""]*)""")
                Dim idMatch As Match = idRegex.Match(sRuns)
                If idMatch.Success Then
                    rStyleID = idMatch.Groups(1).Value
                End If

                If strStyleName <> "" And rStyleID <> "" Then
                    Try
                        ' Unlike paragraph style names, character style names are lowercased for
                        ' the lookup key.
                        FrmWordToEPUB.characterStyles.Add(strStyleName.ToLower(), rStyleID)
                        FrmWordToEPUB.logger.Debug("Character style name  " & strStyleName.ToLower() _
                                         & " has ID  " & rStyleID)
                    Catch ex As Exception
                        FrmWordToEPUB.logger.Debug("Character style name  " & strStyleName _
                                         & " with ID  " & rStyleID & " NOT added to lookup table -duplicate?")
                    End Try

                End If

                ' Check for West European, Asian languages etc
                Dim langRegex As Regex =
                    New Regex("<w:lang w:val=""([^""]*)"" \/>")
                Dim langMatch As Match = langRegex.Match(sRuns)
                If Not langMatch.Success Then
                    ' Not found so look for Asian language
                    Dim langRegex2 As Regex =
                        New Regex("<w:lang w:bidi=""([^""]*)"" \/>")
                    langMatch = langRegex2.Match(sRuns)
                    If Not langMatch.Success Then
                        ' Not found so look for East European etc language
                        Dim langRegex3 As Regex = New Regex("<w:lang w:eastAsia=""([^""]*)"" \/>")
                        langMatch = langRegex3.Match(sRuns)
                    End If
                End If

                If langMatch.Success Then
                    Dim lang As String = langMatch.Groups(1).Value
                    If lang.Length > 5 Then
                        lang = Left(lang, 5)
                    End If
                    If rStyleID <> "" Then
                        ' This Add is not in its own Try. A repeated ID throws to the outer
                        ' handler and skips all remaining character styles.
                        runStyleLang.Add(rStyleID, lang.ToLower())
                        FrmWordToEPUB.logger.Debug("RunId " & rStyleID & " with lang " & lang)
                    End If
                End If

                ' Character styles linked to an outline level 6 paragraph style join that level
                Dim linkRegex As Regex = New Regex("  <w:link w:val=""(\w+)"" \/>")
                Dim linkMatch As Match = linkRegex.Match(sRuns)
                If linkMatch.Success Then
                    Dim linkedStyle As String = linkMatch.Groups(1).Value
                    ' ParaStyleID(6) holds "|"-terminated IDs (Nothing until the heading styles are
                    ' read), and Contains is a plain substring test. Example: "Heading6|" with link
                    ' "Heading6" becomes "Heading6|Heading6Char|".
                    If ParaStyleID(6) IsNot Nothing AndAlso ParaStyleID(6).Contains(linkedStyle) Then
                        ParaStyleID(6) &= rStyleID & "|"
                        FrmWordToEPUB.logger.Debug("*** New character style " & rStyleID & " added to the list for outline level 6 because it is linked to " & linkedStyle)
                    End If
                End If

            Next

            Return True

        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown when reading the styles: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when the requested styles part is absent. The document is opened read-only.
    ''' </summary>
    Public Function ExtractStylesPart(ByVal fileName As String, Optional ByVal getStylesWithEffectsPart As Boolean = True) As XDocument
        ' Given a WordprocessingDocument, this method gets the Xml for either the
        ' StylesWithEffectsPart (default) or StyleDefinitionsPart (if getStylesWithEffectsPart
        ' is set to false).

        ' Declare a variable to hold the XDocument.
        Dim styleDoc As XDocument = Nothing

        ' Open the document for read access and get a reference.
        Using document As WordprocessingDocument =
            WordprocessingDocument.Open(fileName, False)

            ' Get a reference to the main document part.
            Dim docPart As MainDocumentPart = document.MainDocumentPart

            ' Assign a reference to the appropriate part to the
            ' stylesPart variable.
            Dim stylesPart As StylesPart = Nothing
            If getStylesWithEffectsPart Then
                stylesPart = docPart.StylesWithEffectsPart
            Else
                stylesPart = docPart.StyleDefinitionsPart
            End If

            ' If the part exists, read it into the XDocument.
            If stylesPart IsNot Nothing Then
                Using reader As XmlReader =
                    XmlReader.Create(stylesPart.GetStream(
                        FileMode.Open, FileAccess.Read))

                    styleDoc = XDocument.Load(reader)
                End Using
            End If
        End Using
        ' Return the XDocument instance.
        Return styleDoc
    End Function

    Public Sub UnzipDocx(ByVal docxToUnzip As String, ByVal unzipPath As String)
        Try
            'Unzip Docx file using dotnetzip from https://dotnetzip.codeplex.com/

            Using zip As ZipFile = ZipFile.Read(docxToUnzip)
                ' Existing files under unzipPath are overwritten. Failures are only logged, so the
                ' caller cannot tell a partial or failed extraction from success.
                zip.ExtractAll(unzipPath, ExtractExistingFileAction.OverwriteSilently)
            End Using

        Catch ex As Exception

            FrmWordToEPUB.logger.Debug("Exception thrown when unzipping " & docxToUnzip & " -> " & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Search order is Program Files, then Program Files (x86), then the Desktop itself, then its
    ''' immediate subfolders. Only one folder level is checked, and the first hit is returned.
    ''' </summary>
    Function FindApp(ByVal fileToFind As String) As String
        Dim strFolders As String()
        Dim strAppLoc As String

        ' Look first for 64 bit version
        If Directory.Exists(My.Computer.FileSystem.SpecialDirectories.ProgramFiles) Then
            strFolders = Directory.GetDirectories(My.Computer.FileSystem.SpecialDirectories.ProgramFiles)
            For Each strFolder As String In strFolders
                FrmWordToEPUB.logger.Debug("Looking for " & fileToFind & " in folders under " & My.Computer.FileSystem.SpecialDirectories.ProgramFiles)
                Try

                    strAppLoc = strFolder & "\" & fileToFind
                    ' Check to see if the file exists
                    If Not File.Exists(strAppLoc) Then
                        ' Not found
                    Else
                        ' Found the file. Note location and quit
                        FindApp = strAppLoc
                        Exit Function

                    End If
                Catch ex As Exception

                End Try
            Next
        End If
        ' Next try 32bit version
        If Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)) Then
            strFolders = Directory.GetDirectories(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86))
            For Each strFolder As String In strFolders
                FrmWordToEPUB.logger.Debug("Looking for " & fileToFind & " in folders under " & Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86))
                Try

                    strAppLoc = strFolder & "\" & fileToFind
                    ' Check to see if the file exists
                    If File.Exists(strAppLoc) Then
                        ' Found the file. Note location and quit
                        FindApp = strAppLoc
                        Exit Function

                    End If
                Catch ex As Exception

                End Try
            Next
        End If
        ' Still not found, try Desktop folder
        FrmWordToEPUB.logger.Debug("Looking for " & fileToFind & " in folders under " & My.Computer.FileSystem.SpecialDirectories.Desktop)
        ' Check files directly in Desktop folder
        strAppLoc = My.Computer.FileSystem.SpecialDirectories.Desktop & "\" & fileToFind
        If Not File.Exists(strAppLoc) Then
            ' Not found
        Else
            ' Found the file. Note location
            FindApp = strAppLoc
            Exit Function

        End If
        ' Look in subfolders (a Linux home may have no Desktop folder)
        If Not Directory.Exists(My.Computer.FileSystem.SpecialDirectories.Desktop) Then Return ""
        strFolders = Directory.GetDirectories(My.Computer.FileSystem.SpecialDirectories.Desktop)
        For Each strFolder As String In strFolders
            Try

                strAppLoc = strFolder & "\" & fileToFind
                ' Check to see if the file is present
                If Not File.Exists(strAppLoc) Then
                    ' Not found
                Else
                    ' Found the file.
                    FindApp = strAppLoc
                    Exit Function

                End If
            Catch ex As Exception
                ' An exception on any Desktop subfolder stops the search and returns "". When
                ' nothing is found, the function returns Nothing, so callers must handle both.
                FindApp = ""
                Exit Function
            End Try
        Next

    End Function

End Module
