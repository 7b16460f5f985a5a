' Reads and edits XML held in strings. Each call parses its input into a fresh XmlDocument with no
' XmlResolver, so external resources are not fetched, and returns a string. getXmlElement picks
' the index-th element with a given tag at any depth. setReportElement finds the first report
' element with a direct reportid child matching the id, then updates or appends the named child
' and reserializes the whole document.
Option Explicit On
Option Strict On

Imports System.Xml

Public Class XmlUtil
    ''' <summary>
    ''' Only 0 selects markup; any other getAs value, not just GET_AS_TEXT, returns text.
    ''' </summary>
    Public Shared GET_AS_XML As Integer = 0
    Public Shared GET_AS_TEXT As Integer = 1

    Public Shared Function getXmlElement(ByVal innerXml As String, ByVal elementName As String, ByVal index As Integer, ByVal getAs As Integer) As String
        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        doc.LoadXml(innerXml)
        Dim nodes As XmlNodeList = doc.GetElementsByTagName(elementName)

        ' Index is zero-based: with two matches, an index of 2 or more gives an empty string.
        If nodes.Count <= index Then
            Return ""
        End If

        Dim retVal As String
        If getAs = GET_AS_XML Then
            ' For <a><b>x</b></a>, the InnerXml of a is "<b>x</b>" while its InnerText is "x".
            retVal = nodes.Item(index).InnerXml
        Else
            retVal = nodes.Item(index).InnerText
        End If

        Return retVal
    End Function

    Public Shared Function setReportElement(ByVal xml As String, ByVal reportId As String, ByVal elementName As String, ByVal value As String) As String
        Dim xmlDoc As New XmlDocument
        xmlDoc.XmlResolver = Nothing
        xmlDoc.LoadXml(xml)

        Dim reports As XmlNodeList = xmlDoc.GetElementsByTagName("report")

        'Look for report with given ID
        Dim report As XmlNode
        For Each report In reports
            'Found the report
            If elementExists(report.ChildNodes, "reportid", reportId) Then
                'Elemnt exists, update it
                If elementExists(report.ChildNodes, elementName) Then
                    ' Every direct child with that name is overwritten, not just the first.
                    updateChildNodeElement(report.ChildNodes, elementName, value)
                Else
                    'Element doesnt exist create it
                    addChildNodeElement(xmlDoc, report, elementName, value)
                End If
                ' Only the first report whose id matches is changed.
                Exit For
            End If
        Next

        ' With no matching report, the document comes back reserialized but otherwise unchanged.
        Return xmlDoc.OuterXml
    End Function

    Private Shared Sub addChildNodeElement(ByRef xmlDoc As XmlDocument, ByRef xmlNode As XmlNode, ByVal elementName As String, ByVal value As String)
        Dim newElement As XmlElement = xmlDoc.CreateElement(elementName)
        newElement.InnerText = value
        xmlNode.AppendChild(newElement)
    End Sub

    Private Shared Sub updateChildNodeElement(ByRef xmlNodes As XmlNodeList, ByVal elementName As String, ByVal value As String)
        Dim tmpNode As XmlNode
        For Each tmpNode In xmlNodes
            If tmpNode.Name.Equals(elementName) Then
                tmpNode.InnerText = value
            End If
        Next
    End Sub

    ''' <summary>
    ''' Name and text must match exactly and case-sensitively; InnerText includes nested text.
    ''' </summary>
    Private Shared Function elementExists(ByVal xmlNodes As XmlNodeList, ByVal elementName As String, ByVal value As String) As Boolean
        Dim tmpNode As XmlNode
        For Each tmpNode In xmlNodes
            If tmpNode.Name.Equals(elementName) AndAlso tmpNode.InnerText.Equals(value) Then
                Return True
            End If
        Next

        Return False
    End Function

    Private Shared Function elementExists(ByVal xmlNodes As XmlNodeList, ByVal elementName As String) As Boolean
        Dim tmpNode As XmlNode
        For Each tmpNode In xmlNodes
            If tmpNode.Name.Equals(elementName) Then
                Return True
            End If
        Next

        Return False
    End Function

End Class
