/*
 * Sets up the main form and loads the command tree. Field initializers create one Settings and one
 * AppState, and the MainForm constructor hands both to an XmlController, which shares them rather
 * than copying them. The constructor then builds the tree from Commands.xml, clears the response
 * box and centers the form on the primary screen. XmlController records whether the load succeeded
 * in the shared AppState flags. If the file cannot be read or parsed, it falls back to a document
 * with only an empty Commands root. AboutForm and ValueDialog only run their designer setup and
 * dispose their component container.
 */
using System.ComponentModel;
using System.Windows.Forms;
using System.IO.Ports;
using System.Xml;
using Microsoft.WindowsCE.Forms;
using System.CodeDom.Compiler;
using System.Resources;
using System.ComponentModel.Design;

/// <summary>
/// Основная форма приложения.
/// </summary>
public sealed partial class MainForm : System.Windows.Forms.Form
{
    private XmlController xmlController;
    /// <summary>
    /// Класс с параметрами COM- порта.
    /// </summary>
    private Settings portManager = new Settings();
    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.MainMenu mainMenu1;
    private System.Windows.Forms.Button buttonTransmit;
    private System.IO.Ports.SerialPort serialPort1;
    private System.Windows.Forms.TextBox textResponse;
    private System.Windows.Forms.Timer timer1;
    private System.Windows.Forms.TextBox textCommand;
    private InputPanel inputPanel1;
    /// <summary>
    /// Класс с параметрами для системы команд.
    /// </summary>
    private AppState cmdParams = new AppState();
    private MenuItem menuItem1;
    private Button buttonPreset;
    private MenuItem menuItem2;
    private MenuItem menuItemSet;
    private MenuItem menuItemRestore;
    private MenuItem menuItem5;
    private MenuItem menuSaveAs;
    private MenuItem menuItemExit;
    private MenuItem menuItem10;
    private MenuItem menuItem11;
    private MenuItem menuItemAbout;
    private MenuItem menuItem13;
    private MenuItem menuItem14;
    private MenuItem menuItem15;
    private SaveFileDialog saveFileDialog1;
    private MenuItem menuItemReload;
    private MenuItem menuItem3;
    private MenuItem menuItem4;
    private MenuItem menuEnUS;
    private MenuItem menuEnCA;
    private MenuItem menuEnGB;

    /// <summary>
    /// Конструктор класса.
    /// </summary>
    public MainForm()
    {
        InitializeComponent();
        // portManager and cmdParams were created by their field initializers before this body
        // runs, so the controller receives live objects that MainForm keeps referencing too.
        xmlController = new XmlController(portManager, cmdParams);
        xmlController.StartBuildTree();
        ResetStatusLine();
        // Centering runs last, so it uses the form's final Width and Height; if the form is larger
        // than the working area, PlaceToCenter clamps the negative offset to zero.
        FormCentering.CenterOnScreen(this);
    }

    /// <summary>
    /// Очищает строку ответа.
    /// </summary>
    private void ResetStatusLine()
    {
        textResponse.Text = string.Empty;
    }

    #region Clean up any resources being used.

    /// <inheritdoc />
    protected override void Dispose(bool disposing)
    {
        // components is null when nothing was added to the container, and on the finalizer path
        // (disposing false) managed objects are left alone.
        if (disposing && components != null)
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }
    #endregion
}

/// <summary>
/// Форма с информацией о программе.
/// </summary>
public sealed partial class AboutForm : System.Windows.Forms.Form
{
    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.Button buttonOK;
    private System.Windows.Forms.Label label1;
    private System.Windows.Forms.Label label2;
    private System.Windows.Forms.TextBox textBox3;
    private System.Windows.Forms.Label label3;
    private System.Windows.Forms.Label labelTelegram;
    private System.Windows.Forms.LinkLabel linkTelegram;

    /// <summary>
    /// Конструктор класса.
    /// </summary>
    public AboutForm()
    {
        InitializeComponent();
    }

    #region Clean up any resources being used.
    /// <inheritdoc />
    protected override void Dispose(bool disposing)
    {
        // Same dispose pattern as MainForm: the container is released only on an explicit Dispose.
        if (disposing && components != null)
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }
    #endregion
}

/// <summary>
/// Вспомогательный класс для интерпретирования кодов.
/// </summary>
sealed class XmlController
{
    private XmlDocument xDoc;

    /// <summary>
    /// Класс с параметрами COM- порта.
    /// </summary>
    private Settings portManager;
    /// <summary>
    /// Класс с параметрами для системы команд.
    /// </summary>
    private AppState cmdParams;

    /// <summary>
    /// Stores references, so flags set later by StartBuildTree are visible through the AppState
    /// that MainForm holds.
    /// </summary>
    internal XmlController(Settings portManager, AppState cmdParams)
    {
        this.cmdParams = cmdParams;
        this.portManager = portManager;
    }

    /// <summary>
    /// Строит дерево команд из файла Commands.xml рядом с программой.
    /// Если файла нет или он испорчен, начинает пустое дерево.
    /// </summary>
    internal void StartBuildTree()
    {
        // Each call starts a new document, so a second call drops any tree built before.
        xDoc = new XmlDocument();
        try
        {
            // The path is built from the application's base directory, not the current directory,
            // so a missing file there takes the fallback below.
            xDoc.Load(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "Commands.xml"));
            cmdParams.IsLoaded = true;
            cmdParams.IsDirty = false;
        }
        catch (System.Exception ex) when (ex is System.IO.IOException || ex is XmlException)
        {
            // The fallback starts from a new document that holds just an empty Commands root.
            xDoc = new XmlDocument();
            xDoc.AppendChild(xDoc.CreateElement("Commands"));
            cmdParams.IsLoaded = false;
            // The flags are the reverse of the success path: IsLoaded false and IsDirty true.
            cmdParams.IsDirty = true;
        }
    }
}

/// <summary>
/// Вспомогательная форма.
/// </summary>
public sealed partial class ValueDialog : System.Windows.Forms.Form
{
    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.Button buttonOk;
    private System.Windows.Forms.Button button1;
    /// <summary>
    /// These two are internal, so other code in the assembly can set the prompt text and read the
    /// chosen number.
    /// </summary>
    internal System.Windows.Forms.Label PromptLabel;
    internal System.Windows.Forms.NumericUpDown ValueInput;

    /// <summary>
    /// Конструктор класса.
    /// </summary>
    public ValueDialog()
    {
        InitializeComponent();
    }

    #region Clean up any resources being used.
    /// <inheritdoc />
    protected override void Dispose(bool disposing)
    {
        // Standard dispose pattern, as in the other two forms.
        if (disposing && components != null)
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }
    #endregion
}
