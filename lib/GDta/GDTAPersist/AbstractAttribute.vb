Namespace GDTAPersist
    ''' <summary>
    ''' A key and typed value that a partner sends on an order, an item or a ticket (row of ItemAttribute; the value
    ''' as text, bytes as base64).
    ''' </summary>
    Public MustInherit Class AbstractAttribute
        Public ReadOnly Property Key As String
        Public ReadOnly Property Value As Object

        Protected Sub New(key As String, value As Object)
            Me.Key = key
            Me.Value = value
        End Sub

        Protected Overridable ReadOnly Property TextValue As String
            Get
                Return Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture)
            End Get
        End Property

        Protected Overridable ReadOnly Property AttributeTypeId As String = Nothing
        Protected Overridable ReadOnly Property MimeType As String = Nothing

        Friend Shared Function SaveAll(attributes As List(Of AbstractAttribute), partner As GPartner, orderId As String, ownerId As String, mdb As GMDB) As Boolean
            Return attributes.All(Function(a) Insert(mdb, "ItemAttribute", "PartnerCompanyCode,PartnerCode,Order_Id,Owner_Id,AKey,AType,AValue,AttributeTypeId,MimeType",
                                                     partner.CompanyCode.Value, partner.Code.Value, orderId, ownerId, a.Key, a.GetType().Name, a.TextValue, a.AttributeTypeId, a.MimeType))
        End Function
    End Class
End Namespace
