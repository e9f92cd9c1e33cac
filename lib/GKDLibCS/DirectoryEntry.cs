namespace GKDLibCS
{
    /// <summary>
    /// One layer listed in a data carrier's directory.
    /// </summary>
    public class DirectoryEntry
    {
        public int LayerNumber { get; set; }
        public int ApplicationNumber { get; set; }
        public int CompanyNumber { get; set; }
    }
}
