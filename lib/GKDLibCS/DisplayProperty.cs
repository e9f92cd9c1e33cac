namespace GKDLibCS
{
    /// <summary>
    /// A named value to show to the user.
    /// </summary>
    public class DisplayProperty
    {
        public string Name { get; }
        public string Value { get; }

        public DisplayProperty(string name, string value)
        {
            Name = name;
            Value = value;
        }
    }
}
