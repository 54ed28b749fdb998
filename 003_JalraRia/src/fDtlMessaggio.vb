''' <summary>
''' Shows one message for reading or editing. AttivaForm stores the message, fills the fields
''' through CAMPI_Load and shows the form, and the save button writes the edits back through
''' CAMPI_Save. A message whose Direzione is "OUT" is read-only and shows the action button. Any
''' other direction is editable and savable, and gets the current local sender name and the type
''' "Normale". The focus handlers turn MyInput on only while a writable text box has focus, and
''' every button turns it off.
''' </summary>
Public Class fDtlMessaggio

    Dim CurMessaggio As md_clsMessaggio

    ''' <summary>
    ''' Must be called before anything else, because CurMessaggio is set only here and both
    ''' CAMPI_Load and CAMPI_Save read it.
    ''' </summary>
    Public Sub AttivaForm(ByRef sCurMessaggio As md_clsMessaggio)

        CurMessaggio = sCurMessaggio

        CAMPI_Load()

        Me.Show()
    End Sub

    Private Sub CAMPI_Load()

        txtMittente.ReadOnly = True

        If CurMessaggio.Direzione = "OUT" Then

            cmdSalva.Visible = False
            CmdAzione.Visible = True

            txtMsg.ReadOnly = True
            txtTipo.ReadOnly = True

        Else

            cmdSalva.Visible = True
            CmdAzione.Visible = False

            txtMsg.ReadOnly = False
            txtTipo.ReadOnly = False

            ' The stored sender and type are overwritten before display, so an editable message
            ' always shows the local sender name and "Normale", whatever it held before.
            CurMessaggio.Mittente = ModNoleggio.MyLocalSettings.CurEsattoreNome
            CurMessaggio.Tipo = "Normale"

        End If

        txtData.Text = ModNoleggio.MAIN_FormatData(CurMessaggio.DataOra)
        txtMittente.Text = CurMessaggio.Mittente
        txtTipo.Text = CurMessaggio.Tipo
        txtMsg.Text = CurMessaggio.Messaggio

        txtMsg.Focus()

    End Sub

    Private Function CAMPI_Save() As Boolean

        ' An empty text aborts the save and returns False, so cmdSalva_Click leaves the form open
        ' and nothing is written.
        If txtMsg.Text = "" Then
            MsgBox("Inserire un testo nel messaggio !", MsgBoxStyle.Critical)
            Return False
        End If

        With CurMessaggio

            .Messaggio = txtMsg.Text
            .Mittente = ModNoleggio.MyLocalSettings.CurEsattoreNome
            .Tipo = txtTipo.Text

            .ToSend = 1

        End With

        ' An empty Key marks a new message, which gets the next progressive number and is added to
        ' MyMessage. A message with a key is updated in place and not added again.
        If CurMessaggio.Key = "" Then

            CurMessaggio.Progressivo = ModNoleggio.MyLocalSettings.getNextProgessivo

            ModNoleggio.MyMessage.Add(CurMessaggio)

        End If

        ' Both files are saved for new and existing messages alike.
        ModNoleggio.GenFileManager.SaveFileWork("Salvataggio messaggio")
        ModNoleggio.MyMessage.saveMsgFile()

        Return True

    End Function

    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        MyInput.Enabled = False
        Application.DoEvents()
        Me.Close()
    End Sub

    Private Sub fdtlMessaggio_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Try

            ' With a client height of 300 and a 30-pixel save button, the panel becomes 300-2-30-4
            ' = 264 high, and all three buttons sit 2 pixels below its bottom. Any layout error is
            ' swallowed.
            BasePanel.Width = Me.ClientSize.Width - 2
            BasePanel.Height = Me.ClientSize.Height - 2 - cmdSalva.Height - 4

            cmdSalva.Top = BasePanel.Bottom + 2
            cmdAnnulla.Top = BasePanel.Bottom + 2
            CmdAzione.Top = BasePanel.Bottom + 2

        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalva.Click
        MyInput.Enabled = False
        Application.DoEvents()
        ' The form closes only when CAMPI_Save succeeds.
        If CAMPI_Save() Then Me.Close()
    End Sub

    Private Sub txtTipo_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTipo.GotFocus
        ' The ReadOnly check keeps MyInput off for "OUT" messages, whose fields were made
        ' read-only in CAMPI_Load.
        If txtTipo.ReadOnly = False Then
            MyInput.Enabled = True
        End If
    End Sub

    Private Sub txtTipo_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTipo.LostFocus
        If txtTipo.ReadOnly = False Then
            MyInput.Enabled = False
        End If
    End Sub

    Private Sub txtMsg_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMsg.GotFocus
        If txtMsg.ReadOnly = False Then
            MyInput.Enabled = True
        End If
    End Sub

    Private Sub txtMsg_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMsg.LostFocus
        If txtMsg.ReadOnly = False Then
            MyInput.Enabled = False
        End If
    End Sub

    Private Sub CmdAzione_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAzione.Click
        MyInput.Enabled = False
    End Sub

End Class
