''' <summary>
''' A modal dialog that creates or edits one advance-payment entry in a caller-supplied
''' md_colAcconti collection. AttivaForm picks the entry, or makes a new one with type "N", then
''' runs DATA_Set, DATA_Load and ShowDialog in that order. Save checks for a duplicate key and, when
''' CHKACC is on, checks the amount limit. It then adds the entry or moves it to its new key and
''' marks the collection changed. An on-screen numeric keypad types into the amount box, and totals
''' refresh as the amount or type changes.
''' </summary>
Public Class fdtlAcconto
    ''' <summary>
    ''' Key of the entry being edited. An empty value means a new entry that is not yet in the
    ''' collection.
    ''' </summary>
    Dim SelKey As String
    Dim Acconti As md_colAcconti
    Dim AccontoCorrente As md_clsAcconto
    Dim ActiveControl As Control
    Dim myCmbTipoUti As New ComboGenericaUtility
    Dim myCmbSocUti As New ComboSocietaUtility
    ''' <summary>
    ''' Stops TotaliUpdate from running while DATA_Load sets the combo indices.
    ''' </summary>
    Dim IsLoading As Boolean
    ''' <summary>
    ''' Fields must be set before DATA_Set, because the combo utilities read AccontoCorrente. The
    ''' call blocks until the dialog closes.
    ''' </summary>
    Public Sub AttivaForm(ByVal oSelKey As String, ByRef oAcconti As md_colAcconti, ByVal Title As String, ByVal bShowSocieta As Boolean, ByVal LocaleSocietaId As Long)
        Me.Text = Title
        SelKey = oSelKey
        Acconti = oAcconti
        CmbSocieta.Visible = bShowSocieta
        LblSocieta.Visible = bShowSocieta
        LblLocaleNome.Text = Title
        If SelKey = "" Then
            AccontoCorrente = New md_clsAcconto
            AccontoCorrente.Tipo = "N"
            AccontoCorrente.IdSocieta = LocaleSocietaId
        Else
            AccontoCorrente = Acconti.Item(SelKey)
        End If
        MyNumKeyB.Visible = False
        ' A positive CHKACC setting changes the label here and also turns on the limit check in
        ' DATA_Save.
        If MAIN_GetSetting("CHKACC") > 0 Then
            LblAcconti.Text = "  SALDO ACCONTI (C)"
        End If
        DATA_Set()
        DATA_Load()
        Cursor.Current = Cursors.Default
        Me.ShowDialog()
    End Sub
    Private Sub DATA_Set()
        ' Each utility gets its combo and its current key or value before Init and before its
        ' items are added.
        myCmbTipoUti.curCombo = CmbTipoAcconto
        myCmbTipoUti.CurKey = AccontoCorrente.Tipo
        myCmbTipoUti.Init()
        myCmbTipoUti.AddItem("Utilizzato", "U")
        myCmbTipoUti.AddItem("Nuovo", "N")

        myCmbSocUti.curCombo = CmbSocieta
        myCmbSocUti.CurValue = AccontoCorrente.IdSocieta
        myCmbSocUti.Init()
        myCmbSocUti.Fill()

    End Sub
    Private Sub DATA_Load()
        ' The amount is assigned after IsLoading is cleared, so its TextChanged event runs
        ' TotaliUpdate once with the loaded amount.
        IsLoading = True
        CmbTipoAcconto.SelectedIndex = myCmbTipoUti.SelectedIndex
        CmbSocieta.SelectedIndex = myCmbSocUti.selectedIndex
        IsLoading = False
        txtImporto.Text = AccontoCorrente.Importo
    End Sub
    Private Function DATA_Save() As Boolean
        ' These saved values let every rejected save put the entry back as it was.
        Dim OldIdSocieta As Long = AccontoCorrente.IdSocieta
        Dim OldTipo As String = AccontoCorrente.Tipo
        Dim OldImporto As Double = AccontoCorrente.Importo
        AccontoCorrente.IdSocieta = myCmbSocUti.Value()
        AccontoCorrente.Tipo = myCmbTipoUti.Value()
        ' GetKey is read after the new company and type are assigned, so a change to either one
        ' gives a new key. A new entry (SelKey "") also reaches the duplicate check.
        If SelKey <> AccontoCorrente.GetKey Then
            If Acconti.KeyExist(AccontoCorrente.GetKey) Then
                Dim ExistingKey As String = AccontoCorrente.GetKey
                AccontoCorrente.IdSocieta = OldIdSocieta
                AccontoCorrente.Tipo = OldTipo
                ' On Yes, the form switches to the existing entry and the dialog stays open. The
                ' combos still match that entry, so the next save finds SelKey equal to GetKey and
                ' updates its amount.
                If MsgBox("Acconto di questo tipo già inserito, vuoi modificare quello esistente", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    AccontoCorrente = Acconti.Item(ExistingKey)
                    SelKey = AccontoCorrente.GetKey
                End If
                Return False
            End If
        End If
        AccontoCorrente.Importo = MAIN_GetNumber(txtImporto.Text)
        If MAIN_GetSetting("CHKACC") > 0 Then
            If AccontoCorrente.Tipo = "U" Then
                ' With CHKACC on, a "U" amount may not exceed the "P" total for the same company.
                ' On failure the entry keeps its previous values, and the text box keeps the typed
                ' value.
                If AccontoCorrente.Importo > Acconti.Totale("P", AccontoCorrente.IdSocieta) Then
                    MsgBox("Non puoi utilizzare un acconto maggiore del saldo precedentemente prelevato", MsgBoxStyle.Critical)
                    AccontoCorrente.Importo = OldImporto
                    AccontoCorrente.IdSocieta = OldIdSocieta
                    AccontoCorrente.Tipo = OldTipo
                    Return False
                End If
            End If
        End If
        ' A new entry gets the next progressive number, which is also added into SommaProgressivo.
        ' Its key is built and recorded in SelKey before it joins the collection.
        If SelKey = "" Then
            AccontoCorrente.Progressivo = MyLocalSettings.getNextProgessivo
            Acconti.SommaProgressivo = Acconti.SommaProgressivo + AccontoCorrente.Progressivo
            AccontoCorrente.CreateKey()
            SelKey = AccontoCorrente.Key
            Acconti.Add(AccontoCorrente)
            MyLocalSettings.Logger.Trace(Me.Text, "Inserimento acconto " & AccontoCorrente.TipoText, "I", AccontoCorrente.Progressivo, Val(AccontoCorrente.Importo), txtImporto.Text)
        Else
            ' When the company or type changed, the entry is removed under its old key and added
            ' again under the new one.
            If SelKey <> AccontoCorrente.GetKey Then
                MyLocalSettings.Logger.WriteLog("Acconto Aggiornata chiave (" & SelKey & "-->" & AccontoCorrente.GetKey & ")")
                Acconti.Remove(SelKey)
                AccontoCorrente.Key = AccontoCorrente.GetKey
                Acconti.Add(AccontoCorrente)
            End If
            MyLocalSettings.Logger.Trace(Me.Text, "Modifica acconto " & AccontoCorrente.TipoText, "M", AccontoCorrente.Progressivo, Val(AccontoCorrente.Importo), txtImporto.Text)
        End If
        ' Every successful save flags the collection as changed.
        Acconti.IsChanged = 1
        Return True
    End Function


    Private Sub cmdSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalva.Click
        ' The dialog closes only when DATA_Save returns True. A rejected save leaves it open for
        ' correction.
        If DATA_Save Then
            Me.Close()
        End If
    End Sub


    Private Sub txtImporto_ButtonClick(ByVal sender As System.Object, ByVal e As Renvaren.Controls.CommonControls.TouchTextBoxButtonEventArgs) Handles txtImporto.ButtonClick
        If MyNumKeyB.Visible Then
            HideKeyBoard()
        Else
            ShowKeyBoard(txtImporto)
        End If


    End Sub

    Private Sub txtImporto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImporto.GotFocus
        If MyLocalSettings.AutoShowNumKeyBoards Then
            ShowKeyBoard(txtImporto)
        End If
        ' A lone "0" is cleared so typing replaces it. LostFocus puts "0" back if the box is left
        ' empty.
        If txtImporto.Text = "0" Then
            txtImporto.Text = ""
        End If
    End Sub
    Private Sub HideKeyBoard()
        MyNumKeyB.Visible = False
        DataPanel.UpdateLayout()
    End Sub
    Private Sub ShowKeyBoard(ByRef CurControl As System.Windows.Forms.Control)
        ' The keypad sits 2 pixels below the control with its right edge aligned to the control's
        ' right edge. For example, Left 10 and Width 200 with a keypad Width of 150 gives a keypad
        ' Left of 60.
        MyNumKeyB.Top = CurControl.Bottom + 2
        MyNumKeyB.Left = CurControl.Left + CurControl.Width - MyNumKeyB.Width
        MyNumKeyB.Visible = True
        ' Keypad key handlers write to this control.
        ActiveControl = CurControl
        DataPanel.UpdateLayout()
        DataPanel.ScrollControlIntoView(MyNumKeyB)
    End Sub
    Private Sub txtImporto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImporto.LostFocus
        HideKeyBoard()
        If txtImporto.Text = "" Then
            txtImporto.Text = 0
        End If
    End Sub

    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        Me.Close()
    End Sub

    Private Sub MyNumKeyB_KeyboardKeyUp(ByVal sender As Object, ByVal e As Renvaren.Controls.Keyboard.KeyPressedEventArgs) Handles MyNumKeyB.KeyboardKeyUp
        ' "C" clears the text, "Ce" deletes the last character and "OK" hides the keypad. No other
        ' key is handled here.
        If e.Key.Text = "C" Then
            ActiveControl.Text = ""
        End If

        If e.Key.Text = "Ce" Then
            ' A single-character text is cleared. A longer text loses its last character, and the
            ' caret is moved to the end through a late-bound SelectionStart.
            If Len(ActiveControl.Text) > 1 Then
                ActiveControl.Text = Microsoft.VisualBasic.Left(ActiveControl.Text, Len(ActiveControl.Text) - 1) 'togle the last caratter
                CallByName(ActiveControl, "SelectionStart", CallType.Let, ActiveControl.Text.Length)
            Else
                ActiveControl.Text = ""
            End If
        End If

        If e.Key.Text = "OK" Then
            HideKeyBoard()
        End If

    End Sub

    Private Sub fdtlAcconto_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' 44 pixels at the bottom are kept for the Save and Cancel buttons, which are pinned 1
            ' pixel above the bottom edge.
            DataPanel.Height = Me.ClientSize.Height - DataPanel.Location.Y - 44
            DataPanel.Width = Me.ClientSize.Width - 2

            cmdSalva.Top = Me.ClientSize.Height - cmdSalva.Height - 1
            cmdAnnulla.Top = Me.ClientSize.Height - cmdAnnulla.Height - 1

            ' Both combos stretch to the panel's right edge, less the vertical scrollbar and a
            ' 2-pixel margin.
            CmbTipoAcconto.Width = DataPanel.Width - 2 - DataPanel.VScrollBarProperties.Width - CmbTipoAcconto.Left
            CmbSocieta.Width = DataPanel.Width - 2 - DataPanel.VScrollBarProperties.Width - CmbSocieta.Left
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TotaliUpdate()
        If IsLoading Then Exit Sub
        Dim a As Double
        Dim u As Double
        Dim iAcconto As Double
        iAcconto = MAIN_GetNumber(Me.txtImporto.Text)
        u = 0
        a = 0
        ' The typed amount is added only for a new entry, because an edited entry is already
        ' counted in the collection totals. Any type other than "U", including "N", counts as
        ' withdrawn. For example, a "P" total of 100 with a new "N" entry of 30 shows 130.00.
        If SelKey = "" Then
            If myCmbTipoUti.Value() = "U" Then
                u = iAcconto
            Else
                a = iAcconto
            End If
        End If
        Me.TotPrelevato.Text = FormatNumber(Me.Acconti.Totale("P") + a, 2)
        Me.TotUtilizzato.Text = FormatNumber(Me.Acconti.Totale("U") + u, 2)
    End Sub

    Private Sub txtImporto_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImporto.TextChanged
        Me.TotaliUpdate()
    End Sub

    Private Sub CmbTipoAcconto_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbTipoAcconto.SelectedIndexChanged
        Me.TotaliUpdate()
    End Sub
End Class
