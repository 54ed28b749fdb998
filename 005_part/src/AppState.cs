/// <summary>
/// Класс с параметрами для системы команд.
/// </summary>
sealed partial class AppState
{
    internal bool IsLoaded = false;
    internal bool IsDirty = false;
    internal int RetryCount = 0;
    internal int Timeout = 0;

    internal AppState()
    {
        Reset();
    }

    /// <summary>
    /// Возвращает параметры к начальным значениям.
    /// </summary>
    internal void Reset()
    {
        IsLoaded = false;
        IsDirty = false;
        RetryCount = 0;
        Timeout = 0;
    }
}
