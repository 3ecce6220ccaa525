// Stand-in for PropertyBagLib: PropertySpec, its collection, and PropertyTable, a bag of named
// values whose specs show as the object's properties to anything that asks TypeDescriptor
// (property grids, the ObjectListView stand-in's columns).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace PropertyBagLib
{
    /// <summary>
    /// A spec here holds only a name and a type, so a property grid shows no category, description
    /// or default value for it; PropertyBagLib's PropertySpec also carries those and passes them on
    /// to its descriptor.
    /// </summary>
    public class PropertySpec
    {
        public PropertySpec(string name, Type type)
        {
            Name = name;
            Type = type;
        }

        public string Name { get; private set; }

        public Type Type { get; private set; }
    }

    public class PropertySpecCollection : Collection<PropertySpec> { }

    /// <summary>Values by property name; a name with no value reads as null.</summary>
    public class PropertyTable : ICustomTypeDescriptor
    {
        readonly Hashtable values = new Hashtable();

        public PropertyTable() { Properties = new PropertySpecCollection(); }

        public PropertySpecCollection Properties { get; private set; }

        public object this[string key]
        {
            get { return values[key]; }
            set { values[key] = value; }
        }

        PropertyDescriptorCollection ICustomTypeDescriptor.GetProperties(Attribute[] attributes)
        {
            var list = new List<PropertyDescriptor>();
            var seen = new HashSet<string>();
            foreach (PropertySpec spec in Properties)
                if (seen.Add(spec.Name)) list.Add(new SpecDescriptor(spec, attributes));
            return new PropertyDescriptorCollection(list.ToArray());
        }

        PropertyDescriptorCollection ICustomTypeDescriptor.GetProperties() { return ((ICustomTypeDescriptor)this).GetProperties(null); }
        AttributeCollection ICustomTypeDescriptor.GetAttributes() { return TypeDescriptor.GetAttributes(this, true); }
        string ICustomTypeDescriptor.GetClassName() { return TypeDescriptor.GetClassName(this, true); }
        string ICustomTypeDescriptor.GetComponentName() { return TypeDescriptor.GetComponentName(this, true); }
        TypeConverter ICustomTypeDescriptor.GetConverter() { return TypeDescriptor.GetConverter(this, true); }
        EventDescriptor ICustomTypeDescriptor.GetDefaultEvent() { return TypeDescriptor.GetDefaultEvent(this, true); }
        PropertyDescriptor ICustomTypeDescriptor.GetDefaultProperty() { return null; }
        object ICustomTypeDescriptor.GetEditor(Type editorBaseType) { return TypeDescriptor.GetEditor(this, editorBaseType, true); }
        EventDescriptorCollection ICustomTypeDescriptor.GetEvents(Attribute[] attributes) { return TypeDescriptor.GetEvents(this, attributes, true); }
        EventDescriptorCollection ICustomTypeDescriptor.GetEvents() { return TypeDescriptor.GetEvents(this, true); }
        object ICustomTypeDescriptor.GetPropertyOwner(PropertyDescriptor pd) { return this; }

        class SpecDescriptor : PropertyDescriptor
        {
            readonly PropertySpec spec;

            public SpecDescriptor(PropertySpec spec, Attribute[] attrs) : base(spec.Name, attrs) { this.spec = spec; }

            public override Type ComponentType { get { return typeof(PropertyTable); } }
            public override bool IsReadOnly { get { return false; } }
            public override Type PropertyType { get { return spec.Type; } }
            /// <summary>
            /// Reset and serialization are always off here because no default value is compared;
            /// PropertyBagLib compares the current value with the spec's default value to decide
            /// both.
            /// </summary>
            public override bool CanResetValue(object component) { return false; }
            public override void ResetValue(object component) { }
            public override bool ShouldSerializeValue(object component) { return false; }
            public override object GetValue(object component) { return ((PropertyTable)component)[spec.Name]; }
            public override void SetValue(object component, object value) { ((PropertyTable)component)[spec.Name] = value; OnValueChanged(component, EventArgs.Empty); }
        }
    }
}
