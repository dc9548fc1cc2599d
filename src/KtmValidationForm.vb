' Wraps one valform element and names it after its parent's name attribute. FixNegativeCoords
' walks everything under the form's tab children. It sets a left or top below 1, or a width or
' height below 10, to 20, and counts each value it changes.
Imports System
Imports System.Xml.Linq

Public Class KtmValidationForm
    Protected Project As KtmProject
    Protected XE As XElement
    Public Sub New(ByVal TheProject As KtmProject, ByVal XEle As XElement)
        Project = TheProject
        XE = XEle
    End Sub
    Public ReadOnly Property ClassName() As String
        Get
            ' A missing or empty name on the parent gives Base.
            If CStr(XE.Parent.Attribute("name")) = "" Then
                Return "Base"
            Else
                Return XE.Parent.Attribute("name")
            End If
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return ClassName & " Validation Form"
    End Function
    Public Function FixNegativeCoords() As Integer
        ' An element missing one of the attributes is left as it is. Any other error is skipped, so
        ' the loop still reaches the remaining elements.
        On Error Resume Next
        Dim FixCount As Integer = 0
        Dim q = From ke As XElement In XE.Elements("tab").Descendants
        For Each ke As XElement In q
            ' Elements named mappings are skipped even when they carry all four attributes.
            If ke.Name <> "mappings" AndAlso ke.Attribute("left") IsNot Nothing AndAlso ke.Attribute("top") IsNot Nothing AndAlso ke.Attribute("width") IsNot Nothing AndAlso ke.Attribute("height") IsNot Nothing Then
                ' The attribute text is converted to a number for the comparison. For example,
                ' left "-5" becomes 20 and adds 1 to the count, while a width of "10" is kept.
                If ke.Attribute("left").Value < 1 Then
                    ke.Attribute("left").Value = 20
                    FixCount += 1
                End If
                If ke.Attribute("top").Value < 1 Then
                    ke.Attribute("top").Value = 20
                    FixCount += 1
                End If
                If ke.Attribute("width").Value < 10 Then
                    ke.Attribute("width").Value = 20
                    FixCount += 1
                End If
                If ke.Attribute("height").Value < 10 Then
                    ke.Attribute("height").Value = 20
                    FixCount += 1
                End If
            End If
        Next
        Return FixCount
    End Function
End Class
