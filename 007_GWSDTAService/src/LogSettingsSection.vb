' Configuration section whose filters child element holds the log filter entries.
Imports System.Configuration

Public Class LogSettingsSection
    Inherits ConfigurationSection

    <ConfigurationProperty("filters")>
    Public ReadOnly Property Filters As LogFilterElementCollection
        Get
            Return CType(MyBase.Item("filters"), LogFilterElementCollection)
        End Get
    End Property
End Class
