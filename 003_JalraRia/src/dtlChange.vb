' A form that edits one entry of an apparatus's change collection: an amount introduced or
' withdrawn for a given denomination. AttivaForm must be called first, because it binds the
' apparatus and its collection, picks a new or an existing entry, and then runs DATA_Set and
' DATA_Load. Saving, stepping back or forward and computing the refill all pass through DATA_Save,
' which refuses to create a duplicate type and denomination. SelKey is the shared state that tells
' every handler whether the entry on screen is new (empty) or already stored in Change.
Imports Renvaren.Controls.CommonControls
Imports Renvaren.Controls.AdvancedComboBox
Imports Renvaren.Controls.OutlookControls


Public Class dtlChange

    ''' <summary>
    ''' Holds the field the numeric keyboard writes into; ShowKeyBoard sets it and
    ''' MyNumKeyB_KeyboardKeyUp reads it.
    ''' </summary>
    Private ActiveControl As Windows.Forms.Control


    ''' <summary>
    ''' When empty, ChangeCorrente is a new entry that is not yet in Change; otherwise it is the key
    ''' of the stored entry being edited.
    ''' </summary>
    Private SelKey As String
    Private Apparecchio As md_clsApparecchio
    Private Change As md_colChange
    Private ChangeCorrente As md_clsChange
    Private myCmbTipoUti As New ComboGenericaUtility
    Private myCmbTaglioUti As New ComboGenericaUtility

    ''' <summary>
    ''' Set True by a successful DATA_Save or by a delete, and never reset in this form.
    ''' </summary>
    Public Saved As Boolean
    ''' <summary>
    ''' While True, TotaliUpdate returns at once, so the SelectedIndexChanged and TextChanged events
    ''' raised during DATA_Load do not recompute the totals midway.
    ''' </summary>
    Public IsLoading As Boolean

    Public Sub AttivaForm(ByVal oSelKey As String, ByRef oApparecchio As md_clsApparecchio, ByVal Title As String)

        Apparecchio = oApparecchio
        Change = Apparecchio.Change


        SelKey = oSelKey


        MyNumKeyB.Visible = False


        LblApparecchio.Text = Title


        ' A new entry defaults to a withdrawal of notes, and the delete button is hidden because
        ' there is nothing stored to remove.
        If SelKey = "" Then
            ChangeCorrente = New md_clsChange
            ChangeCorrente.Tipo = "R"
            ChangeCorrente.Taglio = "BG"
            CmdCancella.Visible = False
        Else
            ChangeCorrente = Change.Item(SelKey)
            CmdCancella.Visible = True
        End If

        MyNumKeyB.Visible = False

        Call DATA_Set()
        Call DATA_Load()

        MyLocalSettings.Logger.Trace("Scheda Change", "Aperta la scheda di " & Apparecchio.Etichetta, "G", 0, "", "")

    End Sub
    Private Sub DATA_Set()

        ' The second argument of each AddItem is the key stored in the entry's Tipo or Taglio, so
        ' these keys must match the values used elsewhere, such as "I" and "R" in TotaliUpdate.
        myCmbTipoUti.curCombo = CmbTipoOperazione
        myCmbTipoUti.Init()
        myCmbTipoUti.AddItem("Introdotto", "I")
        myCmbTipoUti.AddItem("Ritirato", "R")

        myCmbTaglioUti.curCombo = CmbTaglio
        myCmbTaglioUti.Init()
        myCmbTaglioUti.AddItem("Banconote", "BG")
        myCmbTaglioUti.AddItem("100 Euro", "B100")
        myCmbTaglioUti.AddItem("50 Euro", "B50")
        myCmbTaglioUti.AddItem("20 Euro", "B20")
        myCmbTaglioUti.AddItem("10 Euro", "B10")
        myCmbTaglioUti.AddItem("5 Euro", "B5")
        myCmbTaglioUti.AddItem("Monete", "MG")
        myCmbTaglioUti.AddItem("2 Euro", "M2")
        myCmbTaglioUti.AddItem("1 Euro", "M1")
        myCmbTaglioUti.AddItem("50 cent", "M50")


    End Sub
    Private Sub DATA_Load()

        IsLoading = True

        ' The utility resolves the stored key to a position, which is then copied to the visible
        ' combo.
        myCmbTipoUti.CurKey = ChangeCorrente.Tipo
        myCmbTaglioUti.CurKey = ChangeCorrente.Taglio

        CmbTipoOperazione.SelectedIndex = myCmbTipoUti.SelectedIndex
        CmbTaglio.SelectedIndex = myCmbTaglioUti.SelectedIndex

        txtImporto.Text = ChangeCorrente.Importo
        ' For example, the second of five entries shows "2 di 5".
        lblQuanti.Text = CStr(ChangeCorrente.Index) & " di " & Change.Count()

        IsLoading = False

        ' Called after IsLoading is cleared so the totals are computed once, from the fully loaded
        ' entry.
        Call TotaliUpdate()


    End Sub
    Private Function DATA_Save()

        Dim VecchioTipo As String = ChangeCorrente.Tipo
        Dim VecchioTaglio As String = ChangeCorrente.Taglio
        ChangeCorrente.Tipo = myCmbTipoUti.Value
        ChangeCorrente.Taglio = myCmbTaglioUti.Value
        ' A change of type or denomination that collides with an existing entry is never saved
        ' here: the entry gets its own type and denomination back and either answer returns False.
        ' Yes loads the existing entry and SelKey then names that entry, so the next save edits it
        ' instead of adding a duplicate.
        If SelKey <> ChangeCorrente.GetKey() Then
            If Change.KeyExist(ChangeCorrente.GetKey) Then
                Dim ChiaveEsistente As String = ChangeCorrente.GetKey
                ChangeCorrente.Tipo = VecchioTipo
                ChangeCorrente.Taglio = VecchioTaglio
                If MsgBox("Operazione di questo tipo già inserita, vuoi modificare quella esistente?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ChangeCorrente = Change.Item(ChiaveEsistente)
                    txtImporto.Text = ChangeCorrente.Importo
                    SelKey = ChangeCorrente.GetKey
                End If
                Return False
            End If
        End If

        ' The old amount is kept only for the log line written when an existing entry is modified.
        Dim ImportoPrecedente As Double = ChangeCorrente.Importo
        ChangeCorrente.Importo = MAIN_GetNumber(txtImporto.Text)

        ' A new entry receives its key and is added; SelKey then names it, so a second save edits
        ' it instead of adding it again.
        If SelKey = "" Then
            ChangeCorrente.CreateKey()
            SelKey = ChangeCorrente.Key
            Change.Add(ChangeCorrente)

            MyLocalSettings.Logger.Trace(Apparecchio.Etichetta & " " & ChangeCorrente.TipoText, "Inserimento variazione change",
                                           "I", 0, ChangeCorrente.Importo, "-")

        Else
            MyLocalSettings.Logger.Trace(Apparecchio.Etichetta & " " & ChangeCorrente.TipoText, "Modifica variazione change",
                                            "M", 0, ImportoPrecedente, txtImporto.Text)
        End If

        Me.Saved = True

        Return True

    End Function


    Private Sub HideKeyBoard()

        MyNumKeyB.Visible = False

    End Sub
    Private Sub ShowKeyBoard(ByRef CurControl As Windows.Forms.Control)

        ' The keyboard sits 2 pixels below the control with its right edge aligned to the
        ' control's; a control at Left 10, Width 200 and a keyboard 150 wide give Left 60.
        MyNumKeyB.Top = CurControl.Bottom + 2
        MyNumKeyB.Left = CurControl.Left + CurControl.Width - MyNumKeyB.Width
        MyNumKeyB.Visible = True
        ActiveControl = CurControl


    End Sub

    Private Sub txtImporto_ButtonClick(ByVal sender As System.Object, ByVal e As Renvaren.Controls.CommonControls.TouchTextBoxButtonEventArgs) Handles txtImporto.ButtonClick
        If MyNumKeyB.Visible = True Then
            Call HideKeyBoard()
        Else
            Call ShowKeyBoard(txtImporto)
        End If
    End Sub

    Private Sub txtImporto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImporto.GotFocus
        If MyLocalSettings.AutoShowNumKeyBoards Then
            Call ShowKeyBoard(txtImporto)
        End If
        ' Clearing a lone "0" lets typing start fresh instead of appending to the zero.
        If txtImporto.Text = "0" Then txtImporto.Text = ""
    End Sub
    Private Sub MyNumKeyB_KeyboardKeyUp(ByVal sender As Object, ByVal e As Renvaren.Controls.Keyboard.KeyPressedEventArgs) Handles MyNumKeyB.KeyboardKeyUp
        If e.Key.Text = "C" Then
            'cancella tutto
            ActiveControl.Text = ""

        End If

        If e.Key.Text = "CE" Then
            'cancella carattere
            If Len(ActiveControl.Text) > 0 Then
                ActiveControl.Text = Microsoft.VisualBasic.Left(ActiveControl.Text, Len(ActiveControl.Text) - 1)
                ' ActiveControl is typed as Control, which lacks SelectionStart, so the caret is
                ' moved to the end through late binding.
                CallByName(ActiveControl, "SelectionStart", CallType.Let, ActiveControl.Text.Length)
            End If


        End If

        If e.Key.Text = "OK" Then
            Call HideKeyBoard()
        End If
    End Sub
    ''' <summary>
    ''' Shown after a save in continue mode: SelKey is cleared, the saved label stays until tmrSave
    ''' ticks, and ChkContinua is unticked, so it must be ticked again for each further entry.
    ''' </summary>
    Private Sub UpdateMsgSaved()

        CmdCancella.Visible = False
        MyNumKeyB.Visible = False
        SelKey = ""

        LblSaved.Visible = True
        tmrSave.Enabled = True

        ChkContinua.Checked = False

    End Sub
    Private Sub cmdSalva_Click(sender As System.Object, e As System.EventArgs) Handles cmdSalva.Click


        If DATA_Save() Then
            ' In continue mode the form stays open on a fresh default entry instead of closing.
            If ChkContinua.Checked Then


                'creo una nuova variazione change vuota
                ChangeCorrente = New md_clsChange
                ChangeCorrente.Tipo = "R"
                ChangeCorrente.Taglio = "BG"
                SelKey = ""

                'agg. msg di andato a buon fine
                Call UpdateMsgSaved()

                'emette un beep (perchè il salva non sempre è visibile)
                Beep()

                'ricarica tutti i dati
                Call DATA_Load()

            Else
                Me.Close()
            End If
        End If

    End Sub

    Private Sub cmdAnnulla_Click(sender As System.Object, e As System.EventArgs) Handles cmdAnnulla.Click
        Me.Close()

    End Sub

    Private Sub txtImporto_LostFocus(sender As Object, e As System.EventArgs) Handles txtImporto.LostFocus
        Call HideKeyBoard()
        ' An empty field is put back to "0" when it loses focus, so the amount box never stays
        ' blank.
        If txtImporto.Text = "" Then txtImporto.Text = "0"
    End Sub

    Private Sub CmdCancella_Click(sender As System.Object, e As System.EventArgs) Handles CmdCancella.Click

        ' Only a stored entry can be removed; a new, unsaved one has no key.
        If SelKey <> "" Then
            Change.Remove(SelKey)
            Saved = True
            Close()
        End If

    End Sub

    Private Sub txtImporto_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImporto.TextChanged
        Call TotaliUpdate()
    End Sub

    Private Sub TotaliUpdate()


        If IsLoading Then Return


        Dim ValIntrodotto As Double = 0, TotRitirato As Double = 0


        ' An entry with a key is already in Change, so only a new entry's typed amount is added to
        ' the collection totals; with Totale("I") of 100 and a new "I" entry of 20, TotIntrodotto
        ' shows 120.00.
        If SelKey = "" Then
            If myCmbTipoUti.Value = "I" Then
                ValIntrodotto = MAIN_GetNumber(txtImporto.Text)
            Else
                TotRitirato = MAIN_GetNumber(txtImporto.Text)
            End If

        End If

        TotIntrodotto.Text = FormatNumber(Change.Totale("I") + ValIntrodotto, 2)
        TotPrelevato.Text = FormatNumber(Change.Totale("R") + TotRitirato, 2)
    End Sub

    Private Sub CmbTipoOperazione_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CmbTipoOperazione.SelectedIndexChanged
        Call TotaliUpdate()
    End Sub


    Private Sub tmrSave_Tick(sender As System.Object, e As System.EventArgs) Handles tmrSave.Tick
        ' The saved label is shown for a single timer interval.
        Me.LblSaved.Visible = False
        Me.tmrSave.Enabled = False
    End Sub

    Private Sub btnB_Click(sender As System.Object, e As System.EventArgs) Handles btnB.Click

        Dim NextIndex As Integer

        ' Index counts from 1 up to Change.Count, so the first entry has no predecessor.
        If ChangeCorrente.Index <= 1 Then Exit Sub

        NextIndex = ChangeCorrente.Index - 1

        ' If DATA_Save refuses a duplicate, the form stays on the current entry.
        If DATA_Save() Then

            ChangeCorrente = Change(NextIndex)
            SelKey = ChangeCorrente.Key

            'emette un beep (perchè il salva non sempre è visibile)
            Beep()
            Call DATA_Load()

        End If

    End Sub

    Private Sub btnF_Click(sender As System.Object, e As System.EventArgs) Handles btnF.Click

        Dim NextIndex As Integer

        ' The last entry has no successor, so the form stays where it is.
        If ChangeCorrente.Index >= Change.Count() Then Exit Sub


        NextIndex = ChangeCorrente.Index + 1

        If DATA_Save() Then

            ChangeCorrente = Change(NextIndex)
            SelKey = ChangeCorrente.Key

            'emette un beep (perchè il salva non sempre è visibile)
            Beep()
            Call DATA_Load()

        End If

    End Sub

    Private Sub btnRicava_Click(sender As System.Object, e As System.EventArgs) Handles btnRicava.Click

        Dim TotIntrodotto As Double = 0, TotRitirato As Double = 0

        ' DATA_Save gives a new entry its key first, so TotaliUpdate no longer adds the typed
        ' amount on top and the amount is not counted twice.
        If DATA_Save() Then
            Call TotaliUpdate()
            TotIntrodotto = MAIN_GetNumber(Me.TotIntrodotto.Text)
            TotRitirato = MAIN_GetNumber(Me.TotPrelevato.Text)


            ' The refill is introduced minus withdrawn, read back from the labels; 300 introduced
            ' and 120 withdrawn give 180.
            Apparecchio.RefillSocieta = TotIntrodotto - TotRitirato
            Apparecchio.SetOn()

            MsgBox("Variazione Change calcolata: " & Apparecchio.RefillSocieta)

        End If

    End Sub
End Class
