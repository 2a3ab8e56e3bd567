Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' Collects eight layout entries and a template size into a dayindemo value, then writes it to a
''' file through the shared binary serializer. Each entry holds a position, a size, a font, a type
''' string and a flag. Callers fill slots with AddOneData and SetSize before calling OutData.
''' IntLoad clears every slot.
''' </summary>
Public Class ExportData
    Dim datalist As dayindemo
    Public Sub New()
        ' ReDim with upper bound 7 gives eight slots, indices 0 through 7.
        ReDim datalist.data(7)
    End Sub
    Public Sub IntLoad()
        ReDim datalist.data(7)
    End Sub
    Public Sub AddOneData(meweizhi As Point, mesize As Size, mefont As Font, meleixing As String, onfoo As Boolean, xuhao As Long)
        ' xuhao must be 0 to 7; any other index throws here, and nothing in this method catches
        ' it.
        datalist.data(xuhao).meweizhi = meweizhi
        datalist.data(xuhao).mesize = mesize
        datalist.data(xuhao).mefont = mefont
        datalist.data(xuhao).meleixing = meleixing
        datalist.data(xuhao).onfoo = onfoo
    End Sub
    Public Sub SetSize(mobansize As Size)
        datalist.mobansize = mobansize
    End Sub
    ''' <summary>
    ''' Any failure in serialization or file creation returns False rather than throwing.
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
