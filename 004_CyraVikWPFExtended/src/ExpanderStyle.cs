namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// How SSIDataGrid draws the expander of a hierarchical row.
    /// </summary>
    public enum ExpanderStyle { Box, Arrow }
}
