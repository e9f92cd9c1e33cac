// Stand-in of the CRM server's service contracts (Torvozo.Services): the enums that part 008 uses.
namespace Torvozo.Services
{
    public enum AttributeValueRestrictionsEnum { None, OnlyAvailableListValuesPossible, ReadOnlyUser }
    /// <summary>Write and Update name the same right.</summary>
    public enum ObjectFunctionEnum { Delete, Update, Write = Update }
    public enum ObjectPadFunctionEnum { Create }
    public enum ObjectPadAttributeTypeEnum { B2CCustomer, Family }
}
