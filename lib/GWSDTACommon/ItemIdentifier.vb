''' <summary>
''' Identifies an ordered item by its ID and reservation number, with a quantity that cannot be
''' negative.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/common")>
Public Class ItemIdentifier
    Public Property OrderItemID As String
    Public Property ReservationNumber As String
    Public Property Quantity As ULong
End Class
