' Collection of log filter entries in the configuration file, each written as a bare <filter>
' element because the collection is a basic map, and keyed by its catalog attribute.
Imports System.Configuration

Public Class LogFilterElementCollection
    Inherits ConfigurationElementCollection

    Default Public Overloads Property Item(ByVal index As Integer) As LogFilterElement
        Get
            Return CType(BaseGet(index), LogFilterElement)
        End Get
        Set(ByVal Value As LogFilterElement)
            ' Replacing at an index removes any existing element first, then inserts the new one
            ' at that same position.
            If (Not (BaseGet(index)) Is Nothing) Then
                BaseRemoveAt(index)
            End If
            BaseAdd(index, Value)
        End Set
    End Property

    Public Function IndexOf(ByVal name As String) As Integer
        ' Case-insensitive search by catalog; returns -1 when no element matches.
        name = name.ToLower
        For idx As Integer = 0 To Count - 1
            If Item(idx).Catalog.ToLower = name Then Return idx
        Next
        Return -1
    End Function

    Public Overrides ReadOnly Property CollectionType As ConfigurationElementCollectionType
        Get
            Return ConfigurationElementCollectionType.BasicMap
        End Get
    End Property

    Protected Overrides Function CreateNewElement() As ConfigurationElement
        Return New LogFilterElement()
    End Function

    Protected Overrides Function GetElementKey(ByVal element As ConfigurationElement) As Object
        Return CType(element, LogFilterElement).Catalog
    End Function

    Protected Overrides ReadOnly Property ElementName As String
        Get
            Return "filter"
        End Get
    End Property

End Class
