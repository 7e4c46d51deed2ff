Public Class frmEPUBToWordTests
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "EPUBToWordTests" & Guid.NewGuid().ToString("N"))
    ' Closes any message box the form shows, so that a failing conversion fails the test instead of blocking it.
    Private WithEvents BoxCloser As New Timer With {.Interval = 1000, .Enabled = True}

    Private Sub BoxCloser_Tick(sender As Object, e As EventArgs) Handles BoxCloser.Tick
        For Each box In Application.OpenForms.OfType(Of Form).Where(Function(x) TypeOf x IsNot frmEPUBToWord).ToList()
            box.Close()
        Next
    End Sub

    <Fact>
    Public Sub ConvertsTheEPUBToADocxHoldingItsText()
        ' The input EPUB is made by Debian's pandoc from a few lines of text.
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Path.Combine(Folder, "book.md"), "% Test book" & vbLf & vbLf & "The quick brown fox jumps over the lazy dog." & vbLf)
        Dim info As New ProcessStartInfo("pandoc", "book.md -o book.epub") With {.WorkingDirectory = Folder, .UseShellExecute = False}
        Using p = Process.Start(info)
            p.WaitForExit()
        End Using
        Using f As New frmEPUBToWord
            f.Show()
            ' The paths are joined as btnOK_Click joins them.
            Assert.Equal(0, f.MakeDocxFromEPUB(Folder & "\book.epub", Folder & "\book.docx"))
        End Using
        Using zip = ZipFile.OpenRead(Path.Combine(Folder, "book.docx")), reader As New StreamReader(zip.GetEntry("word/document.xml").Open())
            Assert.Contains("The quick brown fox jumps over the lazy dog.", reader.ReadToEnd())
        End Using
        ' A pandoc.exe that can't be run is a failed conversion, not a converted document.
        Dim pandoc As String = Path.Combine(Application.StartupPath, "pandoc.exe")
        File.Move(pandoc, pandoc & ".away")
        Try
            File.WriteAllText(pandoc, "not a program")
            Using f As New frmEPUBToWord
                f.Show()
                Assert.Equal(2, f.MakeDocxFromEPUB(Folder & "\book.epub", Folder & "\again.docx"))
            End Using
        Finally
            File.Delete(pandoc)
            File.Move(pandoc & ".away", pandoc)
        End Try
    End Sub

    <Fact>
    Public Sub ChoosingAnEPUBNamesTheDocumentAfterItInItsFolder()
        Using f As New frmEPUBToWord
            f.Show()
            GetType(frmEPUBToWord).GetMethod("updateOnSourceFileChosen", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {"/tmp/my books/Vol.2.epub"})
            Assert.Equal("Vol.2", f.Controls.Find("txtTargetFilename", True)(0).Text)
            Assert.Equal("/tmp/my books", f.Controls.Find("txtTargetFolder", True)(0).Text)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        BoxCloser.Dispose()
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
    End Sub
End Class
