Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports System.Xml
Imports System.Xml.Linq

''' <summary>
''' Wraps a gzip-compressed XML file. It is decompressed into doc when constructed and written back
''' compressed by Save.
''' </summary>
Public Class GZippedXml
    Private Const buffer_size As Integer = 4096
    Private m_filename As FileInfo
    Public ReadOnly Property FileName() As FileInfo
        Get
            FileName = m_filename
        End Get
    End Property
    Public doc As New XDocument()
    Public Sub New(ByVal TheFile As FileInfo)
        m_filename = TheFile
        Dim GzFileStream As FileStream = File.OpenRead(FileName.FullName)
        Dim gzipStream As New GZipStream(GzFileStream, CompressionMode.Decompress)
        ' The streams are closed even when the file is no gzip or no XML.
        Try
            ' Read unzipped data from gzipStream.
            Dim all As Byte() = New Byte() {}
            ' The returned array is longer than the data read, and its tail is zero bytes.
            ReadAllBytesFromStream(gzipStream, all)

            Dim enc As New Text.UTF8Encoding()
            Dim xmlText As String = enc.GetString(all)
            ' The zero-byte tail decodes to NUL characters. They are removed, along with surrounding
            ' whitespace and the byte-order mark that Save writes, so Parse sees only the XML text.
            xmlText = xmlText.Replace(ChrW(0), "").Trim().TrimStart(ChrW(&HFEFF))

            doc = XDocument.Parse(xmlText)

        Finally
            gzipStream.Close()
            GzFileStream.Close()
        End Try

    End Sub
    Public Sub Save(Optional ByVal SaveAs As FileInfo = Nothing)
        ' With no argument, the file that was loaded is overwritten.
        If SaveAs Is Nothing Then SaveAs = FileName
        Dim GzFileStream As FileStream = File.Create(SaveAs.FullName)
        Dim gzipStream As New GZipStream(GzFileStream, CompressionMode.Compress)
        Dim writer As XmlWriter = XmlWriter.Create(gzipStream)
        doc.Save(writer)
        ' Closing in this order flushes the writer into the gzip stream and lets gzip write its
        ' trailer before the file closes.
        writer.Close()
        gzipStream.Close()
        GzFileStream.Close()
    End Sub
    Public Sub SaveXml(Optional ByVal SaveAs As FileInfo = Nothing)
        If SaveAs Is Nothing Then SaveAs = New FileInfo(FileName.FullName & ".xml")
        ' OpenWrite does not truncate, so an existing file is deleted first to avoid leftover
        ' bytes.
        If SaveAs.Exists Then SaveAs.Delete()
        Dim FileStream As FileStream = File.OpenWrite(SaveAs.FullName)
        Dim writer As XmlWriter = XmlWriter.Create(FileStream)
        doc.Save(writer)
        writer.Close()
        FileStream.Close()
    End Sub
    Public Sub LoadXml(Optional ByVal LoadFrom As FileInfo = Nothing)
        If LoadFrom Is Nothing Then LoadFrom = New FileInfo(FileName.FullName & ".xml")
        doc = XDocument.Load(LoadFrom.FullName)
    End Sub
    Private Shared Function ReadAllBytesFromStream(ByVal stream As Stream, ByRef buffer As Byte()) As Integer
        ' Use this method is used to read all bytes from a stream.
        Dim offset As Integer = 0
        Dim totalCount As Integer = 0
        While True
            ' ReDim x(n) gives length n+1, so each pass leaves room for buffer_size more bytes at
            ' offset. Example: after the first 4096 bytes, the length becomes 8193 and the next
            ' read starts at index 4096.
            ReDim Preserve buffer(totalCount + buffer_size)
            Dim bytesRead As Integer = stream.Read(buffer, offset, buffer_size)
            If bytesRead = 0 Then Exit While
            offset += bytesRead
            totalCount += bytesRead
        End While
        Return totalCount
    End Function
End Class
