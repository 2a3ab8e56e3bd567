''' <summary>
''' Round-trips both template kinds through files and checks that every stored value comes back,
''' along with the ways loading and saving fail. Each test writes with ExportData or MDExportData,
''' reads with the matching ImportData or MDImportData, and compares what GetOneData, GetSize and
''' GetZongShu return against the written values. Each test class instance gets its own random
''' temporary folder in a field initializer, and Dispose deletes it recursively. Because xUnit
''' builds a new instance per test, tests that reuse the names fixed.tpl and list.tpl never see each
''' other's files.
''' </summary>
Public Class TemplateTests
    Implements IDisposable
    ''' <summary>
    ''' GetRandomFileName gives a fresh name per instance, and FullName makes the path absolute for
    ''' the Path.Combine calls below.
    ''' </summary>
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub FixedTemplateRoundTrip()
        Dim file As String = Path.Combine(folder, "fixed.tpl")
        Dim exporter As New ExportData()
        ' The two slots differ in font size and style, so a mix-up between slots on reading would
        ' fail the asserts.
        exporter.AddOneData(New Point(1, 2), New Size(30, 40), New Font("DejaVu Sans", 12, FontStyle.Bold), "text", True, 0)
        ' Slot 7 is used directly after slot 0, with slots 1 to 6 left unset; slot 8 is asserted
        ' to fail below.
        exporter.AddOneData(New Point(5, 6), New Size(70, 80), New Font("DejaVu Serif", 9, FontStyle.Italic), "code", False, 7)
        Assert.True(exporter.OutData(file))

        Dim importer As New ImportData()
        Assert.True(importer.InPutData(file))
        Dim meweizhi As Point, mesize As Size, mefont As Font = Nothing, meleixing As String = Nothing, onfoo As Boolean
        Assert.True(importer.GetOneData(meweizhi, mesize, mefont, meleixing, onfoo, 0))
        Assert.Equal(New Point(1, 2), meweizhi)
        Assert.Equal(New Size(30, 40), mesize)
        Assert.Equal(12.0F, mefont.Size)
        Assert.Equal(FontStyle.Bold, mefont.Style)
        Assert.Equal("text", meleixing)
        Assert.True(onfoo)
        Assert.True(importer.GetOneData(meweizhi, mesize, mefont, meleixing, onfoo, 7))
        Assert.Equal(New Point(5, 6), meweizhi)
        Assert.Equal(New Size(70, 80), mesize)
        Assert.Equal(9.0F, mefont.Size)
        Assert.Equal(FontStyle.Italic, mefont.Style)
        Assert.Equal("code", meleixing)
        Assert.False(onfoo)
        ' Index 8, one past the highest slot used here, makes GetOneData return False.
        Assert.False(importer.GetOneData(meweizhi, mesize, mefont, meleixing, onfoo, 8))
    End Sub

    <Fact>
    Public Sub ListTemplateRoundTrip()
        Dim file As String = Path.Combine(folder, "list.tpl")
        Dim bitmap As New Bitmap(3, 2)
        ' Setting one pixel in the corner of the 3x2 bitmap checks that pixel data, not just the
        ' size, survives the save.
        bitmap.SetPixel(2, 1, Color.FromArgb(255, 10, 20, 30))
        Dim exporter As New MDExportData()
        exporter.AddOneData(New Point(1, 2), New Size(3, 4), New Font("DejaVu Sans", 11, FontStyle.Underline), "image", "col1", "first", True, New Point(5, 6), New Point(7, 8), bitmap)
        ' The second item has no font and no image, to check that both come back as Nothing rather
        ' than as defaults.
        exporter.AddOneData(New Point(9, 10), New Size(11, 12), Nothing, "line", "col2", "second", False, New Point(13, 14), New Point(15, 16), Nothing)
        Assert.True(exporter.OutData(file))

        Dim importer As New MDImportData()
        Assert.True(importer.InPutData(file))
        Assert.Equal(2L, importer.GetZongShu())
        Dim meweizhi, qidian, zhongdian As Point, mesize As Size, mefont As Font = Nothing, meimg As Image = Nothing
        Dim meleixing As String = Nothing, meduiyinglie As String = Nothing, mestr As String = Nothing, onfoo As Boolean
        ' The first list item is index 1, not 0.
        Assert.True(importer.GetOneData(meweizhi, mesize, mefont, meleixing, meduiyinglie, mestr, onfoo, qidian, zhongdian, meimg, 1))
        Assert.Equal(New Point(1, 2), meweizhi)
        Assert.Equal(New Size(3, 4), mesize)
        Assert.Equal("image", meleixing)
        Assert.Equal("col1", meduiyinglie)
        Assert.Equal("first", mestr)
        Assert.True(onfoo)
        Assert.Equal(New Point(5, 6), qidian)
        Assert.Equal(New Point(7, 8), zhongdian)
        Assert.Equal(11.0F, mefont.Size)
        Assert.Equal(FontStyle.Underline, mefont.Style)
        Assert.Equal(New Size(3, 2), meimg.Size)
        ' Colors are compared by ToArgb because Color equality also compares how the color was
        ' created, not only its channels.
        Assert.Equal(Color.FromArgb(255, 10, 20, 30).ToArgb(), CType(meimg, Bitmap).GetPixel(2, 1).ToArgb())
        Assert.True(importer.GetOneData(meweizhi, mesize, mefont, meleixing, meduiyinglie, mestr, onfoo, qidian, zhongdian, meimg, 2))
        Assert.Equal(New Point(9, 10), meweizhi)
        Assert.Equal(New Size(11, 12), mesize)
        Assert.Null(mefont)
        Assert.Equal("line", meleixing)
        Assert.Equal("col2", meduiyinglie)
        Assert.Equal("second", mestr)
        Assert.False(onfoo)
        Assert.Equal(New Point(13, 14), qidian)
        Assert.Equal(New Point(15, 16), zhongdian)
        Assert.Null(meimg)
    End Sub

    <Fact>
    Public Sub SizeRoundTrip()
        Dim fixedFile As String = Path.Combine(folder, "fixed.tpl")
        Dim exporter As New ExportData()
        exporter.SetSize(New Size(210, 297))
        Assert.True(exporter.OutData(fixedFile))
        Dim importer As New ImportData()
        Assert.True(importer.InPutData(fixedFile))
        Assert.Equal(New Size(210, 297), importer.GetSize())

        Dim listFile As String = Path.Combine(folder, "list.tpl")
        Dim listExporter As New MDExportData()
        listExporter.SetSize(New Size(148, 105))
        Assert.True(listExporter.OutData(listFile))
        Dim listImporter As New MDImportData()
        Assert.True(listImporter.InPutData(listFile))
        Assert.Equal(New Size(148, 105), listImporter.GetSize())
    End Sub

    <Fact>
    Public Sub ErrorPaths()
        Dim listFile As String = Path.Combine(folder, "list.tpl")
        Dim fixedFile As String = Path.Combine(folder, "fixed.tpl")
        ' Empty templates are saved in both formats so that the cross-format loads below have real
        ' files to reject.
        Assert.True(New MDExportData().OutData(listFile))
        Assert.True(New ExportData().OutData(fixedFile))
        Assert.False(New ImportData().InPutData(Path.Combine(folder, "missing.tpl")))
        Assert.False(New MDImportData().InPutData(Path.Combine(folder, "missing.tpl")))
        ' Each importer returns False for a file written by the other exporter.
        Assert.False(New ImportData().InPutData(listFile))
        Assert.False(New MDImportData().InPutData(fixedFile))
        ' A missing parent folder makes OutData return False instead of throwing.
        Assert.False(New ExportData().OutData(Path.Combine(folder, "no such folder", "x.tpl")))
        Dim foreignFile As String = Path.Combine(folder, "foreign.tpl")
        Using stream As FileStream = File.Create(foreignFile)
            ' Writes a serializable object of a type unrelated to either template, to see how the
            ' importers handle it.
            Call New BinaryFormatter().Serialize(stream, New Foreign())
        End Using
        Assert.False(New ImportData().InPutData(foreignFile))
        Assert.False(New MDImportData().InPutData(foreignFile))
        ' Loaded is set only by the OnDeserialized callback, so False means neither importer
        ' finished deserializing the Foreign object.
        Assert.False(Foreign.Loaded)

        Dim exporter As New MDExportData()
        exporter.AddOneData(Point.Empty, Size.Empty, Nothing, "dropped", "", "", True, Point.Empty, Point.Empty, Nothing)
        ' The saved file then holds zero items, so IntLoad drops the item added just before it.
        exporter.IntLoad()
        Assert.True(exporter.OutData(listFile))
        Dim importer As New MDImportData()
        Assert.True(importer.InPutData(listFile))
        Assert.Equal(0L, importer.GetZongShu())
    End Sub

    <Serializable>
    Public Class Foreign
        ''' <summary>
        ''' Shared, so the flag outlives the deserialized instance and can be checked from the test.
        ''' </summary>
        Public Shared Loaded As Boolean
        <OnDeserialized>
        Private Sub Done(context As StreamingContext)
            Loaded = True
        End Sub
    End Class
End Class
