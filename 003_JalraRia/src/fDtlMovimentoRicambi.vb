''' <summary>
''' Edits a single spare-part movement record. AttivaForm fills the locale combo, copies the record
''' into the fields and shows the form. On Save the fields are checked and written back into
''' CurMovimento, which is then flagged for sending. It is added to MyJobRicambiMove when its Key is
''' empty, and the work file is saved. CurControl records which text box last got focus, so Enter
''' can step the focus through origin, destination, part and quantity.
''' </summary>
Public Class fDtlMovimentoRicambi
    Dim CurMovimento As md_clsRicambioMovimento
    Dim MyCmLocali As New ComboLocaliUtility
    ''' <summary>
    ''' Holds the name of the last focused field. An empty string means the quantity box or no
    ''' field, so the next Enter goes to Provenienza.
    ''' </summary>
    Dim CurControl As String

    ''' <summary>
    ''' Binds cmbLocale to the helper and fills it with locale ID 0 before loading the fields and
    ''' showing the form.
    ''' </summary>
    Sub AttivaForm(ByRef sCurMovimento As md_clsRicambioMovimento)
        CurMovimento = sCurMovimento
        MyCmLocali.curCombo = cmbLocale
        MyCmLocali.CurLocaleID = 0
        MyCmLocali.Fill()
        CAMPI_Load()
        Me.Show()
    End Sub

    Private Sub CAMPI_Load()
        ' Clearing CurControl makes the first Enter jump to Provenienza.
        CurControl = ""
        txtData.Text = MAIN_FormatData(CurMovimento.DataOra)
        txtProvenienza.Text = CurMovimento.CodiceProvenienza
        txtDestinazione.Text = CurMovimento.CodiceDestinazione
        txtRicambio.Text = CurMovimento.CodiceRicambio
        TxtQta.Text = CurMovimento.Quantita

        ' Any type other than exactly "Carico", including an empty one, is shown as Scarico.
        If CurMovimento.TipoMovimento = "Carico" Then
            OptCarico.Checked = True
        Else
            OptScarico.Checked = True
        End If

    End Sub


    Private Function CAMPI_Save() As Boolean
        ' Val reads only the leading number, so "abc" gives 0 and is rejected, while "12abc" gives
        ' 12 and is accepted.
        If Val(TxtQta.Text) < 1 Or Val(TxtQta.Text) > 5000 Then
            MsgBox("Quantita non valida!", MsgBoxStyle.Critical)
            Return False
        End If
        If txtRicambio.Text = "" Then
            MsgBox("Codice Ricambio non valido!", MsgBoxStyle.Critical)
            Return False
        End If
        ' At least one of origin and destination must be filled; either may be empty.
        If txtProvenienza.Text = "" And txtDestinazione.Text = "" Then
            MsgBox("Inserire un codice destinazione e/o provenienza!", MsgBoxStyle.Critical)
            Return False
        End If
        ' The record is changed only after every check has passed. DataOra is never written back.
        With CurMovimento
            .CodiceDestinazione = txtDestinazione.Text
            .CodiceProvenienza = txtProvenienza.Text
            .CodiceRicambio = txtRicambio.Text
            .Quantita = Val(TxtQta.Text)
            If OptCarico.Checked = True Then
                .TipoMovimento = "Carico"
            Else
                .TipoMovimento = "Scarico"
            End If
            .ToSend = 1
        End With
        ' Only a record with an empty Key is appended to the job list.
        If CurMovimento.Key = "" Then
            MyJobRicambiMove.Add(CurMovimento)
        End If
        ' The work file is saved for both new and existing records.
        GenFileManager.SaveFileWork("Salvataggio Movimento ricambio")
        Return True
    End Function

    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        Me.Close()
    End Sub

    Private Sub fDtlMovimentoRicambi_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            Select Case CurControl
                Case "Provenienza"
                    txtDestinazione.Focus()
                Case "Destinazione"
                    txtRicambio.Focus()
                Case "Ricambio"
                    TxtQta.Focus()
                Case ""
                    txtProvenienza.Focus()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The panel fills the client area except for a bottom strip that holds the button row. For
    ''' example, client height 300 with 30-pixel buttons gives a panel of 264.
    ''' </summary>
    Private Sub fdtlQrCode_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            BasePanel.Width = Me.ClientSize.Width - 2
            BasePanel.Height = Me.ClientSize.Height - 2 - cmdSalva.Height - 4

            cmdSalva.Top = BasePanel.Bottom + 2
            cmdAnnulla.Top = BasePanel.Bottom + 2
            cmdAggiungi.Top = BasePanel.Bottom + 2
            CmdSottrai.Top = BasePanel.Bottom + 2

        Catch ex As Exception


        End Try
    End Sub

    Private Sub cmdSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalva.Click
        If CAMPI_Save() = True Then Me.Close()
    End Sub

    Private Sub cmdAggiungi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAggiungi.Click
        ' Steps up only below 5000, so 4999 becomes 5000 and 5000 stays. Non-numeric text reads as
        ' 0 and becomes 1.
        If Val(TxtQta.Text) < 5000 Then TxtQta.Text = Val(TxtQta.Text) + 1
    End Sub

    Private Sub CmdSottrai_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSottrai.Click
        ' Steps down only above 1, so a quantity never goes below 1 through this button.
        If Val(TxtQta.Text) > 1 Then TxtQta.Text = Val(TxtQta.Text) - 1
    End Sub

    Private Sub txtProvenienza_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProvenienza.GotFocus
        CurControl = "Provenienza"
    End Sub

    Private Sub txtDestinazione_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDestinazione.GotFocus
        CurControl = "Destinazione"
    End Sub

    Private Sub txtRicambio_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRicambio.GotFocus
        CurControl = "Ricambio"
    End Sub

    Private Sub TxtQta_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtQta.GotFocus
        CurControl = ""
    End Sub

    Private Sub btnUsaP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUsaP.Click
        ' Puts the LocaleBarCode value from the locale helper into the origin field.
        txtProvenienza.Text = MyCmLocali.LocaleBarCode()
    End Sub

    Private Sub btnUsaD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUsaD.Click
        txtDestinazione.Text = MyCmLocali.LocaleBarCode()
    End Sub

End Class
