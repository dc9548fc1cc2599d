' Builds a path from one directory to a target by comparing separator-split segments
' case-insensitively. The target comes back unchanged when both paths are rooted on different
' roots or when not even the first segment matches. Otherwise each non-empty source segment past
' the shared prefix becomes "..", followed by the target's remaining segments.
Imports System.IO
Public Class PathUtil
    ' ''converts "C:\ABCD" and "C:\ABCD\EFGH\IJ" to "EFGH\IJ"
    Public Shared Function RelativePathTo(ByVal fromDirectory As String, _
     ByVal toPath As String) As String
        ' SEE: ENSURE THE DIRECTORIES ENDSWITH "\"
        If fromDirectory Is Nothing Then _
         Throw New ArgumentNullException("fromDirectory")

        If toPath Is Nothing Then _
         Throw New ArgumentNullException("toPath")

        ' The root check runs only when both paths are rooted, so a relative pair goes straight to
        ' segment matching.
        Dim _isPathRooted As Boolean = (Path.IsPathRooted(fromDirectory) AndAlso Path.IsPathRooted(toPath))

        If _isPathRooted Then
            Dim isDifferentRoot As Boolean = _
             (String.Compare(Path.GetPathRoot(fromDirectory), _
               Path.GetPathRoot(toPath), True) <> 0)

            If isDifferentRoot Then
                Return toPath
            End If
        End If

        Dim fromDirectories As New System.Collections.Specialized.StringCollection()

        Dim fromDirectoryParts As String() = _
         fromDirectory.Split(Path.DirectorySeparatorChar)

        Dim toPathParts As String() = _
         toPath.Split(Path.DirectorySeparatorChar)

        Dim length As Integer = _
         Math.Min(fromDirectoryParts.Length, _
           toPathParts.Length)

        Dim lastCommonRoot As Integer = -1

        ' FIND COMMON ROOT
        For x As Integer = 0 To length - 1

            ' Matching stops at the first differing segment. For example, with "C:\A\B" and
            ' "C:\A\C\D", lastCommonRoot ends at 1.
            If (String.Compare(fromDirectoryParts(x), toPathParts(x), True) <> 0) _
            Then
                Exit For
            End If

            lastCommonRoot = x
        Next

        If lastCommonRoot = -1 Then
            Return toPath
        End If

        ' GET RELATIVE PATH AT FROM DIRECTORY
        For x As Integer = lastCommonRoot + 1 To fromDirectoryParts.Length - 1
            ' Empty parts are skipped, so a trailing separator on fromDirectory adds no extra
            ' "..". In the example, only "B" remains, giving one "..", and C and D follow, so the
            ' result is "..\C\D".
            If fromDirectoryParts(x).Length > 0 Then
                fromDirectories.Add("..")
            End If
        Next

        ' GET RELATIVE PATH FROM PATH
        For x As Integer = lastCommonRoot + 1 To toPathParts.Length - 1
            fromDirectories.Add(toPathParts(x))
        Next

        ' When the two paths are identical, Count is 0, the array has no elements and the joined
        ' result is empty.
        Dim relativeParts As String() = New String(fromDirectories.Count - 1) {}
        fromDirectories.CopyTo(relativeParts, 0)

        Dim newPath As String = _
         String.Join(Path.DirectorySeparatorChar.ToString(), relativeParts)

        Return newPath
    End Function
End Class
