Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' Builds a growable list of layout entries plus a template size and saves it to a file with the
''' shared binary serializer. Each entry carries a position, size, font, several strings, a flag,
''' start and end points and an image. Slot 0 stays empty, so the first AddOneData call lands at
''' index 1. IntLoad drops every entry added so far.
''' </summary>
Public Class MDExportData
    Dim datalist As MDdayindemo
    Public Sub New()
        ' Upper bound 0 creates the single unused slot that AddOneData counts from.
        ReDim datalist.data(0)
    End Sub
    Public Sub IntLoad()
        ReDim datalist.data(0)
    End Sub
    Public Sub AddOneData(meweizhi As Point, mesize As Size, mefont As Font, meleixing As String, meduiyinglie As String, mestr As String, onfoo As Boolean, qidian As Point, zhongdian As Point, meimg As Image)
        Dim sx As Long = 0
        ' Each call grows the array by one with Preserve and fills the new last slot. For example,
        ' after two calls UBound is 2 and the entries sit at indices 1 and 2.
        sx = UBound(datalist.data)
        ReDim Preserve datalist.data(sx + 1)
        datalist.data(sx + 1).meweizhi = meweizhi
        datalist.data(sx + 1).mesize = mesize
        datalist.data(sx + 1).mefont = mefont
        datalist.data(sx + 1).meleixing = meleixing
        datalist.data(sx + 1).meduiyinglie = meduiyinglie
        datalist.data(sx + 1).mestr = mestr
        datalist.data(sx + 1).onfoo = onfoo
        datalist.data(sx + 1).qidian = qidian
        datalist.data(sx + 1).zhongdian = zhongdian
        datalist.data(sx + 1).meimg = meimg
    End Sub
    Public Sub SetSize(mobansize As Size)
        datalist.mobansize = mobansize
    End Sub
    ''' <summary>
    ''' Serialization or file failures return False rather than throwing.
    ''' </summary>
    Public Function OutData(savepath As String) As Boolean
        Try
            Dim bytes As Byte() = Nothing
            Serialize(datalist, bytes)
            Dim fs As FileStream = System.IO.File.Create(savepath, bytes.Length - 1)
            fs.Write(bytes, 0, bytes.Length)
            fs.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
