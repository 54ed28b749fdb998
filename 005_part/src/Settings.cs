/// <summary>
/// Класс с параметрами COM- порта.
/// </summary>
sealed class Settings
{
}
