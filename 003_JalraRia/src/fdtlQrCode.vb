''' <summary>
''' Shows and edits one md_clsQrCode record. AttivaForm binds the record, fills the text boxes and
''' shows the form. A reading arrives either as typed input in txtLettura from the integrated reader
''' or from a Seriale scanner event. Each text change restarts tmrDecode, so the reading is parsed
''' with clsQRCode only after input pauses. Saving checks the string, flags the record for sending,
''' adds new records to MyJobQrCode and writes the work file.
''' </summary>
Public Class fdtlQrCode
    Dim CurQrCode As md_clsQrCode

    ''' <summary>
    ''' Must be called before any other use of the form, because CAMPI_Load and CAMPI_Save read
    ''' CurQrCode without a null check.
    ''' </summary>
    Public Sub AttivaForm(ByRef sCurQrCode As md_clsQrCode)
        CurQrCode = sCurQrCode
        CAMPI_Load()


        Me.Show()
    End Sub

    Private Sub CAMPI_Load()
        txtData.Text = MAIN_FormatData(CurQrCode.Data)
        txtTipo.Text = CurQrCode.Tipo
        txtIdentificativo.Text = CurQrCode.Identificativo
        txtString.Text = CurQrCode.Info


    End Sub

    ''' <summary>
    ''' Returns False and leaves the record unchanged when Check rejects the text, so cmdSalva_Click
    ''' keeps the form open.
    ''' </summary>
    Private Function CAMPI_Save() As Boolean
        If CurQrCode.Check(txtString.Text) = False Then
            MsgBox("Il codice letto non è un codice valido!", 16)
            Return False
        Else
            With CurQrCode
                .Info = txtString.Text
                .ToSend = 1
            End With

            ' Only a record with an empty Key is added to MyJobQrCode; a record that has a Key is
            ' updated in place.
            If CurQrCode.Key = "" Then
                MyJobQrCode.Add(CurQrCode)
            End If
            GenFileManager.SaveFileWork("Salvataggio QRCODE")
            Return True
        End If

    End Function

    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        Me.Close()
    End Sub

    Private Sub fdtlQrCode_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' The panel fills the client area minus a 2-pixel margin and the button row, and the
            ' buttons sit 2 pixels below it; for example, a client height of 300 with 23-pixel
            ' buttons gives a panel height of 300-2-23-4 = 271.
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
        If CAMPI_Save() = True Then
            Me.Close()
        End If
    End Sub

    Private Sub CmdLeggi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLeggi.Click
        ' With the integrated reader, its keystrokes go into the focused txtLettura; any other
        ' setting reads from the serial port in PortaScan.
        If MyLocalSettings.LettoreQR = "Integrato" Then
            txtLettura.Text = ""
            tmrDecode.Enabled = False
            txtLettura.Focus()
            LblInfo.Text = "Attiva il lettore integrato"
            Exit Sub
        Else
            LblInfo.Text = "Attiva il lettore seriale"
            MySeriale = New Seriale
            MySeriale.PortNumber = MyLocalSettings.PortaScan
            MySeriale.ReadScanner()
        End If
    End Sub

    Private WithEvents MySeriale As Seriale
    Private Sub txtLettura_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLettura.TextChanged
        ' Turning the timer off and on again restarts its interval, so decoding waits until
        ' characters stop arriving.
        tmrDecode.Enabled = False
        tmrDecode.Enabled = True
    End Sub

    Private Sub MySeriale_OnReadComplete(ByVal bError As String, ByVal Data As String) Handles MySeriale.OnReadComplete
        ' If there is an error, the text is left unchanged, but TmrClose still starts, so the port
        ' is closed in both cases.
        If bError = "" Then txtLettura.Text = Data
        TmrClose.Enabled = True
    End Sub

    Private Sub TmrClose_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrClose.Tick
        TmrClose.Enabled = False
        MySeriale.ClosePort()
    End Sub

    Private Sub CmdTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdTest.Click
        ' Writing a fixed sample reading into txtLettura triggers the same decode path as a real
        ' scan.
        txtLettura.Text = "QRPER,26.02.13,CS0000000HG,12.11.33,08.02.13,11.10.30,26300,41900,24700,49800,NA,NA,0,0,26300,41900,89096b8bf4"

    End Sub

    Private Sub tmrDecode_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrDecode.Tick
        tmrDecode.Enabled = False
        LblInfo.Text = "Ricevuto codice QR"
        Dim QrCode As New clsQRCode
        QrCode.ReadFromString(txtLettura.Text)
        ' When the type is "Nessuno", the reading was not recognised, so the saved string is
        ' cleared and the reading is not copied into the record.
        If QrCode.Tipo = "Nessuno" Then
            txtString.Text = ""
        Else
            txtIdentificativo.Text = QrCode.CodeID
            txtTipo.Text = QrCode.Tipo
            txtString.Text = txtLettura.Text
        End If
        txtString.Focus()

    End Sub

End Class
