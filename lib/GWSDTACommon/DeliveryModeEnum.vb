''' <summary>
''' How an order is delivered; the underscores are part of the serialized names.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales")>
Public Enum DeliveryModeEnum
    Counter_payment
    Pickup_at_counter
    Print_at_home
End Enum
