''' <summary>
''' Save as PDF, PRINT and PREVIEW, against the printer stand-in of stubs/printer (tests/run starts it).
''' </summary>
Public Class PrintTests

    <Fact>
    Sub SaveAsPdfWritesTheCoverPageIntoTheChosenFile()
        Using main = StartMain()
            main.btnAddText.PerformClick()
            Dim target = TempFile("cover.pdf")
            Dim titles As New List(Of String)
            Answer(ChooseFile(target), OkNoting(titles))
            main.btnSavePdf.PerformClick()
            Assert.Equal({"Export"}, titles)
            Dim printed = File.ReadAllText(target)
            Assert.StartsWith("%!PS", printed)
            Assert.Contains("showpage", printed)
        End Using
    End Sub

    <Fact>
    Sub PrintSendsAJobToThePrinter()
        Dim output = Environment.GetEnvironmentVariable("PRINTER_STUB_OUTPUT")
        File.Delete(output)
        Using main = StartMain()
            Answer(Sub(dlg) CType(dlg.AcceptButton, Button).PerformClick())
            main.btnPrint.PerformClick()
        End Using
        Dim waited = Stopwatch.StartNew()
        While Not File.Exists(output) AndAlso waited.ElapsedMilliseconds < 10000
            Threading.Thread.Sleep(100)
        End While
        Assert.StartsWith("%!PS", File.ReadAllText(output))
    End Sub

    <Fact>
    Sub PreviewShowsTheRenderedCoverPage()
        Using main = StartMain()
            Dim page As Bitmap = Nothing
            Answer(Sub(dlg)
                       Dim preview = Controls(dlg).OfType(Of PrintPreviewControl)().First()
                       ' Mono lays out the page only once the preview has been laid out and painted.
                       Dim pages = CType(Field(preview, "page_infos"), Printing.PreviewPageInfo())
                       If pages Is Nothing Then Throw New InvalidOperationException("The preview has not rendered its page yet.")
                       page = New Bitmap(pages.Single().Image)
                       dlg.Close()
                   End Sub)
            main.btnPrintPreview.PerformClick()
            ' The cover's black border crosses the middle of the page.
            Dim dark = Enumerable.Range(0, page.Height).Any(Function(y) page.GetPixel(page.Width \ 2, y).GetBrightness() < 0.2)
            Assert.True(dark)
        End Using
    End Sub
End Class
