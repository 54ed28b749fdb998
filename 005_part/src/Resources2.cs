/// <summary>
/// Вспомогательный класс для локализации.
/// </summary>
[System.Diagnostics.DebuggerNonUserCode(), System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
internal sealed class Resources2
{
    /// <summary>
    /// Static, so a single ResourceManager reference is shared across the whole program.
    /// </summary>
    private static global::System.Resources.ResourceManager resourceMan;
    /// <summary>
    /// Also static. It is a CultureInfo reference that stays null until assigned.
    /// </summary>
    private static global::System.Globalization.CultureInfo resourceCulture;
    [global::System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
    internal Resources2()
    {
    }
}
