' Dialog for editing one piece of text. The caller sets the labels with AttivaForm and MyCaption,
' seeds the text through MyText and shows the form. After it closes, the caller reads Saved and
' MyText. Saving logs the old and new text; cancelling only closes.
Imports System.Windows.Forms
Imports Renvaren.Controls.AdvancedList
Imports Renvaren.Controls.OutlookControls
Imports Renvaren.Controls.CommonControls

Public Class dtlTesto
    Inherits System.Windows.Forms.Form

    Private ActiveControl As Control
    ''' <summary>
    ''' Last value set through MyText or saved, used as the "before" text in the log entry.
    ''' </summary>
    Private testo As String
    ''' <summary>
    ''' True only after closing through cmdSalva; cancelling or closing the window any other way
    ''' leaves it False.
    ''' </summary>
    Public Saved As Boolean

    Public Sub AttivaForm(ByVal Etichetta As String, ByVal Title As String, ByVal ApparecchioName As String)

        Me.Text = Title
        Me.LblInfo.Text = Etichetta
        LblApparecchio.Text = ApparecchioName
    End Sub

    Public Property MyCaption() As String
        Get
            Return LblDescrizione.Text
        End Get
        Set(ByVal value As String)
            LblDescrizione.Text = value
        End Set
    End Property

    Public Property MyText() As String
        Get
            Return txtDescrizione.Text
        End Get
        Set(ByVal value As String)
            testo = value
            txtDescrizione.Text = value
        End Set
    End Property

    Private Sub DATA_Save()
        ' Must run before testo is overwritten, so the trace receives the previous text and the
        ' edited text.
        MyLocalSettings.Logger.Trace(Me.Text, "Inserimento o modifica testo", "I", 0, testo, txtDescrizione.Text)
        testo = txtDescrizione.Text
    End Sub

    Private Sub cmdSalva_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalva.Click
        Saved = True
        DATA_Save()
        Me.Close()
    End Sub

    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        Saved = False
        Me.Close()
    End Sub

    Private Sub txtDescrizione_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescrizione.GotFocus
        ' MyInput stays enabled only while the text box has focus.
        MyInput.Enabled = True
    End Sub

    Private Sub txtDescrizione_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescrizione.LostFocus
        MyInput.Enabled = False
    End Sub
End Class
