Imports System.IO
Imports System.Text

''' <summary>
''' Reads the ID3 tag of an mp3 file: the ID3v2 tag at the start of the file (versions 2.2, 2.3
''' and 2.4), and the ID3v1 tag in its last 128 bytes for any frame the ID3v2 tag lacks. The file
''' is read once in the constructor and closed again.
''' </summary>
Public Class MP3ID3

    Public Enum FrameTypes
        Title
        Track
        Comment
    End Enum

    Private ReadOnly frames As New Dictionary(Of FrameTypes, String)
    Private tagFound As Boolean

    ''' <summary>
    ''' Reads the tag of the file. A missing or unreadable file gives no tag.
    ''' </summary>
    Public Sub New(ByVal fileName As String)
        Try
            Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim header(9) As Byte
                If fs.Read(header, 0, 10) = 10 AndAlso header(0) = AscW("I") AndAlso header(1) = AscW("D") AndAlso header(2) = AscW("3") Then
                    Dim tag(SyncSafe(header, 6) - 1) As Byte
                    Dim tagLength As Integer = fs.Read(tag, 0, tag.Length)
                    If tagLength < tag.Length Then ReDim Preserve tag(tagLength - 1)
                    tagFound = ReadID3v2(header(3), header(5), tag)
                End If

                If fs.Length >= 128 Then
                    Dim v1(127) As Byte
                    fs.Seek(-128, SeekOrigin.End)
                    If fs.Read(v1, 0, 128) = 128 AndAlso v1(0) = AscW("T") AndAlso v1(1) = AscW("A") AndAlso v1(2) = AscW("G") Then
                        ReadID3v1(v1)
                        tagFound = True
                    End If
                End If
            End Using
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown when reading the ID3 tag of " & fileName & ": " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Whether the file has an ID3v2 or ID3v1 tag.
    ''' </summary>
    Public ReadOnly Property TagExists As Boolean
        Get
            Return tagFound
        End Get
    End Property

    ''' <summary>
    ''' The text of the frame, "" when the tag does not hold it. Track is the track number as
    ''' stored, e.g. "3" or "3/12".
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal frame As FrameTypes) As String
        Get
            Dim value As String = Nothing
            If frames.TryGetValue(frame, value) Then Return value
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Reads the frames of an ID3v2 tag; tag is the tag without its 10-byte header. Returns False
    ''' for a version this class does not know.
    ''' </summary>
    Private Function ReadID3v2(ByVal majorVersion As Integer, ByVal tagFlags As Integer, ByVal tag As Byte()) As Boolean
        If majorVersion < 2 Or majorVersion > 4 Then Return False
        ' Before 2.4 unsynchronisation applies to the whole tag; in 2.4 it is set per frame.
        If (tagFlags And &H80) <> 0 And majorVersion < 4 Then tag = RemoveUnsynchronisation(tag)

        Dim pos As Integer = 0
        If (tagFlags And &H40) <> 0 And majorVersion >= 3 And tag.Length >= 4 Then
            ' Extended header: its size leaves itself out in 2.3 and counts itself in 2.4.
            pos = If(majorVersion = 3, 4 + BigEndian(tag, 0, 4), SyncSafe(tag, 0))
        End If

        Dim idLength As Integer = If(majorVersion = 2, 3, 4)
        Dim headerLength As Integer = If(majorVersion = 2, 6, 10)
        Dim commentDescription As String = Nothing

        While pos >= 0 And pos + headerLength <= tag.Length
            ' Padding (zero bytes) ends the frames.
            If tag(pos) = 0 Then Exit While
            Dim frameID As String = Encoding.ASCII.GetString(tag, pos, idLength)
            Dim frameSize As Integer
            Dim frameFlags As Integer = 0
            Select Case majorVersion
                Case 2
                    frameSize = BigEndian(tag, pos + 3, 3)
                Case 3
                    frameSize = BigEndian(tag, pos + 4, 4)
                    frameFlags = tag(pos + 9)
                Case Else
                    frameSize = SyncSafe(tag, pos + 4)
                    frameFlags = tag(pos + 9)
            End Select
            Dim frameStart As Integer = pos + headerLength
            If frameSize <= 0 Or frameStart + frameSize > tag.Length Then Exit While
            pos = frameStart + frameSize

            Dim body(frameSize - 1) As Byte
            Array.Copy(tag, frameStart, body, 0, frameSize)
            If majorVersion = 3 Then
                ' Compressed or encrypted frames are skipped; a group id adds one byte.
                If (frameFlags And &HC0) <> 0 Then Continue While
                If (frameFlags And &H20) <> 0 Then body = body.Skip(1).ToArray()
            ElseIf majorVersion = 4 Then
                If (frameFlags And &HC) <> 0 Then Continue While
                If (frameFlags And &H40) <> 0 Then body = body.Skip(1).ToArray()
                If (frameFlags And &H1) <> 0 Then body = body.Skip(4).ToArray()
                If (frameFlags And &H2) <> 0 Then body = RemoveUnsynchronisation(body)
            End If
            If body.Length < 2 Then Continue While

            Select Case frameID
                Case "TIT2", "TT2"
                    SetFrame(FrameTypes.Title, ReadString(body, 1, body(0)))
                Case "TRCK", "TRK"
                    SetFrame(FrameTypes.Track, ReadString(body, 1, body(0)))
                Case "COMM", "COM"
                    ' Encoding, three-letter language, a short description, then the text. A
                    ' comment without a description is preferred; iTunes' own data comments are
                    ' left out.
                    If body.Length < 5 Then Continue While
                    Dim textStart As Integer
                    Dim description As String = ReadString(body, 4, body(0), textStart)
                    Dim text As String = ReadString(body, textStart, body(0))
                    If text = "" Or description.StartsWith("iTun") Then Continue While
                    If commentDescription Is Nothing Or (description = "" And commentDescription <> "") Then
                        frames(FrameTypes.Comment) = text
                        commentDescription = description
                    End If
            End Select
        End While
        Return True
    End Function

    ''' <summary>
    ''' Reads an ID3v1 (or 1.1, with a track number) tag, keeping any frame the ID3v2 tag set.
    ''' </summary>
    Private Sub ReadID3v1(ByVal v1 As Byte())
        SetFrame(FrameTypes.Title, Latin1Field(v1, 3, 30), False)
        If v1(125) = 0 And v1(126) <> 0 Then
            SetFrame(FrameTypes.Comment, Latin1Field(v1, 97, 28), False)
            SetFrame(FrameTypes.Track, CStr(v1(126)), False)
        Else
            SetFrame(FrameTypes.Comment, Latin1Field(v1, 97, 30), False)
        End If
    End Sub

    Private Sub SetFrame(ByVal frame As FrameTypes, ByVal value As String, Optional ByVal replace As Boolean = True)
        If value = "" Then Exit Sub
        If replace Or Not frames.ContainsKey(frame) Then frames(frame) = value
    End Sub

    Private Shared Function Latin1Field(ByVal data As Byte(), ByVal start As Integer, ByVal length As Integer) As String
        Dim field As String = Encoding.GetEncoding(28591).GetString(data, start, length)
        Dim nullAt As Integer = field.IndexOf(ChrW(0))
        If nullAt >= 0 Then field = field.Substring(0, nullAt)
        Return field.Trim()
    End Function

    ''' <summary>
    ''' Decodes the string that starts at start in the given ID3v2 text encoding (0 ISO-8859-1,
    ''' 1 UTF-16 with byte order mark, 2 UTF-16 big endian, 3 UTF-8) and ends at its terminator
    ''' or the end of data. nextStart is set to the first byte after the terminator.
    ''' </summary>
    Private Shared Function ReadString(ByVal data As Byte(), ByVal start As Integer, ByVal textEncoding As Integer, Optional ByRef nextStart As Integer = 0) As String
        Dim wide As Boolean = (textEncoding = 1 Or textEncoding = 2)
        Dim stepSize As Integer = If(wide, 2, 1)
        Dim finish As Integer = start
        While finish + stepSize <= data.Length
            If data(finish) = 0 And (Not wide OrElse data(finish + 1) = 0) Then Exit While
            finish += stepSize
        End While
        nextStart = Math.Min(finish + stepSize, data.Length)
        If finish > data.Length Then finish = data.Length
        Dim count As Integer = finish - start
        If count <= 0 Then Return ""

        Select Case textEncoding
            Case 1
                ' Little endian unless the byte order mark says otherwise.
                If count >= 2 AndAlso data(start) = &HFE AndAlso data(start + 1) = &HFF Then
                    Return Encoding.BigEndianUnicode.GetString(data, start + 2, count - 2).Trim()
                ElseIf count >= 2 AndAlso data(start) = &HFF AndAlso data(start + 1) = &HFE Then
                    Return Encoding.Unicode.GetString(data, start + 2, count - 2).Trim()
                End If
                Return Encoding.Unicode.GetString(data, start, count).Trim()
            Case 2
                Return Encoding.BigEndianUnicode.GetString(data, start, count).Trim()
            Case 3
                Return Encoding.UTF8.GetString(data, start, count).Trim()
            Case Else
                Return Encoding.GetEncoding(28591).GetString(data, start, count).Trim()
        End Select
    End Function

    ''' <summary>
    ''' A 28-bit size stored in four bytes of seven bits each.
    ''' </summary>
    Private Shared Function SyncSafe(ByVal data As Byte(), ByVal start As Integer) As Integer
        Return ((data(start) And &H7F) << 21) Or ((data(start + 1) And &H7F) << 14) Or ((data(start + 2) And &H7F) << 7) Or (data(start + 3) And &H7F)
    End Function

    Private Shared Function BigEndian(ByVal data As Byte(), ByVal start As Integer, ByVal length As Integer) As Integer
        Dim value As Integer = 0
        For i As Integer = start To start + length - 1
            value = (value << 8) Or data(i)
        Next
        Return value
    End Function

    ''' <summary>
    ''' Undoes unsynchronisation: every 0xFF 0x00 pair goes back to 0xFF.
    ''' </summary>
    Private Shared Function RemoveUnsynchronisation(ByVal data As Byte()) As Byte()
        Dim result As New List(Of Byte)(data.Length)
        For i As Integer = 0 To data.Length - 1
            result.Add(data(i))
            If data(i) = &HFF And i + 1 < data.Length AndAlso data(i + 1) = 0 Then i += 1
        Next
        Return result.ToArray()
    End Function

End Class
