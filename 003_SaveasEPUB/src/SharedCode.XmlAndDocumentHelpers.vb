Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Xml

Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing

Imports Microsoft.Office.Core
Imports Microsoft.Win32

Imports Word = Microsoft.Office.Interop.Word

Partial Module SharedCode

    Public Sub CoalesceTextInXmlDocument(ByRef xmlDocument As XmlDocument)
        Dim nsMgr As XmlNamespaceManager = New XmlNamespaceManager(xmlDocument.NameTable)
        nsMgr.AddNamespace("w", "http://schemas.openxmlformats.org/wordprocessingml/2006/main")
        Dim paragraphs As XmlNodeList
        ' The descendant axis also finds paragraphs nested in tables and text boxes.
        paragraphs = xmlDocument.SelectNodes("descendant::w:p", nsMgr)
        ' An exception in one paragraph ends the loop; paragraphs already processed keep their
        ' changes.
        Try
            For Each paragraph As XmlElement In paragraphs
                CoalesceTextInParagraph(paragraph)
            Next
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown in CoalesceTextInXmlDocument: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Concatenate adjacent runs that have the same formatting.
    ''' </summary>
    ''' <param name="wordDoc">Open WordprocessingDocument</param>
    Public Sub CoalesceText(ByRef wordDoc As WordprocessingDocument)
        Try
            ' Only the main part is rewritten, and the changes reach the package only through
            ' PutXmlDocument.
            Dim xmlDoc As XmlDocument = GetXmlDocument(wordDoc.MainDocumentPart)

            CoalesceTextInXmlDocument(xmlDoc)

            ' write the XmlDocument to the part
            PutXmlDocument(wordDoc.MainDocumentPart, xmlDoc)

        Catch ex As Exception
            ' Failures are logged and swallowed; if one happens before PutXmlDocument runs, the
            ' main part is left as it was.
            FrmWordToEPUB.logger.Debug("Exception thrown in CoalesceText: " & ex.Message)
        End Try
    End Sub

    Public Function GetXmlDocument(part As OpenXmlPart) As XmlDocument
        Dim xmlDoc As XmlDocument = New XmlDocument()
        Using partStream As Stream = part.GetStream()
            Using partReader As XmlReader = XmlReader.Create(partStream)
                xmlDoc.Load(partReader)
            End Using
        End Using

        Return xmlDoc
    End Function

    Public Sub PutXmlDocument(part As OpenXmlPart, xmlDoc As XmlDocument)
        ' FileMode.Create truncates the part first, so a shorter document leaves no old bytes
        ' behind.
        Using partStream As Stream = part.GetStream(FileMode.Create, FileAccess.Write)
            Using partWriter As XmlWriter = XmlWriter.Create(partStream)
                xmlDoc.Save(partWriter)
            End Using
        End Using
    End Sub

    Public Sub ExtractCoverThumbnail()
        ' Only an EMF thumbnail is looked for; any other thumbnail format produces the not-found
        ' log line.
        If File.Exists(FrmWordToEPUB.TempSpace & "\DOCXexpanded\docProps\thumbnail.emf") Then
            Try
                Using thumbImage As New ImageMagick.MagickImage(FrmWordToEPUB.TempSpace & "\DOCXexpanded\docProps\thumbnail.emf")
                    ' The output format follows the .jpg extension of the target path.
                    thumbImage.Write(FrmWordToEPUB.TempSpace & "\CoverThumbnail.jpg")
                End Using
                FrmWordToEPUB.logger.Debug("Thumbnail extracted")
            Catch emfExceptn As Exception
                FrmWordToEPUB.logger.Debug("Exception when converting thumbnail - " & emfExceptn.Message)
            End Try
        Else
            FrmWordToEPUB.logger.Debug("No thumbnail found in expanded Word document")
        End If
    End Sub

    Public Function AllClear(thisFile As String) As Boolean
        Try
            If File.Exists(thisFile) Then
                File.Delete(thisFile)
            End If
            ' The second check catches a delete that returned without removing the file; True
            ' means the path is free, including when it never existed.
            If File.Exists(thisFile) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Error deleting the file " & thisFile)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Simple function to append a paragraph to a Word document
    ''' </summary>
    ''' <param name="thisBody">Within this body</param>
    ''' <param name="thisText">Add this text string</param>
    ''' <param name="thisParaStyleID">Which paragraph style to use</param>
    ''' <remarks>If the named style is not found, or it is not specified, the default style is used.</remarks>
    Public Sub AppendParaToDocument(thisBody As Body,
                                    ByVal thisText As String,
                                    ByVal thisParaStyleID As String)
        ' Empty text adds nothing, not even an empty paragraph.
        If thisText = "" Then Exit Sub

        ' Add a paragraph with some text.
        Dim newPara1 As Paragraph = thisBody.AppendChild(New Paragraph())
        Dim newRun1 As Run = newPara1.AppendChild(New Run())
        newRun1.AppendChild(New Text(thisText))

        If thisParaStyleID <> "" Then
            ' Specify a paragraph style
            If newPara1.Elements(Of ParagraphProperties).Count() = 0 Then
                ' Paragraph properties must be the first child, so they are prepended ahead of the
                ' run.
                newPara1.PrependChild(Of ParagraphProperties)(New ParagraphProperties())
            End If
            Dim thisPP As ParagraphProperties = newPara1.ParagraphProperties
            If thisPP.ParagraphStyleId Is Nothing Then
                thisPP.ParagraphStyleId = New ParagraphStyleId()
            End If
            thisPP.ParagraphStyleId.Val = thisParaStyleID
        End If
    End Sub

    ''' <summary>
    ''' Parse an invalid URL
    ''' </summary>
    ''' <returns>The broken text as a generic URI to be re-inserted into the old document</returns>
    Public Function FixUri(ByVal brokenUri As String) As Uri
        ' The argument is not parsed; every call returns the same placeholder, which always
        ' parses, so the package can then be opened.
        Return New Uri("http://broken-link/")
    End Function

    ''' <summary>
    ''' Fix an invalid URL
    ''' </summary>
    ''' <param name="fs">The filestream of the document</param>
    ''' <param name="invalidUriHandler">Insert a generic URI for now</param>
    ''' <remarks>Invalid Uri is expected when a Word document contains a Uri object in a link, 
    ''' and the Uri object throws a System.UriFormatException when attempting to Open the relationship
    ''' Apply workaround to wrap the external relationship in a Uri object</remarks>
    Public Sub FixInvalidUri(ByVal fs As Stream, ByVal invalidUriHandler As Func(Of String, Uri))
        Dim count As Integer
        Dim relsNamespace As XNamespace = "http://schemas.openxmlformats.org/package/2006/relationships"
        ' Update mode needs a readable, writable, seekable stream, and the archive is written back
        ' to fs only when it is disposed at End Using.
        Using za As ZipArchive = New ZipArchive(fs, ZipArchiveMode.Update)
            ' ToList takes a snapshot, so entries can be deleted and re-created inside the loop
            ' without changing the collection being iterated.
            For Each entry As ZipArchiveEntry In za.Entries.ToList()
                If entry.Name.EndsWith(".rels") Then
                    Dim replaceEntry As Boolean = False
                    Dim entryXDoc As XDocument = Nothing
                    Using entryStream As Stream = entry.Open()
                        Try
                            entryXDoc = XDocument.Load(entryStream)
                            If (entryXDoc.Root IsNot Nothing AndAlso
                                entryXDoc.Root.Name.Namespace = relsNamespace) Then
                                ' Only external targets are tested, because internal targets are
                                ' relative part paths that would also fail absolute Uri parsing.
                                Dim externalRels =
                                    entryXDoc.Descendants(relsNamespace + "Relationship").
                                        Where(Function(r) _
                                              (r.Attribute("TargetMode") _
                                               IsNot Nothing) _
                                               AndAlso (r.Attribute("TargetMode") = "External"))
                                For Each rel In externalRels
                                    Dim target As String =
                                        CStr(rel.Attribute("Target"))
                                    If (target IsNot Nothing) Then
                                        Try
                                            ' The Uri is built only as a test and then dropped; a
                                            ' UriFormatException marks this target for
                                            ' replacement.
                                            Dim testUri As Uri = New Uri(target)
                                        Catch e As System.UriFormatException
                                            FrmWordToEPUB.logger.Debug("Found malformed URL")
                                            count += 1
                                            ' Whatever the handler returns becomes the new target;
                                            ' with FixUri every malformed link becomes the same
                                            ' placeholder address.
                                            Dim newUri As Uri = invalidUriHandler(target)
                                            rel.Attribute("Target").Value =
                                                newUri.ToString()
                                            replaceEntry = True
                                        End Try
                                    End If
                                Next rel
                            End If
                            ' Exit Try skips the handler below; an entry that is not well-formed
                            ' XML is skipped unchanged, and Continue For still disposes
                            ' entryStream.
                            Exit Try
                        Catch e As XmlException
                            Continue For
                        End Try
                    End Using
                    If replaceEntry Then
                        Dim fullName As String = entry.FullName
                        ' Re-creating the entry gives an empty stream, so shorter rewritten XML
                        ' cannot leave trailing bytes from the old content.
                        entry.Delete()
                        Dim newEntry As ZipArchiveEntry = za.CreateEntry(fullName)
                        Using writer As StreamWriter = New StreamWriter(newEntry.Open())
                            Using entryWriter As XmlWriter = XmlWriter.Create(writer)
                                entryXDoc.WriteTo(entryWriter)
                            End Using
                        End Using
                    End If
                End If
            Next
        End Using
        ' The count spans all relationship parts, so three bad links across two parts add a single
        ' warning line reporting 3.
        If (count > 0) Then
            FrmWordToEPUB.conversionWarnings += String.Format(My.Resources.WarningFoundAndFixedMalformed0URLS, count) & vbCrLf
        End If
    End Sub

    ''' <summary>
    ''' Strip contents between single quotes.
    ''' </summary>
    ''' <param name="thisString">A string containing at least two single quotes</param>
    ''' <param name="replacementText">Insert this between single quotes</param>
    Public Function ReplaceBetweenSingleQuotes(ByVal thisString As String,
                                               ByVal replacementText As String) As String
        ' The pattern is greedy and spans from the first quote to the last: "a 'b' c 'd' e" with
        ' "x" becomes "a 'x' e". With fewer than two quotes nothing matches and the string comes
        ' back unchanged.
        Dim quotesRegex As Regex = New Regex("\'.*\'", RegexOptions.IgnoreCase)
        ReplaceBetweenSingleQuotes = quotesRegex.Replace(thisString, "'" + replacementText + "'")
    End Function

    ''' <summary>
    ''' Re-format the incoming XML
    ''' </summary>
    ''' <param name="prettify">Adds tabs, carriage returns and newlines</param>
    Public Function FormatXML(ByVal incomingXML As String,
                                   prettify As Boolean,
                                   addnamespace As Boolean) As String
        Try
            Dim sb As New System.Text.StringBuilder()
            Dim xEle As XElement = XElement.Parse(incomingXML, LoadOptions.PreserveWhitespace)
            ' Whitespace between two inline elements is a space the reader shows, as in
            ' "<strong>a</strong> <em>b</em>", and stays; other whitespace-only text is layout and
            ' goes, so that the writer can indent.
            Dim inline As String() = {"a", "abbr", "b", "bdi", "bdo", "cite", "code", "dfn", "em", "i", "img", "kbd", "mark", "math", "q", "ruby", "s", "samp", "small", "span", "strong", "sub", "sup", "time", "u", "var", "audio", "video"}
            Dim isInline = Function(node As XNode) TypeOf node Is XElement AndAlso inline.Contains(CType(node, XElement).Name.LocalName)
            xEle.DescendantNodes.OfType(Of XText).Where(Function(t) t.NodeType = Xml.XmlNodeType.Text AndAlso t.Value.Trim(" "c, vbTab(0), vbCr(0), vbLf(0)) = "" AndAlso
                Not (isInline(t.PreviousNode) AndAlso isInline(t.NextNode))).ToList.Remove()
            ' The writer emits no declaration; the Encoding setting does not change the string
            ' built in sb.
            Dim xWriterSetting As XmlWriterSettings = New XmlWriterSettings() With {
                .OmitXmlDeclaration = True,
                .Encoding = New System.Text.UTF8Encoding(),
                .Indent = prettify, ' Prettify works by enabling indent
                .NewLineOnAttributes = prettify
            }

            Using xWriter As XmlWriter = XmlWriter.Create(sb, xWriterSetting)
                xEle.Save(xWriter)
            End Using

            ' When addnamespace is True, a UTF-8 declaration and an HTML doctype are prepended as
            ' text; prettify only decides whether line feeds separate them.
            If (addnamespace) Then
                If (prettify) Then
                    Return "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf &
                           "<!DOCTYPE html>" & vbLf &
                           sb.ToString()
                Else
                    Return "<?xml version=""1.0"" encoding=""UTF-8""?>" &
                           "<!DOCTYPE html>" &
                           sb.ToString()
                End If
            Else
                Return sb.ToString()
            End If

        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception when formatting XML: " & ex.Message)
            ' On any parse or write failure the input is returned unchanged, so only the log shows
            ' that formatting failed.
            Return incomingXML
        End Try
    End Function

    ''' <summary>
    ''' A heading pandoc sees keeps a mapped class beside its own: '<h1 class="x">{![class="y"}!}'
    ''' becomes '<h1 class="x y">', and '<h1>{![class="y"}!}' becomes '<h1 class="y">'.
    ''' </summary>
    Public Function MappedClassOnHeadings(xhtml As String) As String
        xhtml = Regex.Replace(xhtml, "<h([1-9])([^>]*) class=""([^""]*)""([^>]*)>\{!\[class=""([^""]*)""\}!\}", "<h$1$2 class=""$3 $5""$4>")
        Return Regex.Replace(xhtml, "<h([1-9])([^>]*)>\{!\[class=""([^""]*)""\}!\}", "<h$1 class=""$3""$2>")
    End Function

    Public Function OldFormatXML(ByVal incomingXML As String,
                                 prettify As Boolean) As String
        Try
            Dim results As String
            If prettify = True Then
                results = XDocument.Parse(incomingXML).ToString()
            Else
                results = XDocument.Parse(incomingXML).ToString(SaveOptions.DisableFormatting)
            End If
            Return results

        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception when formatting XML: " & ex.Message)
            Return incomingXML
        End Try
    End Function

    ''' <summary>
    ''' Enable or disable the clipboard history
    ''' </summary>
    Public Sub EnableClipboardHistory(setState As Boolean)
        Try
            ' Read existing value
            Dim clpBrd As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Clipboard", True)
            FrmWordToEPUB.logger.Debug("Registry value was: " & clpBrd.GetValue("EnableClipboardHistory"))
            If setState Then
                clpBrd.SetValue("EnableClipboardHistory", 1, RegistryValueKind.DWord)
            Else
                clpBrd.SetValue("EnableClipboardHistory", 0, RegistryValueKind.DWord)
            End If
            FrmWordToEPUB.logger.Debug("Registry value is: " & clpBrd.GetValue("EnableClipboardHistory"))
            clpBrd.Close()
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception when writing to the registry (clipboard history: " & ex.Message)
        End Try
    End Sub

    Public Function ClipboardHistory() As Boolean
        Try
            ' Clipboard history is enabled at all times system-wide, if the EnableClipboardHistory is present and set to 1.
            Using clpBrd As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Clipboard")
                ' A missing value reads as Nothing and counts as disabled; any exception also leads to
                ' False.
                If clpBrd.GetValue("EnableClipboardHistory") = 1 Then
                    Return True
                End If
            End Using
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception when reading from the registry: " & ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Set custom document property using interop
    ''' </summary>
    ''' <param name="theseProps">Microsoft.Office.Core.DocumentProperties</param>
    ''' <param name="thisProperty">Name of custom property</param>
    ''' <param name="thisValue">Value of custom property</param>
    Private Function SetDocumentCustomPropertyInterop(ByRef theseProps As Object, thisProperty As String, thisValue As String) As Object
        Try
            ' Late binding through InvokeMember lets the COM properties object be used without a
            ' typed reference.
            Dim typ As Type = theseProps.[GetType]()
            Try
                ' If already exists, delete
                Dim p As Object = typ.InvokeMember("Item", BindingFlags.GetProperty, Nothing, theseProps, New Object() {thisProperty})
                p.[GetType]().InvokeMember("Delete", BindingFlags.InvokeMethod, Nothing, p, Nothing)
            Catch ex As Exception
                FrmWordToEPUB.logger.Debug("Exception thrown when trying to delete custom property " +
                             thisProperty + ": " + ex.Message)
            End Try
            Try
                ' Arguments are name, link-to-content off, type and value, so the value is always
                ' stored as a string property.
                Dim args As Object() = {thisProperty, False, MsoDocProperties.msoPropertyTypeString, thisValue}
                typ.InvokeMember("Add", BindingFlags.InvokeMethod, Nothing, theseProps, args)
            Catch ex As Exception
                FrmWordToEPUB.logger.Debug("Exception thrown when attempting to use interop to update custom document properties " + ex.Message)
            End Try
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown in function to set custom property " + thisProperty +
                         ": " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Check for custom document property using interop
    ''' </summary>
    ''' <param name="theseProps">Microsoft.Office.Core.DocumentProperties</param>
    ''' <param name="thisProperty">Name of custom property</param>
    ''' <param name="thisValue">Value of custom property</param>
    Private Function CheckDocumentCustomPropertyInterop(ByRef theseProps As Object, thisProperty As String, thisValue As String) As Boolean
        Dim propValue As String
        Try
            Dim typ As Type = theseProps.[GetType]()
            Try
                ' Try to read the property
                Dim p As Object = typ.InvokeMember("Item", BindingFlags.GetProperty, Nothing, theseProps, New Object() {thisProperty})
                ' The value is compared through ToString, so a number or date property matches
                ' only its string form.
                propValue = p.[GetType]().InvokeMember("Value", BindingFlags.GetProperty, Nothing, p, New Object() {}).ToString()
            Catch ex As Exception
                FrmWordToEPUB.logger.Debug("Exception thrown when trying read custom property " +
                             thisProperty + ": " + ex.Message)
            End Try
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown in function to read custom property " + thisProperty +
                         ": " + ex.Message)
        End Try
        ' If the property cannot be read, propValue stays Nothing, which VB compares equal to an
        ' empty string, so an empty thisValue returns True.
        If propValue = thisValue Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Check whether a custom document property has the given value
    ''' </summary>
    ''' <param name="fileName">Full path name to document</param>
    ''' <param name="thisProperty">Name of custom property</param>
    ''' <param name="thisValue">Value of custom property</param>
    ''' <returns>True if the property exists with this value, otherwise False</returns>
    Public Function CheckDocumentCustomProperty(fileName As String, thisProperty As String, thisValue As String) As Boolean
        Dim propValue As String
        Try
            ' Open the document for reading.
            Using myDoc As WordprocessingDocument = WordprocessingDocument.Open(fileName, False)
                Dim myCustomProps As CustomFilePropertiesPart = myDoc.CustomFilePropertiesPart
                ' No custom properties part: no property is set.
                Dim props As CustomProperties.Properties = myCustomProps?.Properties
                If props IsNot Nothing Then
                    ' This will trigger an exception if the property exists without a value
                    Dim prop As OpenXmlElement = props.Where(Function(p) CType(p, CustomProperties.CustomDocumentProperty).Name = thisProperty).FirstOrDefault()
                    If prop IsNot Nothing Then
                        ' This property exists
                        propValue = prop.InnerText
                    End If
                End If
            End Using
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown when trying to check custom properties " + ex.Message)
        End Try
        ' Same rule as above: a missing part, property or read failure leaves propValue as
        ' Nothing, which matches an empty thisValue.
        If propValue = thisValue Then
            Return True
        End If
        Return False
    End Function

    Public Function ThisDocumentIsOpenInWord(fname As String) As Boolean
        ThisDocumentIsOpenInWord = False
        Try
            Dim wordApplication As Word.Application =
                Marshal.GetActiveObject("Word.Application")
            Try
                For Each document As Object In wordApplication.Documents
                    Dim thisFullPath As String =
                    document.FullName
                    ' Full names beginning with https are mapped through ConvertToLocalFilePath
                    ' before comparing, so fname is expected as a local path.
                    If Left(thisFullPath, 8) = "https://" Then
                        thisFullPath = ConvertToLocalFilePath(thisFullPath)
                    End If
                    ' The comparison is exact and case-sensitive, so fname must be spelled as Word
                    ' reports it.
                    If thisFullPath = fname Then
                        ThisDocumentIsOpenInWord = True
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
            ' Errors while enumerating are swallowed above so that the COM reference is still
            ' released here.
            Runtime.InteropServices. _
                Marshal.ReleaseComObject(wordApplication)
            wordApplication = Nothing
            ' Two collect-and-finalize passes also release the document wrappers created in the
            ' loop, so this process holds no references into Word.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown when checking if Word is open " & ex.Message)
        End Try
    End Function

End Module
