''' <summary>
''' Base of the typed attribute values. Each XmlInclude names a subclass that the serializer may
''' write or read in its place, marked by xsi:type, so a new value kind must be added to this list.
''' </summary>
<XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9/sales"), XmlInclude(GetType(StringAttributeValue)), XmlInclude(GetType(ImageAttributeValue)), XmlInclude(GetType(IntAttributeValue)), XmlInclude(GetType(LongAttributeValue)), XmlInclude(GetType(UnsignedLongAttributeValue)), XmlInclude(GetType(DateAttributeValue)), XmlInclude(GetType(DateTimeAttributeValue)), XmlInclude(GetType(BooleanAttributeValue)), XmlInclude(GetType(BinaryAttributeValue)), XmlInclude(GetType(DecimalAttributeValue))>
Public MustInherit Class AttributeValue
End Class
