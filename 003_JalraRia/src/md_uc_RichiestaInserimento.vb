''' <summary>
''' Compenent used to show last activity
''' x parameter
''' </summary>
''' <remarks></remarks>
Public Class md_uc_RichiestaInserimento
    Inherits UserControl


#Region "Private Variables"
    Private ptHPosition As Integer
    Private ptMyFont As Font = Control.DefaultFont
    Private ptMyBackColor As Color

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' ptMyFont starts as the default control font. Font.Size is converted to Integer on read.
    ''' </summary>
    Public Property fontSize As Integer
        Get
            Return ptMyFont.Size
        End Get
        Set(ByVal Value As Integer)
            ' The font is rebuilt with the same name and style. The row height becomes font height
            ' plus 2 pixels, followed by a repaint.
            ptMyFont = New Font(ptMyFont.Name, Value, ptMyFont.Style)
            ptHPosition = ptMyFont.Height + 2
            Me.Refresh()
        End Set
    End Property


#End Region


    ''' <summary>
    ''' Function called to draw background
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub md_uc_RichiestaInserimento_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim g As Drawing.Graphics = e.Graphics
        ' Painting only fills the control with ptMyBackColor.
        g.Clear(ptMyBackColor)

    End Sub

End Class
