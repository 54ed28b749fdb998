''' <summary>
''' A setup form that shows the current local settings and the counts of pending records, and lets
''' the user edit ports, printer, QR reader, flags and the list minimum. AttivaForm fills the
''' controls and shows the form. Salva checks the port numbers, writes every edited value into
''' MyLocalSettings, saves them with saveFileIni and closes. Annulla closes without saving.
''' </summary>
Public Class fSetup
  ''' <summary>
  ''' Aggiorno con i valori correnti
  ''' </summary>
  Public Sub AttivaForm()
    Me.LblVersione.Text = My.Resources.Versione
    Me.LblProgressivo.Text = MyLocalSettings.Counter
    Me.LblScontrino.Text = MyLocalSettings.Scontrino
    Me.txtPortaPrn.Text = MyLocalSettings.PortaPrn
    Me.txtPortaScan.Text = MyLocalSettings.PortaScan
    Me.txtPortaContadividi.Text = MyLocalSettings.PortaContadividi
    Me.txtPortaLetture.Text = MyLocalSettings.PortaLetture
    Me.txtMinLista.Text = MyLocalSettings.NumMinimoLista
    Me.CmbStampante.Text = MyLocalSettings.Stampante
    Me.CmbLettore.Text = MyLocalSettings.LettoreQR
    Me.LblSeriale.Text = MyLocalSettings.Seriale
    Me.LblLastSincro.Text = MAIN_FormatData(MyLocalSettings.LastSincro)

    ' Any nonzero stored value times -1 becomes True and 0 stays False, so a stored 1 checks the
    ' box.
    Me.optTastiera.Checked = MyLocalSettings.AutoShowNumKeyBoards * -1
    Me.optDebug.Checked = MyLocalSettings.LogAttivo * -1
    Me.optUsaSortGiro.Checked = MyLocalSettings.UseSortByGiro * -1

    LblDati_Locali.Text = MyLocaliLst.Count
    LblDati_Incassi.Text = MyJobLocali.Count
    LblDati_Guasti.Text = MyJobGuasti.Count
    LblDati_Attivita.Text = MyJobAttivita.Count
    LblDati_Spostamenti.Text = MyJobMove.Count
    LblDati_ToDo.Text = MyJobTodo.Count
    ' Versamenti, fondo cassa and spese are all counted from the same movements list, split by
    ' type code "V", "P" and "S".
    LblDati_Versamenti.Text = MyJobMovimenti.CountTipo("V")
    LblDati_FondoCassa.Text = MyJobMovimenti.CountTipo("P")
    LblDati_Spese.Text = MyJobMovimenti.CountTipo("S")
    LblDati_Messaggi.Text = MyMessage.Count
    LblDati_Ricambi.Text = MyJobRicambiMove.Count

    Me.Show()
  End Sub

  Private Sub MnuAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAnnulla.Click
    Me.Close()
  End Sub

  Private Sub MnuSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSalva.Click

    ' Val returns 0 for non-numeric text, so "abc" passes this check and is saved as port 0. A
    ' value above 100 is warned about and reset to "2", and saving still goes on.
    If Val(txtPortaPrn.Text) > 100 Then
      MsgBox("Il numero di porta seriale della stampante è troppo alto!", MsgBoxStyle.Critical)
      txtPortaPrn.Text = "2"
    End If

    If Val(txtPortaScan.Text) > 100 Then
      MsgBox("Il numero di porta seriale dello scanner QRCODE è troppo alto!", MsgBoxStyle.Critical)
      txtPortaScan.Text = "2"
    End If

    If Val(txtPortaLetture.Text) > 100 Then
      MsgBox("Il numero di porta seriale per le letture AWP è troppo alto!", MsgBoxStyle.Critical)
      txtPortaLetture.Text = "2"
    End If

    If Val(txtPortaContadividi.Text) > 100 Then
      MsgBox("Il numero di porta seriale per le il cotadividi CREOM è troppo alto!", MsgBoxStyle.Critical)
      txtPortaContadividi.Text = "2"
    End If


    MyLocalSettings.PortaPrn = Val(txtPortaPrn.Text)
    MyLocalSettings.PortaScan = Val(txtPortaScan.Text)
    MyLocalSettings.PortaLetture = Val(txtPortaLetture.Text)
    MyLocalSettings.PortaContadividi = Val(Me.txtPortaContadividi.Text)
    MyLocalSettings.Stampante = Me.CmbStampante.Text
    MyLocalSettings.LettoreQR = Me.CmbLettore.Text
    ' VB treats True as -1 in arithmetic, so a checked box is stored as 1 and an unchecked box as
    ' 0.
    MyLocalSettings.AutoShowNumKeyBoards = Me.optTastiera.Checked * -1
    MyLocalSettings.LogAttivo = Me.optDebug.Checked * -1
    MyLocalSettings.UseSortByGiro = Me.optUsaSortGiro.Checked * -1
    MyLocalSettings.NumMinimoLista = Val(Me.txtMinLista.Text)
    ' Called only after every field has been assigned, so the saved settings include all the
    ' edits.
    MyLocalSettings.saveFileIni()

    Me.Close()
  End Sub
 
  Private Sub fSetup_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
    Try
      ' Fills the client area from the control's position, leaving a 2-pixel margin. For example,
      ' a client height of 400 and Y of 30 give a height of 368. Any error is ignored.
      OptSetup.Height = Me.ClientSize.Height - OptSetup.Location.Y - 2
      OptSetup.Width = Me.ClientSize.Width - OptSetup.Location.X - 2
    Catch ex As Exception
    End Try
  End Sub
End Class
