Imports System
Imports System.IO
Imports System.Xml.Linq

''' <summary>
''' Wraps one dictionary element. Its properties read and write the element's attributes directly in
''' the project document.
''' </summary>
Public Class KtmDictionary
    Inherits KtmElement
    Public Property Import() As FileInfo
        Get
            ' A missing impfile attribute converts to Nothing, which CStr compares equal to "". So
            ' this returns Nothing for a missing or empty impfile, or when dbType is "1".
            If CStr(XE.Attribute("impfile")) = "" Or XE.Attribute("dbType") = "1" Then Return Nothing
            Return New FileInfo(XE.Attribute("impfile"))
        End Get
        Set(ByVal value As FileInfo)
            ' The setters only change existing attributes. If the attribute is missing, .Value
            ' raises NullReferenceException.
            XE.Attribute("impfile").Value = value.FullName
        End Set
    End Property
    Public Property ImportRelative() As String
        Get
            Return XE.Attribute("imprel")
        End Get
        Set(ByVal value As String)
            XE.Attribute("imprel").Value = value
        End Set
    End Property
    Public Property txtpath() As String
        Get
            Return XE.Attribute("txtpath")
        End Get
        Set(ByVal value As String)
            XE.Attribute("txtpath").Value = value
        End Set
    End Property
    Public Sub New(ByVal TheProject As KtmProject, ByVal XEle As XElement)
        MyBase.New(TheProject, XEle)
    End Sub
End Class

''' <summary>
''' Adds nothing to KtmDictionary but the type.
''' </summary>
Public Class KtmDatabase
    Inherits KtmDictionary
    Public Sub New(ByVal TheProject As KtmProject, ByVal XEle As XElement)
        MyBase.New(TheProject, XEle)
    End Sub
End Class
