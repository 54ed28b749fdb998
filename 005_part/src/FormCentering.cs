/// <summary>
/// Вспомогательный класс для размещения окошек всплывающих сообщений по центру экрана.
/// </summary>
static class FormCentering
{
    /// <summary>
    /// Метод для размещения окошка сообщения по центру другой формы.
    /// </summary>
    /// <param name="firstWin">Форма, по отношению к центру которой будет позиционироваться окно сообщений.</param>
    /// <param name="secondWin">Окно сообщения.</param>
    internal static void CenterOnForm(System.Windows.Forms.Form firstWin, System.Windows.Forms.Form secondWin)
    {
        int top = 0, left = 0;

        if (firstWin.Height >= secondWin.Height)
        {
            top = firstWin.Top + (firstWin.Height - secondWin.Height) / 2;
        }
        else
        {
            top = firstWin.Top - (secondWin.Height - firstWin.Height) / 2;
        }

        if (firstWin.Width >= secondWin.Width)
        {
            left = firstWin.Left + (firstWin.Width - secondWin.Width) / 2;
        }
        else
        {
            left = firstWin.Left - (secondWin.Width - firstWin.Width) / 2;
        }

        PlaceToCenter(top, left, secondWin);
    }

    /// <summary>
    /// Метод для размещения Form по центру текущего рабочего экрана.
    /// </summary>
    /// <param name="win">Форма для позиционирования.</param>
    internal static void CenterOnScreen(System.Windows.Forms.Form win)
    {
        int height, width, y, x;
        System.Drawing.Rectangle rectangle = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea;

        height = rectangle.Height;
        width = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width;

        y = (height - win.Height) / 2;
        x = (width - win.Width) / 2;

        PlaceToCenter(y, x, win);
    }

    /// <summary>
    /// Метод для размещения Form в заданных координатах экрана.
    /// </summary>
    /// <param name="top">Координата Y.</param>
    /// <param name="left">Координата X.</param>
    /// <param name="win">Форма, которую нужно позиционировать.</param>
    static void PlaceToCenter(int top, int left, System.Windows.Forms.Form win)
    {
        if (top < 0)
            top = 0;
        if (left < 0)
            left = 0;

        win.Left = left;
        win.Top = top;
    }
}
