''' <summary>
''' A modal dialog that edits one discount record held in a keyed collection, either a new record or
''' one looked up by key. AttivaForm stores the collection and key and picks the current record,
''' then DATA_Set configures the four combo helpers and DATA_Load copies their selections and the
''' amount into the controls before ShowDialog blocks. On save, DATA_Save writes the control values
''' back, checks the resulting key against the collection, and adds or re-keys the record; the form
''' closes only when it returns True. An on-screen numeric keypad is shared through the
''' ActiveControl field, which ShowKeyBoard sets and the keypad handler uses.
''' </summary>
Public Class fdtlSconto
    Private SelKey As String
    Private Sconti As md_colSconti
    Private ScontoCorrente As md_clsSconto
    Private ActiveControl As System.Windows.Forms.Control
    Private myCmbTipoUti As New ComboGenericaUtility
    Private myCmbCausaleUti As New ComboParametriUtility
    Private myCmbSocUti As New ComboSocietaUtility
    Private myCmbConcUti As New ComboConcessionariUtility
    Private ShowSocieta As Boolean
    Public Sub AttivaForm(ByVal oSelKey As String, ByRef oSconti As md_colSconti, ByVal Title As String, ByVal bShowSocieta As Boolean, ByVal LocaleIdSocieta As Int64)
        Me.Text = Title
        SelKey = oSelKey
        Sconti = oSconti

        CmbSocieta.Visible = bShowSocieta
        LblSocieta.Visible = bShowSocieta
        ShowSocieta = bShowSocieta

        LblLocaleNome.Text = Title

        ' When no key is passed, a fresh record is started with type "N" and the caller's company
        ' id; otherwise the existing record is fetched from the collection by its key.
        If SelKey = "" Then
            ScontoCorrente = New md_clsSconto
            ScontoCorrente.Tipo = "N"
            ScontoCorrente.IdSocieta = LocaleIdSocieta
        Else
            ScontoCorrente = Sconti(SelKey)
        End If
        Me.MyNumKeyB.Visible = False
        ' DATA_Set must run first, because DATA_Load reads the selected indexes of the helpers
        ' that DATA_Set configures.
        DATA_Set()
        DATA_Load()
        Windows.Forms.Cursor.Current = Cursors.Default
        Me.ShowDialog()
    End Sub
    Private Sub DATA_Set()
        myCmbTipoUti.curCombo = CmbTipoSconto
        myCmbTipoUti.CurKey = ScontoCorrente.Tipo
        myCmbTipoUti.Init()
        ' The type list depends on whether the company combo is shown: "C6", "C7" and "BN" when it
        ' is, only "BA" when it is not.
        If ShowSocieta Then
            myCmbTipoUti.AddItem("Comma 6", "C6")
            myCmbTipoUti.AddItem("Altri giochi", "C7")
            myCmbTipoUti.AddItem("Bonus generico", "BN")
        Else
            myCmbTipoUti.AddItem("Bonus Apparecchio", "BA")
        End If

        myCmbCausaleUti.curCombo = CmbCausale
        myCmbCausaleUti.TipoCausale = "SCO"
        myCmbCausaleUti.CurValue = ScontoCorrente.IdCausale
        myCmbCausaleUti.Init()
        myCmbCausaleUti.Fill("(Indicare)")

        myCmbSocUti.curCombo = CmbSocieta
        myCmbSocUti.CurValue = ScontoCorrente.IdSocieta
        myCmbSocUti.Init()
        myCmbSocUti.Fill()

        myCmbConcUti.curCombo = CmbConcessionario
        myCmbConcUti.CurValue = ScontoCorrente.IdConcessionario
        myCmbConcUti.Init()
        myCmbConcUti.Fill()
    End Sub
    Private Sub DATA_Load()
        CmbTipoSconto.SelectedIndex = myCmbTipoUti.SelectedIndex
        CmbSocieta.SelectedIndex = myCmbSocUti.selectedIndex
        CmbConcessionario.SelectedIndex = myCmbConcUti.selectedIndex
        CmbCausale.SelectedIndex = myCmbCausaleUti.selectedIndex
        txtImporto.Text = ScontoCorrente.Importo
    End Sub
    ''' <summary>
    ''' Originale refers to the same object as ScontoCorrente, so the old field values are saved
    ''' first, letting a rejected save put them back.
    ''' </summary>
    Private Function DATA_Save() As Boolean
        Dim Originale As md_clsSconto = ScontoCorrente
        Dim OldIdSocieta As Long = ScontoCorrente.IdSocieta
        Dim OldIdConcessionario As Long = ScontoCorrente.IdConcessionario
        Dim OldTipo As String = ScontoCorrente.Tipo
        Dim OldIdCausale As Long = ScontoCorrente.IdCausale
        Dim OldImporto As Double = ScontoCorrente.Importo
        ScontoCorrente.IdSocieta = myCmbSocUti.Value
        ScontoCorrente.IdConcessionario = myCmbConcUti.Value
        ScontoCorrente.Tipo = myCmbTipoUti.Value
        ScontoCorrente.IdCausale = myCmbCausaleUti.Value
        ScontoCorrente.Importo = MAIN_GetNumber(txtImporto.Text)

        'Se cambiato
        If SelKey <> ScontoCorrente.GetKey Then
            'Se esiste
            If Sconti.KeyExist(ScontoCorrente.GetKey) Then
                If MsgBox("Sconto di questo tipo già inserito, vuoi modificare quello esistente", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ScontoCorrente = Sconti(ScontoCorrente.GetKey)
                    txtImporto.Text = ScontoCorrente.Importo
                    SelKey = ScontoCorrente.GetKey
                End If
                Originale.IdSocieta = OldIdSocieta
                Originale.IdConcessionario = OldIdConcessionario
                Originale.Tipo = OldTipo
                Originale.IdCausale = OldIdCausale
                Originale.Importo = OldImporto
                Return False
            End If
        End If

        ' A new record always gets a progressive number and a key before it is added. A duplicate
        ' key was already rejected above.
        If SelKey = "" Then
            ScontoCorrente.Progressivo = MyLocalSettings.getNextProgessivo
            ScontoCorrente.CreateKey()
            SelKey = ScontoCorrente.Key
            Sconti.Add(ScontoCorrente)
            MyLocalSettings.Logger.Trace(Me.Text, "Inserimento sconto " & ScontoCorrente.TipoText, "I", ScontoCorrente.Progressivo, ScontoCorrente.Importo, txtImporto.Text)
        Else
            ' An existing record whose key changed is removed under the old key and added again
            ' under the new one. If the key did not change, nothing is re-added.
            If SelKey <> ScontoCorrente.GetKey Then
                MyLocalSettings.Logger.WriteLog("Sconti Aggiornata chiave (" & SelKey & "-->" & ScontoCorrente.GetKey & ")")
                Sconti.Remove(SelKey)
                ScontoCorrente.Key = ScontoCorrente.GetKey
                Sconti.Add(ScontoCorrente)
                MyLocalSettings.Logger.Trace(Me.Text, "Modifica sconto " & ScontoCorrente.TipoText, "I", ScontoCorrente.Progressivo, ScontoCorrente.Importo, txtImporto.Text)
            End If
        End If
        ' The collection is marked as changed on every successful save, even when no field
        ' differs.
        Sconti.IsChanged = 1
        Return True
    End Function

    Private Sub cmdSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalva.Click
        If DATA_Save() Then Me.Close()
    End Sub
    Private Sub txtImporto_ButtonClick(ByVal sender As Object, ByVal e As Renvaren.Controls.CommonControls.TouchTextBoxButtonEventArgs) Handles txtImporto.ButtonClick
        ' The text box button toggles the keypad.
        If Me.MyNumKeyB.Visible Then
            HideKeyBoard()
        Else
            ShowKeyBoard(Me.txtImporto)
        End If
    End Sub
    Private Sub txtImporto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImporto.GotFocus
        If MyLocalSettings.AutoShowNumKeyBoards Then
            ShowKeyBoard(Me.txtImporto)
        End If
        ' A lone "0" is cleared so that typing replaces it. LostFocus puts "0" back if the field
        ' is left empty.
        If txtImporto.Text = "0" Then txtImporto.Text = ""
    End Sub
    Private Sub HideKeyBoard()
        MyNumKeyB.Visible = False
        DataPanel.UpdateLayout()
    End Sub
    Private Sub ShowKeyBoard(ByRef CurControl As Windows.Forms.Control)
        ' The keypad sits 2 pixels below the control, with its right edge aligned to the control's
        ' right edge. For example, Left 10, Width 200 and a keypad 150 wide give a keypad Left of
        ' 60.
        MyNumKeyB.Top = CurControl.Bottom + 2
        MyNumKeyB.Left = CurControl.Left + CurControl.Width - MyNumKeyB.Width
        MyNumKeyB.Visible = True
        ActiveControl = CurControl
        DataPanel.UpdateLayout()
        DataPanel.ScrollControlIntoView(MyNumKeyB)
    End Sub

    Private Sub txtImporto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImporto.LostFocus
        HideKeyBoard()
        If txtImporto.Text = "" Then txtImporto.Text = "0"
    End Sub
    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        Me.Close()
    End Sub
    Private Sub MyNumKeyB_KeyboardKeyUp(ByVal sender As Object, ByVal e As Renvaren.Controls.Keyboard.KeyPressedEventArgs) Handles MyNumKeyB.KeyboardKeyUp
        ' Keys act on ActiveControl, which is set only by ShowKeyBoard. "C" clears the field, "CE"
        ' drops the last character, "+/-" negates the parsed number, and "OK" hides the keypad.
        If e.Key.Text = "C" Then ActiveControl.Text = ""

        If e.Key.Text = "CE" Then

            ' When only one character remains, "CE" leaves the field empty.
            If Len(ActiveControl.Text) > 1 Then
                ActiveControl.Text = Mid(ActiveControl.Text, 1, Len(ActiveControl.Text) - 1)
            Else
                ActiveControl.Text = ""
            End If
        End If
        If e.Key.Text = "+/-" Then ActiveControl.Text = MAIN_GetNumber(ActiveControl.Text) * -1
        If e.Key.Text = "OK" Then HideKeyBoard()
    End Sub

    Private Sub fdtlSconto_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' The panel fills the client area but leaves 40 pixels at the bottom for the buttons,
            ' which sit 1 pixel above the bottom edge. The combos stretch to the panel's right
            ' edge, less the vertical scroll bar. Any exception during layout is caught and
            ' ignored.
            DataPanel.Height = Me.ClientSize.Height - DataPanel.Location.Y - 40
            DataPanel.Width = Me.ClientSize.Width - 2

            cmdSalva.Top = Me.ClientSize.Height - cmdSalva.Height - 1
            cmdAnnulla.Top = Me.ClientSize.Height - cmdAnnulla.Height - 1

            CmbTipoSconto.Width = DataPanel.Width - 2 - DataPanel.VScrollBarProperties.Width - CmbTipoSconto.Left
            CmbSocieta.Width = DataPanel.Width - 2 - DataPanel.VScrollBarProperties.Width - CmbSocieta.Left
        Catch ex As Exception
        End Try
    End Sub
End Class
