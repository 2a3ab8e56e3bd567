Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Drawing

''' <summary>
''' Provides the binary round trip used by all four import and export classes. Serialize turns a
''' structure into bytes with BinaryFormatter. Deserialize reverses this through TemplateBinder,
''' which resolves only the template structures and the drawing types they contain. The Serializable
''' structures describe the two file layouts: one with simple entries, and one whose entries add
''' strings, points and an image.
''' </summary>
Module PublicBas
    ''' <summary>
    ''' 结构体序列化为指定的字节数组
    ''' </summary>
    ''' <param name="objStruct">待序列化的结构体</param>
    ''' <param name="bytes">序列化后的字节数组</param>
    Public Sub Serialize(ByVal objStruct As Object, ByRef bytes As Byte())
        Dim formatter As New BinaryFormatter()
        Dim stream As New MemoryStream()
        formatter.Serialize(stream, objStruct)
        ' GetBuffer hands back the MemoryStream's own backing array rather than a copy of the
        ' written bytes.
        bytes = stream.GetBuffer()
    End Sub
    ''' <summary>
    ''' 从指定的字节组反序列化结构体
    ''' </summary>
    ''' <param name="bytes">待反序列化的字节数组</param>
    ''' <returns>反序列化后的结构体</returns>
    Public Function Deserialize(ByVal bytes As Byte()) As Object
        Dim formatter As New BinaryFormatter()
        ' With this binder set, every type named in the byte stream must resolve through
        ' TemplateBinder, or deserialization throws.
        formatter.Binder = New TemplateBinder()
        Dim stream As New MemoryStream(bytes)
        Return formatter.Deserialize(stream)
    End Function
    ''' <summary>
    ''' 只允许模板文件中的类型反序列化，其他类型抛出异常
    ''' </summary>
    Class TemplateBinder
        Inherits SerializationBinder
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' Matching compares only the type's full name and ignores assemblyName. The array
            ' types are listed because the data fields are arrays. Bitmap and Metafile are the
            ' concrete types allowed for the Image field.
            For Each t As Type In {GetType(dayindemo), GetType(dayinlist), GetType(dayinlist()), GetType(MDdayindemo), GetType(MDdayinlist), GetType(MDdayinlist()), GetType(Size), GetType(Point), GetType(Font), GetType(FontStyle), GetType(GraphicsUnit), GetType(Bitmap), GetType(Imaging.Metafile)}
                If t.FullName = typeName Then Return t
            Next
            ' Any type not in the list stops deserialization with a SerializationException
            ' carrying its name. The import classes catch this and report it as False.
            Throw New SerializationException(typeName)
        End Function
    End Class

    <Serializable, StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Structure dayindemo
        Dim mobansize As Size
        Dim data() As dayinlist
    End Structure

    <Serializable, StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Structure dayinlist
        Dim meweizhi As Point
        Dim mesize As Size
        Dim mefont As Font
        Dim meleixing As String
        Dim onfoo As Boolean
    End Structure

    '定义数据结构
    <Serializable, StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Structure MDdayindemo
        Dim mobansize As Size
        Dim data() As MDdayinlist
    End Structure
    <Serializable, StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Structure MDdayinlist
        Dim meweizhi As Point
        Dim mesize As Size
        Dim mefont As Font
        Dim meleixing As String
        Dim meduiyinglie As String
        Dim mestr As String
        Dim onfoo As Boolean
        Dim qidian As Point
        Dim zhongdian As Point
        Dim meimg As Image
    End Structure
End Module
