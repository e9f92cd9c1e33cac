namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Controls to be enabled.
    /// </summary>
    [System.Flags]
    public enum Controls4LetterConfigurationWindowEnum
    {
        /// <summary>
        /// None of controls has to be enabled.
        /// </summary>
        None = 0,
        /// <summary>
        /// The data export production tab.
        /// </summary>
        AutomaticDataExportProduction = 1
                
    }
}
