Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' Loads a file written by MDExportData and lets callers read back the template size, the entry
''' count and each entry. InPutData replaces the held MDdayindemo only when reading and
''' deserializing both succeed. GetZongShu then gives the highest index, which equals the number of
''' entries because slot 0 stays empty. GetOneData is read with indices 1 through that count.
''' </summary>
Public Class MDImportData
    Dim datalist As MDdayindemo
    Public Sub New()
        ReDim datalist.data(0)
    End Sub
    Public Sub IntLoad()
        ReDim datalist.data(0)
    End Sub
    Public Function InPutData(filepath As String) As Boolean
        Try
            Dim fs As New FileStream(filepath, FileMode.Open, FileAccess.Read)
            Dim bytes(fs.Length - 1) As Byte
            fs.Read(bytes, 0, CInt(fs.Length))
            fs.Close()
            ' A file holding a dayindemo cannot convert to MDdayindemo, so it ends in the catch
            ' and returns False.
            datalist = Deserialize(bytes)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function GetSize() As Size
        Try
            Return datalist.mobansize
        Catch ex As Exception
            Return New Size(100, 100)
        End Try
    End Function
    ''' <summary>
    ''' When the loaded data array is Nothing, UBound throws and the count is reported as 0.
    ''' </summary>
    Public Function GetZongShu() As Long
        Try
            Return UBound(datalist.data)
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Index 0 returns the empty placeholder slot's defaults together with True. An index beyond
    ''' the upper bound returns False without touching the ByRef arguments.
    ''' </summary>
    Public Function GetOneData(ByRef meweizhi As Point, ByRef mesize As Size, ByRef mefont As Font, ByRef meleixing As String, ByRef meduiyinglie As String, ByRef mestr As String, ByRef onfoo As Boolean, ByRef qidian As Point, ByRef zhongdian As Point, ByRef meimg As Image, xuhao As Long) As Boolean
        Try
            meweizhi = datalist.data(xuhao).meweizhi
            mesize = datalist.data(xuhao).mesize
            mefont = datalist.data(xuhao).mefont
            meleixing = datalist.data(xuhao).meleixing
            meduiyinglie = datalist.data(xuhao).meduiyinglie
            mestr = datalist.data(xuhao).mestr
            onfoo = datalist.data(xuhao).onfoo
            qidian = datalist.data(xuhao).qidian
            zhongdian = datalist.data(xuhao).zhongdian
            meimg = datalist.data(xuhao).meimg
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
