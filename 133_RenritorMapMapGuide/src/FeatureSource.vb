' Loads a feature source resource's XML document when constructed and exposes its connection
' parameters. Parameters builds a name-to-value dictionary from every Parameter element on first
' access and caches it. ServiceName, UserName, Password and DataStore look up fixed keys in that
' dictionary and return Nothing when a key is absent. IsFeatureSource checks only the root element
' name.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Xml
Imports OSGeo.MapGuide

Public Class FeatureSource
    Private xmlDoc As New XmlDocument()
    Private mParameters As Dictionary(Of String, String) = Nothing
    Private nodeParam As String = "Parameter"
    Private nodeName As String = "Name"
    Private nodeValue As String = "Value"
    Private elemServiceName As String = "Service"
    Private elemUserName As String = "Username"
    Private elemPassword As String = "Password"
    Private elemDataStore As String = "DataStore"
    Private elemFeatureSource As String = "FeatureSource"

    ''' <summary>
    ''' The resource content is read as text and parsed at once, so malformed XML makes the
    ''' constructor throw.
    ''' </summary>
    Friend Sub New(ByVal resourceService As MgResourceService, ByVal featureResId As MgResourceIdentifier)
        Dim byReader As Global.OSGeo.MapGuide.MgByteReader = resourceService.GetResourceContent(featureResId)
        Dim xmlStr As String = byReader.ToString()
        xmlDoc.LoadXml(xmlStr)
    End Sub

    Friend ReadOnly Property IsFeatureSource() As Boolean
        Get
            Dim docElem As XmlNode = xmlDoc.DocumentElement
            ' Compares the root name ignoring case. A document with no root counts as not a
            ' feature source.
            If docElem Is Nothing OrElse String.IsNullOrEmpty(docElem.Name) OrElse Not elemFeatureSource.Equals(docElem.Name, StringComparison.InvariantCultureIgnoreCase) Then
                Return False
            End If
            Return True
        End Get
    End Property

    Friend ReadOnly Property ServiceName() As String
        Get
            Dim result As String = Nothing
            ' Keys are matched with the dictionary's default comparer, which is case-sensitive, so
            ' the parameter name must be exactly "Service".
            Parameters.TryGetValue(elemServiceName, result)
            Return result
        End Get
    End Property

    Friend ReadOnly Property UserName() As String
        Get
            Dim result As String = Nothing
            Parameters.TryGetValue(elemUserName, result)
            Return result
        End Get
    End Property

    Friend ReadOnly Property Password() As String
        Get
            Dim result As String = Nothing
            Parameters.TryGetValue(elemPassword, result)
            Return result
        End Get
    End Property

    Friend ReadOnly Property DataStore() As String
        Get
            Dim result As String = Nothing
            Parameters.TryGetValue(elemDataStore, result)
            Return result
        End Get
    End Property

    Friend ReadOnly Property Parameters() As IDictionary(Of String, String)
        Get
            If (mParameters Is Nothing) Then
                mParameters = New Dictionary(Of String, String)
                ' GetElementsByTagName finds Parameter elements at any depth, not just direct
                ' children of the root.
                Dim xmlNodes As XmlNodeList = xmlDoc.GetElementsByTagName(nodeParam)
                For Each paramNode As XmlNode In xmlNodes
                    If (paramNode.HasChildNodes) Then
                        Dim paramName As String = Nothing
                        Dim paramValue As String = Nothing

                        For Each node As XmlNode In paramNode.ChildNodes
                            ' When a Parameter has more than one Name or Value child, the last one
                            ' wins.
                            Select Case node.Name
                                Case nodeName
                                    paramName = node.InnerText
                                Case nodeValue
                                    paramValue = node.InnerText
                            End Select
                        Next
                        ' Only parameters that have both a name and a value are stored.
                        If (Not paramName Is Nothing And Not paramValue Is Nothing) Then
                            ' A repeated parameter name makes Add throw. mParameters is already
                            ' assigned by then, so later reads return the partly filled cache.
                            mParameters.Add(paramName, paramValue)
                        End If
                    End If
                Next
            End If
            Return mParameters
        End Get
    End Property

End Class 'FeatureSource
