// Stand-in of the CRM server (Torvozo.Services): generic attribute types and values.
namespace Torvozo.Services
{
    /// <summary>A generic attribute: its id, label and default value.</summary>
    public class AttributeTypeView : BaseView
    {
        public AttributeTypeView(string id, string name, object defaultValue, AttributeValueRestrictionsEnum restrictions)
        {
            Id = id;
            Name = name;
            StringRepresentation = name;
            DefaultValue = defaultValue;
            Restrictions = restrictions;
        }

        public string Name { get; set; }
        public object DefaultValue { get; set; }
        public AttributeValueRestrictionsEnum Restrictions { get; set; }
    }

    public class StringAttributeTypeView : AttributeTypeView
    {
        public StringAttributeTypeView(string id, string name, string defaultValue)
            : base(id, name, defaultValue, AttributeValueRestrictionsEnum.None)
        {
        }
    }

    /// <summary>An attribute whose value is one of a list of items.</summary>
    public class ListAttributeTypeView : AttributeTypeView
    {
        public ListAttributeTypeView(string id, string name, ListItemView defaultValue, AttributeValueRestrictionsEnum restrictions, ListItemView[] items)
            : this(id, name, defaultValue, restrictions, items, false, false, null)
        {
        }

        public ListAttributeTypeView(string id, string name, ListItemView defaultValue, AttributeValueRestrictionsEnum restrictions, ListItemView[] items, bool isMandatory, bool isMultiple, string description)
            : base(id, name, defaultValue, restrictions)
        {
            Items = items ?? new ListItemView[0];
            IsMandatory = isMandatory;
            IsMultiple = isMultiple;
            Description = description;
        }

        public ListItemView[] Items { get; private set; }
        public bool IsMandatory { get; private set; }
        public bool IsMultiple { get; private set; }
        public string Description { get; private set; }
    }

    /// <summary>An object pad offered as an attribute (the pad to open for a link).</summary>
    public class ObjectPadAttributeTypeView : AttributeTypeView
    {
        public ObjectPadAttributeTypeView(string id, string name, ObjectPadAttributeTypeEnum objectPadType)
            : base(id, name, null, AttributeValueRestrictionsEnum.None)
        {
            ObjectPadType = objectPadType;
        }

        public ObjectPadAttributeTypeEnum ObjectPadType { get; private set; }
    }

    /// <summary>The value given to an attribute.</summary>
    public class AttributeView
    {
        public AttributeView(string attributeTypeId, object value)
        {
            AttributeTypeId = attributeTypeId;
            Value = value;
        }

        public string AttributeTypeId { get; set; }
        public object Value { get; set; }
    }
}
