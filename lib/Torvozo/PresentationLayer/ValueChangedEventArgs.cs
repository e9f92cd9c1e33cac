// Torvozo.PresentationLayer: the event that a control manager raises when a value changes.
using System;

namespace Torvozo.PresentationLayer
{
    public delegate void ValueChangedEventHandler(object sender, ValueChangedEventArgs e);

    public class ValueChangedEventArgs : EventArgs
    {
        public static readonly new ValueChangedEventArgs Empty = new ValueChangedEventArgs(null);

        public ValueChangedEventArgs(object value)
        {
            Value = value;
        }

        public object Value { get; private set; }
    }
}
