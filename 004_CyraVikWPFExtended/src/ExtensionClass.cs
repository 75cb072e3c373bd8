using System.Windows;

/// <summary>
/// A class used to extend a Thickness object.
/// </summary>
public static class ExtensionClass
{
    /// <summary>
    /// Method to check if an object was not initialized.
    /// </summary>
    /// <param name="t">The Thickness object used to check if it was initialized or not.</param>
    /// <returns>A bool with the value true / false defining if the object was not initialized or not.</returns>
    public static bool IsDefault(this Thickness t)
    {
        // Exact comparison against zero on all four sides, so a Thickness of 0.0001 on any side
        // counts as set, and an explicit uniform zero margin reads as uninitialised.
        if (t.Left == 0 && t.Right == 0 && t.Top == 0 && t.Bottom == 0)
        {
            return true;
        }

        return false;
    }
}
