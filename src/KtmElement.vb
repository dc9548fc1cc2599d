' Wraps one project XML element and exposes its name attribute; subclasses read and write further
' attributes on the same element XE.
Imports System
Imports System.Xml.Linq

Public Class KtmElement
    Protected Project As KtmProject
    Protected XE As XElement
    Public Property Name() As String
        Get
            Return XE.Attribute("name")
        End Get
        Set(ByVal value As String)
            XE.Attribute("name").Value = value
        End Set
    End Property
    Public Sub New(ByVal TheProject As KtmProject, ByVal XEle As XElement)
        Project = TheProject
        XE = XEle
    End Sub
End Class
