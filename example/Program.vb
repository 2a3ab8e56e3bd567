' Saves a fixed and a list template into the folder given as argument, loads both back and prints each item.
Module Program
    Sub Main(args As String())
        ' Throws an index error when no argument is given. CreateDirectory does nothing if the
        ' folder already exists, so reruns overwrite the two files.
        Directory.CreateDirectory(args(0))
        Dim fixedFile As String = Path.Combine(args(0), "fixed.tpl")
        Dim listFile As String = Path.Combine(args(0), "list.tpl")
        Dim font As New Font("DejaVu Sans", 10)

        Dim fixedOut As New ExportData()
        fixedOut.SetSize(New Size(300, 200))
        ' The last argument is the slot index. The read loop below visits slots 0 to 7, matching
        ' the tests, where slot 7 reads back and slot 8 fails.
        fixedOut.AddOneData(New Point(10, 10), New Size(120, 20), font, "Name", True, 0)
        fixedOut.AddOneData(New Point(10, 40), New Size(120, 20), font, "Address", False, 1)
        Console.WriteLine("fixed template saved: " & fixedOut.OutData(fixedFile))

        Dim listOut As New MDExportData()
        listOut.SetSize(New Size(400, 300))
        listOut.AddOneData(New Point(5, 5), New Size(100, 20), font, "Text", "Title", "Invoice", True, Point.Empty, Point.Empty, Nothing)
        ' A line item is placed by its start and end points, here across the full 400 width at y
        ' 50, and is saved with no font.
        listOut.AddOneData(New Point(0, 50), New Size(400, 1), Nothing, "Line", "", "", True, New Point(0, 50), New Point(400, 50), Nothing)
        listOut.AddOneData(New Point(5, 60), New Size(32, 32), Nothing, "Image", "", "", True, Point.Empty, Point.Empty, New Bitmap(32, 32))
        Console.WriteLine("list template saved: " & listOut.OutData(listFile))

        Dim meweizhi, qidian, zhongdian As Point, mesize As Size, mefont As Font = Nothing, meimg As Image = Nothing
        Dim meleixing As String = Nothing, meduiyinglie As String = Nothing, mestr As String = Nothing, onfoo As Boolean

        Dim fixedIn As New ImportData()
        fixedIn.InPutData(fixedFile)
        Console.WriteLine("fixed template, size " & fixedIn.GetSize().ToString())
        For i As Long = 0 To 7
            ' Only slots whose read succeeds and yields a type string are printed.
            If fixedIn.GetOneData(meweizhi, mesize, mefont, meleixing, onfoo, i) AndAlso meleixing IsNot Nothing Then
                Console.WriteLine($"  slot {i}: {meleixing} at {meweizhi}, {mesize}, font {mefont?.Size}pt, flag {onfoo}")
            End If
        Next

        Dim listIn As New MDImportData()
        listIn.InPutData(listFile)
        Console.WriteLine("list template, size " & listIn.GetSize().ToString())
        ' List items are numbered from 1 up to the stored count, so an empty template skips the
        ' loop entirely.
        For i As Long = 1 To listIn.GetZongShu()
            listIn.GetOneData(meweizhi, mesize, mefont, meleixing, meduiyinglie, mestr, onfoo, qidian, zhongdian, meimg, i)
            ' meimg?.Size prints nothing for items saved without an image, here the text and line
            ' items.
            Console.WriteLine($"  item {i}: {meleixing} '{mestr}' column '{meduiyinglie}' at {meweizhi}, {mesize}, from {qidian} to {zhongdian}, image {meimg?.Size}")
        Next
    End Sub
End Module
