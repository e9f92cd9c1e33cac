' Configuration element for one log filter entry, read and written through the base class's
' property bag: optional catalog, partner and services attributes kept as raw strings, plus a
' required logLevel attribute.
Imports System.Configuration
Imports GDta

Public Class LogFilterElement
    Inherits ConfigurationElement

    <ConfigurationProperty("catalog", IsRequired:=False)>
    Public Property Catalog As String
        Get
            Return CStr(Item("catalog"))
        End Get
        Set(ByVal value As String)
            Item("catalog") = value
        End Set
    End Property

    <ConfigurationProperty("partner", IsRequired:=False)>
    Public Property Partner As String
        Get
            Return CStr(Item("partner"))
        End Get
        Set(ByVal value As String)
            Item("partner") = value
        End Set
    End Property

    <ConfigurationProperty("services", IsRequired:=False)>
    Public Property Services As String
        Get
            Return CStr(Item("services"))
        End Get
        Set(ByVal value As String)
            Item("services") = value
        End Set
    End Property

    <ConfigurationProperty("logLevel", IsRequired:=True)>
    Public Property LogLevel As LogLevel
        Get
            ' The bag holds the value boxed; it is converted to Integer and then back to the
            ' LogLevel enum.
            Return CType(CInt(Item("logLevel")), LogLevel)
        End Get
        Set(ByVal value As LogLevel)
            Item("logLevel") = value
        End Set
    End Property


End Class
