' Provides a modal dialog for creating or editing one md_clsSospeso entry in a keyed md_colSospesi
' collection. AttivaForm picks the entry to work on, then fills the combo helpers in DATA_Set,
' copies their selections into the controls in DATA_Load, and shows the form. The save button runs
' DATA_Save, which writes the combo values into the entry, validates them, and then inserts the
' entry or re-keys it in the collection. Whenever a save is rejected, RipristinaCampi puts back
' the overwritten fields. An on-screen numeric keyboard edits txtImporto through the ActiveControl
' field, and focus and button events show and hide it.
Imports Renvaren
Imports Renvaren.Controls
Imports Renvaren.Controls.Keyboard
Imports Renvaren.Controls.AdvancedList
Imports Renvaren.Controls.CommonControls
Imports Renvaren.Controls.AdvancedComboBox
Imports Renvaren.Controls.OutlookControls

Public Class fdtlSospeso
    Public SospesoCorrente As md_clsSospeso
    Dim SelKey As String
    Dim Sospesi As md_colSospesi
    ''' <summary>
    ''' Control that the numeric keyboard's C, CE and +/- keys act on. ShowKeyBoard sets it.
    ''' </summary>
    Dim ActiveControl As Control
    Private UsaMacro As Boolean
    Dim myCmbTipoUti As New ComboGenericaUtility
    Dim myCmbMacroUti As New ComboParametriUtility
    Dim myCmbCausaleUti As New ComboParametriUtility
    Dim myCmbSocUti As New ComboSocietaUtility

    ''' <summary>
    ''' An empty oSelKey means a new entry of the given Tipo. Otherwise, the entry stored under that
    ''' key is edited directly, so field changes apply to the object already inside Sospesi.
    ''' </summary>
    Public Sub AttivaForm(ByVal oSelKey As String, ByRef oSospesi As md_colSospesi, ByVal Title As String, ByVal LocaleIdSocieta As Long, Optional ByVal Tipo As String = "R")
        Me.Text = Title
        SelKey = oSelKey
        Sospesi = oSospesi
        ' UsaMacro is True when at least one "SOG" causale exists. It both shows the macro combo
        ' and makes a macro choice mandatory in DATA_Save.
        UsaMacro = MyParameters.Causali.CountTipo("SOG") > 0
        LblLocaleNome.Text = Title
        LblSaved.Visible = MAIN_GetSetting("ANTRIE") > 0
        LblMacro.Visible = UsaMacro
        CmbMacro.Visible = UsaMacro


        If SelKey = "" Then
            SospesoCorrente = New md_clsSospeso
            SospesoCorrente.Tipo = Tipo
            SospesoCorrente.IdSocieta = LocaleIdSocieta
        Else
            ' Selecting a "D" entry does not edit it. Instead it starts a new "R" entry with the
            ' same Categoria. Clearing SelKey makes DATA_Save insert the new entry rather than
            ' replace the "D" one.
            If Sospesi(SelKey).Tipo = "D" Then
                SospesoCorrente = New md_clsSospeso
                SospesoCorrente.Tipo = "R"
                SospesoCorrente.IdSocieta = LocaleIdSocieta
                SospesoCorrente.Categoria = Sospesi(SelKey).Categoria
                SelKey = ""
            Else
                SospesoCorrente = Sospesi(SelKey)
            End If
        End If
        If SospesoCorrente.Tipo = "I" Then
            LblSaved.Text = "L'importo del bonifico può essere modificato manualmente"
        Else
            LblSaved.Text = "L'importo del bonifico verrà ricalcolato automaticamente"
        End If
        ' Type "L" has no causale. DATA_Save also leaves Categoria unchanged for it.
        LblCausale.Visible = SospesoCorrente.Tipo <> "L"
        CmbCausale.Visible = SospesoCorrente.Tipo <> "L"
        MyNumKeyB.Visible = False
        DATA_Set()
        DATA_Load()
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        ' Blocks until cmdSalva (after a successful save) or cmdAnnulla closes the form.
        Me.ShowDialog()
    End Sub

    ''' <summary>
    ''' Each helper gets its combo and the entry's current value before Init and Fill. DATA_Load
    ''' later reads each helper's selectedIndex, so it must run after this.
    ''' </summary>
    Private Sub DATA_Set()
        myCmbTipoUti.curCombo = CmbTipoSospeso
        myCmbTipoUti.CurKey = SospesoCorrente.Tipo
        myCmbTipoUti.Init()
        myCmbTipoUti.AddItem("Rientro", "R")
        myCmbTipoUti.AddItem("Sospeso", "S")
        myCmbTipoUti.AddItem("Bonifico da effettuare", "I")
        myCmbTipoUti.AddItem("Rientro Hopper", "H")
        myCmbTipoUti.AddItem("Recpero Legge Stabilita", "L")

        If UsaMacro Then
            myCmbMacroUti.curCombo = CmbMacro
            myCmbMacroUti.CurValue = SospesoCorrente.Macro
            myCmbMacroUti.TipoCausale = "SOG"
            myCmbMacroUti.Init()
            ' DATA_Save treats macro index 0 as "nothing chosen" and refuses to save.
            myCmbMacroUti.Fill("(Indicare)")
        End If

        myCmbCausaleUti.curCombo = CmbCausale
        myCmbCausaleUti.CurValue = SospesoCorrente.Categoria
        myCmbCausaleUti.TipoCausale = "SOS"
        myCmbCausaleUti.Init()
        myCmbCausaleUti.Fill("Generico")

        myCmbSocUti.curCombo = CmbSocieta
        myCmbSocUti.CurValue = SospesoCorrente.IdSocieta
        myCmbSocUti.Init()
        myCmbSocUti.Fill()
    End Sub

    Private Sub DATA_Load()
        CmbTipoSospeso.SelectedIndex = myCmbTipoUti.SelectedIndex
        CmbSocieta.SelectedIndex = myCmbSocUti.selectedIndex
        CmbCausale.SelectedIndex = myCmbCausaleUti.selectedIndex
        If UsaMacro Then
            CmbMacro.SelectedIndex = myCmbMacroUti.selectedIndex
        End If
        txtImporto.Text = SospesoCorrente.Importo

    End Sub

    ''' <summary>
    ''' Returns True only when the entry has been stored in Sospesi. On False the form stays open.
    ''' </summary>
    Private Function DATA_Save() As Boolean
        If UsaMacro And CmbMacro.SelectedIndex = 0 Then
            MsgBox("Specificare una macro per il sospeso!", MsgBoxStyle.Information)
            Return False
        End If

        ' The fields below are overwritten before any check, so they are saved first. Every
        ' rejection path restores them, which keeps a shared entry unchanged. Importo needs no
        ' backup because it is only assigned after all checks pass.
        Dim VecchiaSocieta As Long = SospesoCorrente.IdSocieta
        Dim VecchioTipo As String = SospesoCorrente.Tipo
        Dim VecchiaCategoria As Long = SospesoCorrente.Categoria
        Dim VecchiaMacro As Long = SospesoCorrente.Macro
        SospesoCorrente.IdSocieta = myCmbSocUti.Value
        SospesoCorrente.Tipo = myCmbTipoUti.Value
        If SospesoCorrente.Tipo <> "L" Then
            SospesoCorrente.Categoria = myCmbCausaleUti.Value
        End If
        If UsaMacro Then
            SospesoCorrente.Macro = myCmbMacroUti.Value
        End If
        Dim prova As Double
        ' Applies only when both settings are positive and the type is "R". For example, if the
        ' "D" total for this Categoria is 50 and the user enters 80, the user must confirm.
        If MAIN_GetSetting("SOSPCOE") > 0 And MAIN_GetSetting("DTLSOSP") > 0 And SospesoCorrente.Tipo = "R" Then
            prova = Sospesi.Totale("D", 0, 0, SospesoCorrente.Categoria)
            If prova < MAIN_GetNumber(txtImporto.Text) Then
                If MsgBox("Per questa causale il sospeso precedente è più basso del rientro." & vbCrLf & "Vuoi continuare?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                    RipristinaCampi(VecchiaSocieta, VecchioTipo, VecchiaCategoria, VecchiaMacro)
                    Return False
                End If
            End If
        End If

        ' GetKey is derived from the fields just assigned. If changing them would produce a key
        ' already used by another entry, the save is refused. The user may switch to that existing
        ' entry, but the method still returns False so it can be reviewed and saved again.
        If SelKey <> SospesoCorrente.GetKey Then
            If Sospesi.KeyExist(SospesoCorrente.GetKey) Then
                Dim ChiaveEsistente As String = SospesoCorrente.GetKey
                RipristinaCampi(VecchiaSocieta, VecchioTipo, VecchiaCategoria, VecchiaMacro)
                If MsgBox("Sospeso di questo tipo già inserito, vuoi modificare quello esistente", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                    SospesoCorrente = Sospesi(ChiaveEsistente)
                    txtImporto.Text = SospesoCorrente.Importo
                    SelKey = SospesoCorrente.GetKey
                End If
                Return False
            End If
        End If

        SospesoCorrente.Importo = MAIN_GetNumber(txtImporto.Text)

        ' A new entry gets the next progressive number, then its key, and only then is added to
        ' the collection.
        If SelKey = "" Then
            SospesoCorrente.Progressivo = MyLocalSettings.getNextProgessivo
            SospesoCorrente.CreateKey()
            SelKey = SospesoCorrente.Key
            Sospesi.Add(SospesoCorrente)
            MyLocalSettings.Logger.Trace(Me.Text, "Inserimento sospeso " & SospesoCorrente.TipoText, "I", SospesoCorrente.Progressivo, SospesoCorrente.Importo, txtImporto.Text)
        Else
            ' When an edited entry's key fields changed, it is removed under the old key and added
            ' back under the new one.
            If SelKey <> SospesoCorrente.GetKey Then
                MyLocalSettings.Logger.WriteLog("Sospeso Aggiornata chiave (" & SelKey & "-->" & SospesoCorrente.GetKey & ")")
                Sospesi.Remove(SelKey)
                SospesoCorrente.Key = SospesoCorrente.GetKey
                Sospesi.Add(SospesoCorrente)
            End If
            MyLocalSettings.Logger.Trace(Me.Text, "Modifica sospeso " & SospesoCorrente.TipoText, "M", SospesoCorrente.Progressivo, SospesoCorrente.Importo, txtImporto.Text)
        End If

        ' Flags the collection as modified for the code that persists it.
        Sospesi.IsChanged = 1
        Return True

    End Function

    Private Sub RipristinaCampi(ByVal IdSocieta As Long, ByVal Tipo As String, ByVal Categoria As Long, ByVal Macro As Long)
        SospesoCorrente.IdSocieta = IdSocieta
        SospesoCorrente.Tipo = Tipo
        SospesoCorrente.Categoria = Categoria
        SospesoCorrente.Macro = Macro
    End Sub

    Private Sub cmdSalva_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalva.Click
        If DATA_Save() Then
            Me.Close()
        End If
    End Sub

    Private Sub txtImporto_ButtonClick(ByVal sender As Object, ByVal e As Renvaren.Controls.CommonControls.TouchTextBoxButtonEventArgs) Handles txtImporto.ButtonClick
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
        ' Clearing a lone "0" lets typing start fresh. LostFocus puts "0" back if the box is left
        ' empty.
        If txtImporto.Text = "0" Then
            txtImporto.Text = ""
        End If
    End Sub

    Private Sub HideKeyBoard()
        MyNumKeyB.Visible = False
        DataPanel.UpdateLayout()
    End Sub

    ''' <summary>
    ''' Places the keyboard just below the control, right-aligned with it. For example, a control
    ''' with Left 10 and Width 200 and a keyboard 150 wide gives a keyboard Left of 60.
    ''' </summary>
    Private Sub ShowKeyBoard(ByRef CurControl As Control)
        MyNumKeyB.Top = CurControl.Bottom + 2
        MyNumKeyB.Left = CurControl.Left + CurControl.Width - MyNumKeyB.Width
        MyNumKeyB.Visible = True
        ActiveControl = CurControl
        DataPanel.UpdateLayout()
        DataPanel.ScrollControlIntoView(MyNumKeyB)
    End Sub

    Private Sub txtImporto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImporto.LostFocus
        HideKeyBoard()
        If txtImporto.Text = "" Then
            txtImporto.Text = "0"
        End If
    End Sub


    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only C, CE, +/- and OK are handled here. CE removes the last character: "123" becomes "12",
    ''' and "5" becomes "".
    ''' </summary>
    Private Sub MyNumKeyB_KeyboardKeyUp(ByVal sender As Object, ByVal e As Renvaren.Controls.Keyboard.KeyPressedEventArgs) Handles MyNumKeyB.KeyboardKeyUp
        If e.Key.Text = "C" Then
            ActiveControl.Text = ""
        End If
        If e.Key.Text = "CE" Then
            If Len(ActiveControl.Text) > 1 Then
                ActiveControl.Text = Mid(ActiveControl.Text, 1, Len(ActiveControl.Text) - 1)
            Else
                ActiveControl.Text = ""
            End If
        End If
        If e.Key.Text = "+/-" Then
            ' Parses the current text and writes back its negation, so "12" becomes "-12".
            ActiveControl.Text = MAIN_GetNumber(ActiveControl.Text) * -1
        End If
        If e.Key.Text = "OK" Then
            HideKeyBoard()
        End If
    End Sub

    ''' <summary>
    ''' Fits the panel to the client area, leaving 40 pixels for the buttons. The combos are
    ''' stretched to the panel width minus the scrollbar. Any exception during layout is ignored.
    ''' </summary>
    Private Sub fdtlAcconto_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            DataPanel.Height = Me.ClientSize.Height - DataPanel.Location.Y - 40
            DataPanel.Width = Me.ClientSize.Width - 2
            cmdSalva.Top = Me.ClientSize.Height - cmdSalva.Height - 1
            cmdAnnulla.Top = Me.ClientSize.Height - cmdAnnulla.Height - 1
            CmbMacro.Width = DataPanel.Width - 2 - DataPanel.VScrollBarProperties.Width - CmbMacro.Left
            CmbSocieta.Width = DataPanel.Width - 2 - DataPanel.VScrollBarProperties.Width - CmbSocieta.Left
            CmbCausale.Width = DataPanel.Width - 2 - DataPanel.VScrollBarProperties.Width - CmbCausale.Left
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows the "D" total for the newly selected causale as currency. If computing it throws, the
    ''' label stays empty.
    ''' </summary>
    Private Sub CmbCausale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbCausale.SelectedIndexChanged
        Dim Saldo As Double
        LblSaldoCategoria.Text = ""
        Try
            Saldo = Sospesi.Totale("D", 0, 0, myCmbCausaleUti.Value)
            LblSaldoCategoria.Text = FormatCurrency(Saldo, 2)
        Catch ex As Exception
        End Try
    End Sub
End Class
