Imports System.IO.Compression

''' <summary>
''' Writes test projects: each test gets a folder of its own with a gzipped .fpr in it.
''' </summary>
Module Fpr
    Public Function Write(ByVal xml As String, Optional ByVal name As String = "inv.fpr") As FileInfo
        Dim dir As String = Path.Combine(Path.GetTempPath(), "ktmtest-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim file As New FileInfo(Path.Combine(dir, name))
        Using gz As New GZipStream(file.Create(), CompressionMode.Compress), w As New StreamWriter(gz)
            w.Write(xml)
        End Using
        Return file
    End Function
End Module
