' Shows one reading record in a detail form, lets the user replace its raw string and saves it
' back. AttivaForm stores the record in CurLettura and copies its fields into the text boxes. The
' raw string can come from a serial-port read or from a fixed sample. DATA_Update parses that
' string into a throwaway record only to preview the fields, so CurLettura changes only on save.
' CAMPI_Save writes the string back, validates it and adds the record to MyJobLetture if it has no
' key, then saves the work file.
Imports System.ComponentModel

Imports Renvaren.Controls.CommonControls
Imports Renvaren.Controls.AdvancedList
Imports Renvaren.Controls.OutlookControls
Imports Renvaren.Controls.DetailView

Public Class fDtlLettura
    Private CurLettura As md_clsLettura
    Private WithEvents MySeriale As Seriale

    ''' <summary>
    ''' Call this before anything else: CAMPI_Load and CAMPI_Save read CurLettura, which is set only
    ''' here.
    ''' </summary>
    Public Sub AttivaForm(ByRef sCurQrCode As md_clsLettura)

        CurLettura = sCurQrCode
        CAMPI_Load()
        Me.Show()

    End Sub
    ''' <summary>
    ''' The fields shown come from CurLettura's stored values, not from parsing txtString again.
    ''' </summary>
    Private Sub CAMPI_Load()
        'data di in vigore
        txtData.Text = CurLettura.Data
        txtTipo.Text = CurLettura.Tipo
        txtIdentificativo.Text = CurLettura.Identificativo
        txtIN.Text = CurLettura.CNTOTIN
        txtOUT.Text = CurLettura.CNTOTOUT
        txtString.Text = CurLettura.StringaLetta

    End Sub
    Private Function CAMPI_Save() As Boolean
        ' The old string and ToSend are kept so a failed check can put them back.
        Dim StringaPrima As String = CurLettura.StringaLetta
        Dim ToSendPrima As Byte = CurLettura.ToSend
        With CurLettura
            .StringaLetta = txtString.Text
            ' Any successful save flags the record with ToSend = 1.
            .ToSend = 1
        End With
        ' StringaLetta must be assigned before this check, because the parsed fields such as
        ' Identificativo come from it, as DATA_Update shows. On failure CurLettura gets its string
        ' and ToSend back, and is neither added nor saved.
        If CurLettura.Identificativo = "" Then
            MsgBox("La stringa letta non contiene dati validi", vbCritical + vbOKOnly)
            CurLettura.StringaLetta = StringaPrima
            CurLettura.ToSend = ToSendPrima
            Return False
        End If

        ' An empty Key marks a record not yet in MyJobLetture, so an edited record already in the
        ' list is not added a second time.
        If CurLettura.Key = "" Then
            MyJobLetture.Add(CurLettura)
        End If
        ' The work file is saved for both new and edited records.
        GenFileManager.SaveFileWork("Salvataggio Lettura")
        Return True
    End Function

    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        Me.Close()
    End Sub

    Private Sub fDtlLettura_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' This only drops the reference; the port is closed elsewhere, by CmdLeggi_Click or
        ' TmrClose_Tick.
        MySeriale = Nothing
    End Sub

    ''' <summary>
    ''' With a client height of 400 and a button height of 23, the panel gets 400 - 2 - 23 - 4 =
    ''' 371, and all four buttons sit 2 pixels below it. Any exception is swallowed, so a resize
    ''' never fails.
    ''' </summary>
    Private Sub fdtlQrCode_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            BasePanel.Width = Me.ClientSize.Width - 2
            BasePanel.Height = Me.ClientSize.Height - 2 - Me.cmdSalva.Height - 4
            cmdSalva.Top = BasePanel.Bottom + 2
            cmdAnnulla.Top = BasePanel.Bottom + 2
            CmdLeggi.Top = BasePanel.Bottom + 2
            CmdTest.Top = BasePanel.Bottom + 2
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalva.Click
        If CAMPI_Save() Then
            Me.Close()
        End If
    End Sub

    Private Sub CmdLeggi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLeggi.Click

        ' A new Seriale object is created on each click, and the box is cleared before the read.
        MySeriale = New Seriale
        txtString.Text = ""
        MySeriale.PortNumber = MyLocalSettings.PortaLetture
        LblStatus.Text = "Leggo su porta: " & "COM" & MyLocalSettings.PortaLetture
        ' The status label is repainted before ReadContatori runs synchronously on the UI thread.
        Me.Refresh()

        ' On success, DATA_Update parses the received text into the fields. On failure, only
        ' txtString changes, showing the error.
        If MySeriale.ReadContatori("113~0008", LblStatus) = True Then
            txtString.ForeColor = Color.DarkGreen
            txtString.Text = MySeriale.DataReceived
            LblStatus.Text = "OK - Dati ricevuti"
            DATA_Update()
        Else
            txtString.ForeColor = Color.DarkRed
            txtString.Text = MySeriale.LastError
            LblStatus.Text = "ERRORE - Mancata ricezione"
        End If

        ' The port is closed whether the read succeeded or failed.
        MySeriale.ClosePort()
    End Sub

    ''' <summary>
    ''' Only writes a debug trace.
    ''' </summary>
    Private Sub MySeriale_OnReadComplete(ByVal bError As String, ByVal Data As String) Handles MySeriale.OnReadComplete
        Debug.WriteLine("*** FINISH: Modulo - MySeriale_OnReadComplete")

    End Sub

    Private Sub TmrClose_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrClose.Tick
        Debug.WriteLine("*** START: TmrClose_Tick - Ore: " & dtOra())

        ' The timer is disabled first, so the port is closed only once per enable.
        TmrClose.Enabled = False
        MySeriale.ClosePort()

        Debug.WriteLine("*** FINISH: TmrClose_Tick - Ore: " & dtOra())

    End Sub

    Private Sub CmdTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdTest.Click

        ' Loads a fixed sample string so parsing can be run without a device.
        txtString.Text = "113~00D5~25.05.15~MN03624927S~00~2858000~2102500~0~2858000~2102500~28580~06.50.16~???????Y??L<H4+ce??'N?" & _
               Chr(27) & "?e" & Chr(5) & "q??R???????KN??L??V?p?)?" & Chr(15) & Chr(16) & "+N" & Chr(31) & "Sb?" & Chr(22) & "?" & _
               Chr(7) & "?o??E??" & Chr(17) & "u??v" & Chr(24) & "Mus" & Chr(26) & "?U?" & Chr(31) & Chr(20) & "J" & Chr(15) & ":?t??Lh]" & _
               Chr(7) & "??Om)" & Chr(16) & Chr(29) & Chr(6) & "??? ?" & Chr(25) & "?j???xb ?????f;A" & Chr(24) & "??W~"

        DATA_Update()


    End Sub

    Private Sub DATA_Update()
        ' Parsing happens on a temporary record, so CurLettura stays unchanged until CAMPI_Save.
        Dim xQRCODE As New md_clsLettura

        'QRCODE:
        xQRCODE.StringaLetta = txtString.Text
        txtData.Text = xQRCODE.Data
        txtTipo.Text = xQRCODE.Tipo
        txtIdentificativo.Text = xQRCODE.Identificativo
        txtIN.Text = xQRCODE.CNTOTIN
        txtOUT.Text = xQRCODE.CNTOTOUT

        ' The log entry is written on every call, whatever the parsed identifier is.
        MyLocalSettings.Logger.Trace("Lettura AWP", "Letta: " & xQRCODE.Identificativo & " con successo", "G", 0, "", "")

    End Sub


End Class
