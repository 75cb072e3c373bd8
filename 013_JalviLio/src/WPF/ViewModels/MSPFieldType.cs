namespace MSProjectUtilities
{
    /// <summary>
    /// The data field kinds the lookup settings list; the name plus a number gives the Project field name.
    /// </summary>
    public enum MSPFieldType
    {
        TEXT,
        NUMBER,
        DATE
    }
}
