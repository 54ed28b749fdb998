/// <summary>
/// Точка входа приложения.
/// </summary>
static class Program
{
    [System.STAThread]
    static void Main()
    {
        System.Windows.Forms.Application.Run(new MainForm());
    }
}
