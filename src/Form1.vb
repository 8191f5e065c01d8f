Imports System.IO
Imports POS.Devices
Imports System.Text

Public Class Form1
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can bind to the device events. The objects
    ''' are created in Form1_Load, not in the constructor.
    ''' </summary>
    Friend WithEvents _printer As OPOSPOSPrinter
    Friend WithEvents _cashDrawer As OPOSCashDrawer
    ''' <summary>
    ''' Set only after a device's full open/claim/enable sequence succeeds. The close handler reads
    ''' these flags so it releases only the devices that actually started.
    ''' </summary>
    Dim _bPrtStart As Boolean
    Dim _bDrawerStart As Boolean
    ''' <summary>
    ''' The flags are cleared before the designer builds the controls, so no handler can see them
    ''' unset.
    ''' </summary>
    Public Sub New()
        _bPrtStart = False
        _bDrawerStart = False
        ' This call is required by the designer.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Initialize Form and POS Device Object use in this sample
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Default Logical Device Name
        txtPrinterLDN.Text = "Unit1"
        ' Both devices default to the same logical device name. Each is opened separately, so the
        ' user can change either box before pressing Open Service.
        txtDrawerLDN.Text = "Unit1"

        'OPOS POS Device Object Create
        _printer = New OPOSPOSPrinter()
        _cashDrawer = New OPOSCashDrawer()

        'Default Button status
        btnCloseService.Enabled = False
        ' Every action that needs an open device starts disabled. Open Service enables them again.
        btnTransaction.Enabled = False
        btnPrintBarcode.Enabled = False
        btnAsynchronous.Enabled = False
        btnPrintBitmap.Enabled = False
        btnPrintNVLogo.Enabled = False
        btnOpenCashDrawer.Enabled = False

    End Sub

    ''' <summary>
    ''' Status Update Complete Event
    ''' </summary>
    ''' <param name="OutputID"></param>
    ''' <remarks></remarks>
    Private Sub _printer_OutputCompleteEvent(ByVal OutputID As Integer) Handles _printer.OutputCompleteEvent
        ' Raised for output sent while AsyncMode is on. Here that is only the asynchronous
        ' receipt, and OutputID identifies which request finished.
        MessageBox.Show("Complete printing " & OutputID, "OutputComplete")
    End Sub


    ''' <summary>
    ''' POS Printer Status Update Event
    ''' </summary>
    ''' <param name="Data"></param>
    ''' <remarks></remarks>
    Private Sub _printer_StatusUpdateEvent(ByVal Data As Integer) Handles _printer.StatusUpdateEvent

        ' Every status value except the two listed turns all the action buttons on, including
        ' Exit. Exit stays enabled even while the services are open.
        Dim bEnable As Boolean

        bEnable = True

        Select Case Data
            Case 11
                bEnable = False
            Case 24
                bEnable = False
        End Select

        'Check Printer Status
        btnTransaction.Enabled = bEnable
        btnPrintBarcode.Enabled = bEnable
        btnAsynchronous.Enabled = bEnable
        btnPrintBitmap.Enabled = bEnable
        btnPrintNVLogo.Enabled = bEnable
        btnOpenCashDrawer.Enabled = bEnable
        ' Disables or enables the cash drawer button together with the printer buttons, because
        ' this event comes only from the printer.
        btnExit.Enabled = bEnable

    End Sub


    ''' <summary>
    ''' POS Printer Error Event
    ''' </summary>
    ''' <param name="ResultCode"></param>
    ''' <param name="ResultCodeExtended"></param>
    ''' <param name="ErrorLocus"></param>
    ''' <param name="pErrorResponse"></param>
    ''' <remarks></remarks>
    Private Sub _printer_ErrorEvent(ByVal ResultCode As Integer, ByVal ResultCodeExtended As Integer, ByVal ErrorLocus As Integer, ByRef pErrorResponse As Integer) Handles _printer.ErrorEvent
        ' pErrorResponse is left unchanged, so the device's default response to the error applies.
        MessageBox.Show("Printer Error." & vbCrLf & vbCrLf & "ResultCode = " & ResultCode & vbCrLf & "ResultCodeExtended = " & ResultCodeExtended, "ErrorEvent")
    End Sub

    ''' <summary>
    ''' Open Service button event for POS Printer Service
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOpenService_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenService.Click

        'Start POSPrinter Service
        Try

            'Open POSPrinter Device Service
            If _printer.Open(txtPrinterLDN.Text) <> 0 Then
                ' A failed open uses Return, which leaves the whole handler. The cash drawer block
                ' below is then never reached.
                MessageBox.Show("This device(POSPrinter:" & txtPrinterLDN.Text & ") has not been registered, or cannot use.")
                Return
            End If

            'Claim POSPrinter Device Service
            If _printer.ClaimDevice(1000) <> 0 Then
                ' A claim failure closes the device it just opened, so a later Open Service can
                ' start again from a clean state.
                _printer.Close()
                MessageBox.Show("ClaimDevice(POSPrinter) failed", "START", MessageBoxButtons.OK)
                Return
            End If

            'Enable POSPrinter
            _printer.DeviceEnabled = True

            ' Exit is disabled while the devices are held, so the user has to go through Close
            ' Service first.
            btnOpenService.Enabled = False
            btnCloseService.Enabled = True
            btnTransaction.Enabled = True
            btnPrintBarcode.Enabled = True
            btnAsynchronous.Enabled = True
            btnPrintBitmap.Enabled = True
            btnPrintNVLogo.Enabled = True
            btnExit.Enabled = False

            ' This point is reached only if Open, ClaimDevice and DeviceEnabled all succeed
            ' without throwing.
            _bPrtStart = True

        Catch ex As Exception
            btnTransaction.Enabled = False
            btnPrintBarcode.Enabled = False
            btnAsynchronous.Enabled = False
            btnPrintBitmap.Enabled = False
            btnPrintNVLogo.Enabled = False
            MessageBox.Show("Start OPOS(POSPrinter) ERROR : " & ex.ToString, "START", MessageBoxButtons.OK)
        End Try

        'Start CashDrawer Service
        Try

            'Open CashDrawer Device Service
            If _cashDrawer.Open(txtDrawerLDN.Text) <> 0 Then
                MessageBox.Show("This device(CashDrawer:" & txtDrawerLDN.Text & ") has not been registered, or cannot use.")
                ' Unlike an exception, a failed drawer open returns without touching the printer
                ' buttons. The printer stays usable on its own.
                Return
            End If

            'Claim CashDrawer Device Service
            If _cashDrawer.ClaimDevice(1000) <> 0 Then
                ' This mirrors the printer path: the drawer is closed again when it cannot be
                ' claimed.
                _cashDrawer.Close()
                MessageBox.Show("ClaimDevice(CashDrawer) failed", "START", MessageBoxButtons.OK)
                Return
            End If

            'Enable CashDrawer
            _cashDrawer.DeviceEnabled = True

            ' The close button is enabled from either block. Close Service then relies on the
            ' flags to decide what to stop.
            btnOpenService.Enabled = False
            btnCloseService.Enabled = True
            btnOpenCashDrawer.Enabled = True
            btnExit.Enabled = False


            ' The drawer button is enabled only when this whole sequence succeeds. The catch below
            ' turns it back off.
            _bDrawerStart = True

        Catch ex As Exception
            ' Only the drawer button is reset here. A printer that started earlier in this handler
            ' keeps its buttons enabled.
            btnOpenCashDrawer.Enabled = False
            MessageBox.Show("Start OPOS(CashDrawer) ERROR : " & ex.ToString, "START", MessageBoxButtons.OK)
        End Try

    End Sub

    ''' <summary>
    ''' Close Service button event for POS Printer Service
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCloseService_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseService.Click

        'Stop CashDrawer Service
        Try

            ' The drawer is stopped before the printer, the reverse of the opening order. Each
            ' step runs only if its flag shows the device was started.
            If _bDrawerStart Then

                'Disabled CashDrawer
                _cashDrawer.DeviceEnabled = False

                'ReleaseDevice CashDrawer Device Service
                If _cashDrawer.ReleaseDevice <> 0 Then
                    ' Even when ReleaseDevice fails, Close is still called, so the device does not
                    ' stay open.
                    _cashDrawer.Close()
                    MessageBox.Show("ReleaseDevice(CashDrawer) failed", "STOP", MessageBoxButtons.OK)

                'Close CashDrawer Device Service
                ElseIf _cashDrawer.Close() <> 0 Then
                    MessageBox.Show("Close(CashDrawer) failed", "STOP", MessageBoxButtons.OK)
                End If

            End If

            ' The flag is cleared even when release or close reported a failure, so a second Close
            ' Service will not retry the teardown.
            _bDrawerStart = False

        Catch ex As Exception
            MessageBox.Show("Start OPOS(CashDrawer) ERROR : " & ex.ToString, "STOP", MessageBoxButtons.OK)
        End Try

        'Stop POSPrinter Service
        Try

            ' Same sequence as the drawer: disable, release, then close. Close is called on both
            ' the success and the failure path of ReleaseDevice.
            If _bPrtStart Then

                'Disabled POSPrinter
                _printer.DeviceEnabled = False

                'ReleaseDevice POSPrinter Device Service
                If _printer.ReleaseDevice <> 0 Then
                    _printer.Close()
                    MessageBox.Show("ReleaseDevice(POSPrinter) failed", "STOP", MessageBoxButtons.OK)

                'Close POSPrinter Device Service
                ElseIf _printer.Close() <> 0 Then
                    MessageBox.Show("Close(POSPrinter) failed", "STOP", MessageBoxButtons.OK)
                End If

            End If

            _bPrtStart = False

        Catch ex As Exception
            MessageBox.Show("Start OPOS(POSPrinter) ERROR : " & ex.ToString, "STOP", MessageBoxButtons.OK)
        End Try


        ' Runs after both try blocks regardless of their outcome, so the form always returns to
        ' its initial button layout.
        btnOpenService.Enabled = True
        btnCloseService.Enabled = False
        btnTransaction.Enabled = False
        btnPrintBarcode.Enabled = False
        btnAsynchronous.Enabled = False
        btnPrintBitmap.Enabled = False
        btnPrintNVLogo.Enabled = False
        btnOpenCashDrawer.Enabled = False
        btnExit.Enabled = True
    End Sub

    ''' <summary>
    ''' Print Transaction Receipt Sample
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnTransaction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTransaction.Click
        ' The current date and time are stored as a string and printed centred under the header.
        Dim strDateTime As String
        strDateTime = System.DateTime.Now
        Dim ESC As String = ChrW(27)
        Dim strHeader As String
        Dim strMessage As String
        Dim strDate As String
        ' Text that starts with ESC and '|' is a control sequence embedded in the print data, not
        ' printed text. The header, message and date lines each carry one.
        strHeader = ESC & "|rATEL (123)-456-7890" & vbLf & vbLf & vbLf
        strMessage = ESC & "|cAThank you for coming to our shop!" & vbLf
        strDate = ESC & "|cA" & strDateTime & vbCrLf & vbCrLf

        'Transaction Print
        _printer.TransactionPrint(2, 11)

        'Print Header
        _printer.PrintNormal(2, strHeader)

        'Print Message
        _printer.PrintNormal(2, strMessage)

        'Print Date
        _printer.PrintNormal(2, strDate)

        'Print Item List
        _printer.PrintNormal(2, "Chicken                             $10.00" & vbCrLf)
        _printer.PrintNormal(2, "Hamburger                           $20.00" & vbCrLf)
        _printer.PrintNormal(2, "Pizza                               $30.00" & vbCrLf)
        _printer.PrintNormal(2, "Lemons                              $40.00" & vbCrLf)
        _printer.PrintNormal(2, "Drink                               $50.00" & vbCrLf & vbCrLf)
        ' The totals are fixed text. The items sum to 10+20+30+40+50 = 150.00, tax at 5% is 7.50,
        ' the total is 157.50, and 200.00 paid gives 42.50 change.
        _printer.PrintNormal(2, "Excluded tax                       $150.00" & vbCrLf)
        _printer.PrintNormal(2, ESC & "|uCTax(5%)                              $7.50" & vbCrLf)
        ' Two escape sequences are chained ahead of the Total line, so both formats apply to the
        ' same text.
        _printer.PrintNormal(2, ESC & "|bC" & ESC & "|2CTotal         $157.50" & vbCrLf & vbCrLf)
        _printer.PrintNormal(2, "Payment                            $200.00" & vbCrLf)
        ' Every PrintNormal above falls between the begin and end TransactionPrint calls, so the
        ' receipt is sent to the printer as one unit when the transaction ends.
        _printer.PrintNormal(2, "Change                              $42.50" & vbCrLf & vbCrLf)

        'Full Cut
        _printer.PrintNormal(2, ESC & "|fP")

        'Transaction Print End
        _printer.TransactionPrint(2, 12)

        'Error check
        If _printer.ResultCode <> 0 Then
            ' ResultCode is checked only once, after the closing TransactionPrint, so it shows the
            ' outcome of that final call. ClearOutput then discards any queued output.
            MessageBox.Show("POS Printer can't use", "Transaction Print", MessageBoxButtons.OK)
            _printer.ClearOutput()
        End If


    End Sub


    ''' <summary>
    ''' Print Barcode Sample
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnPrintBarcode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintBarcode.Click
        Dim ESC As String = ChrW(27)

        'Transaction Print
        _printer.TransactionPrint(2, 11)

        'Print Code39
        _printer.PrintNormal(2, "Code 39" & vbLf)
        ' Each barcode is drawn as wide as the receipt line (RecLineWidth) and 40 units high, with
        ' the same last two arguments for every symbology. Only the data string and the symbology
        ' number change between calls.
        _printer.PrintBarCode(2, "012378901", 108, 40, _printer.RecLineWidth, -2, -13)

        'Print Code93
        _printer.PrintNormal(2, "Code93" & vbLf)
        _printer.PrintBarCode(2, "0128765", 109, 40, _printer.RecLineWidth, -2, -13)

        'Print ITF
        _printer.PrintNormal(2, "Interleaved 2of5" & vbLf)
        _printer.PrintBarCode(2, "098321", 106, 40, _printer.RecLineWidth, -2, -13)

        'Print Code128(A Type)
        _printer.PrintNormal(2, "Code 128 A-Type" & vbLf)
        ' The three Code 128 strings differ only in their leading "{A", "{B" or "{C" prefix, which
        ' is part of the data passed to PrintBarCode.
        _printer.PrintBarCode(2, "{ACODE 128", 110, 40, _printer.RecLineWidth, -2, -13)

        'Print Code128(B Type)
        _printer.PrintNormal(2, "Code 128 B-Type" & vbLf)
        _printer.PrintBarCode(2, "{BCode 128", 110, 40, _printer.RecLineWidth, -2, -13)

        'Print Code128(C Type)
        _printer.PrintNormal(2, "Code 128 C-Type" & vbLf)
        _printer.PrintBarCode(2, "{C12345", 110, 40, _printer.RecLineWidth, -2, -13)


        'Print NW-7(Codabar)
        _printer.PrintNormal(2, "Codabar" & vbLf)
        ' The same Codabar label and data are sent twice, so this receipt shows two identical
        ' Codabar barcodes.
        _printer.PrintBarCode(2, "A102456A", 107, 40, _printer.RecLineWidth, -2, -13)

        _printer.PrintNormal(2, "Codabar" & vbLf)
        _printer.PrintBarCode(2, "A102456A", 107, 40, _printer.RecLineWidth, -2, -13)


        'Cut receipt
        _printer.PrintNormal(2, ESC & "|fP")

        'Transaction Print End
        _printer.TransactionPrint(2, 12)

        'Error check
        If _printer.ResultCode <> 0 Then
            MessageBox.Show("POS Printer can't use", "Print BarCode", MessageBoxButtons.OK)
            _printer.ClearOutput()
        End If
    End Sub

    ''' <summary>
    ''' Asynchronous print Receipt Sample
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnAsynchronous_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAsynchronous.Click
        Dim strDateTime As String
        strDateTime = System.DateTime.Now
        Dim ESC As String = ChrW(27)
        Dim strHeader As String
        Dim strMessage As String
        Dim strDate As String
        Dim strAsync As String
        ' This is the escape sequence the bitmap button prints after registering bitmap 1 with
        ' SetBitmap. It starts this receipt.
        strAsync = ESC & "|1B" & vbLf & vbLf
        strHeader = ESC & "|rATEL (123)-456-7890" & vbLf & vbLf & vbLf
        strMessage = ESC & "|cAThank you for coming to our shop!" & vbLf
        strDate = ESC & "|cA" & strDateTime & vbCrLf & vbCrLf

        'Transaction Print
        _printer.TransactionPrint(2, 11)

        'Asynchronous Print
        _printer.AsyncMode = True
        ' AsyncMode is turned on after the transaction has begun and before any data is queued.
        ' The completion is reported through _printer_OutputCompleteEvent.
        _printer.PrintNormal(2, strAsync)

        'Print Header
        _printer.PrintNormal(2, strHeader)

        'Print Message
        _printer.PrintNormal(2, strMessage)

        'Print Date
        _printer.PrintNormal(2, strDate)

        'Print Item List
        _printer.PrintNormal(2, "Chicken                             $10.00" & vbCrLf)
        _printer.PrintNormal(2, "Hamburger                           $20.00" & vbCrLf)
        _printer.PrintNormal(2, "Pizza                               $30.00" & vbCrLf)
        _printer.PrintNormal(2, "Lemons                              $40.00" & vbCrLf)
        _printer.PrintNormal(2, "Drink                               $50.00" & vbCrLf & vbCrLf)
        _printer.PrintNormal(2, "Excluded tax                       $150.00" & vbCrLf)
        _printer.PrintNormal(2, ESC & "|uCTax(5%)                              $7.50" & vbCrLf)
        _printer.PrintNormal(2, ESC & "|bC" & ESC & "|2CTotal         $157.50" & vbCrLf & vbCrLf)
        _printer.PrintNormal(2, "Payment                            $200.00" & vbCrLf)
        _printer.PrintNormal(2, "Change                              $42.50" & vbCrLf & vbCrLf)

        'Print Barcode
        _printer.PrintBarCode(2, "012345678901", 108, 40, _printer.RecLineWidth, -2, -13)

        'Cut receipt
        _printer.PrintNormal(2, ESC & "|fP")

        'Transaction Print End
        _printer.TransactionPrint(2, 12)

        'Error check
        If _printer.ResultCode <> 0 Then
            ' In async mode this check sees only the immediate result of ending the transaction. A
            ' failure during the actual printing arrives later through ErrorEvent.
            MessageBox.Show("POS Printer can't use", "Asynchronous Print", MessageBoxButtons.OK)
            _printer.ClearOutput()
        End If

        ' The other buttons print synchronously.
        _printer.AsyncMode = False
    End Sub

    ''' <summary>
    ''' Get Bitmap file
    ''' </summary>
    ''' <returns>File path name</returns>
    ''' <remarks></remarks>
    Private Function ShowFileOpenDialog() As String
        ' Returns the full path of the chosen file, or an empty string if the dialog is cancelled.
        ' The caller tests for the empty string.
        Dim dlg As New OpenFileDialog
        Dim filePath As String
        Dim fileName As String
        Dim result As DialogResult

        dlg.Title = "Select Image file to print"
        dlg.FileName = "Logo"
        ' The filter has two entries separated by '|': the listed image extensions, and every
        ' file.
        dlg.Filter = "Image files (*.jpg, *.png, *.gif, *.bmp, *.pcx, *.tiff, *.tif) | *.jpg; *.png; *.gif; *.bmp; *.pcx; *.tiff; *.tif; | all files (*.*) | *.*"
        dlg.InitialDirectory = Directory.GetCurrentDirectory
        result = dlg.ShowDialog()

        ' The value returned is dlg.FileName, the full path that SetBitmap, PrintBitmap and
        ' Image.FromFile receive.
        If result = DialogResult.OK Then
            fileName = dlg.SafeFileName
            filePath = dlg.FileName
            filePath.Replace(fileName, "")
            Return filePath

        Else
            Return ""

        End If

    End Function

    ''' <summary>
    ''' Print bitmap button event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnPrintBitmap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintBitmap.Click
        Dim ESC As String
        Dim sFileName As String = String.Empty
        Dim sPrintString As String = String.Empty

        ESC = ChrW(27)

        sPrintString = ESC & "|1B" & vbCrLf
        sFileName = ShowFileOpenDialog()

        ' Nothing is printed when the dialog was cancelled.
        If sFileName.Length <> 0 Then
            Try

                _printer.RecLetterQuality = True
                ' The image is registered as bitmap 1, with the same last two arguments that
                ' PrintBitmap and PrintMemoryBitmap use below. Each of the three methods prints
                ' the image once, with a cut after each.
                _printer.SetBitmap(1, 2, sFileName, -11, -2)

                _printer.TransactionPrint(2, 11)

                'PrintBitmap
                _printer.PrintNormal(2, "SetBitmap Method" & vbCrLf)
                ' This escape sequence refers to bitmap 1, which SetBitmap just registered.
                _printer.PrintNormal(2, sPrintString)
                _printer.PrintNormal(2, ESC & "|fP")

                'PrimtBitmap
                _printer.PrintNormal(2, "PrintBitmap Method" & vbCrLf)
                _printer.PrintBitmap(2, sFileName, -11, -2)
                _printer.PrintNormal(2, ESC & "|fP")

                'PrintMemoryBitmap
                Dim converter As ImageConverter = New ImageConverter()
                ' The image is disposed as soon as its bytes are taken, because Image.FromFile
                ' keeps the file locked until then.
                Dim img As Image = Image.FromFile(sFileName)
                Dim bytes As Byte() = CType(converter.ConvertTo(img, GetType(Byte())), Byte())
                img.Dispose()
                Dim sb As New StringBuilder

                ' Each byte is written as exactly three decimal digits. For example, bytes 66, 77
                ' and 7 become "066077007", so the string is three times the byte count.
                For i As Integer = 0 To bytes.Length - 1
                    sb.AppendFormat("{0:D3}", bytes(i))
                Next i

                _printer.PrintNormal(2, "PrintMemoryBitmap Method" & vbLf & vbLf)
                ' BinaryConversion is changed only around PrintMemoryBitmap and set back to 0
                ' before the next PrintNormal text.
                _printer.BinaryConversion = 2
                If _printer.PrintMemoryBitmap(2, sb.ToString, 1, -11, -2) <> 0 Then
                    MessageBox.Show("Failed to use PrintMemoryBitmap method", "ERROR", MessageBoxButtons.OK)
                End If
                _printer.BinaryConversion = 0
                _printer.PrintNormal(2, ESC & "|fP")

                ' An exception anywhere in the sequence skips the end of the transaction, and the
                ' catch clears the queued output instead.
                _printer.TransactionPrint(2, 12)

            Catch ex As Exception
                MessageBox.Show("POS Printer can't use", "SetBitmap Print", MessageBoxButtons.OK)
                _printer.ClearOutput()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Print NV Logo Sample
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnPrintNVLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintNVLogo.Click
        Dim ESC As String = ChrW(27)
        Dim FS As String = ChrW(28)
        Dim P As String = "p"
        ' The logo command is built from raw control characters (FS, "p", the character with code
        ' 1, and "0"). It is sent as ordinary PrintNormal text inside the transaction.
        Dim logoNumber As String = ChrW(1)
        Dim logoMode As String = "0"

        ' This handler checks no ResultCode. Only an exception reaches the message box and
        ' ClearOutput.
        Try

            'Transaction Print
            _printer.TransactionPrint(2, 11)

            'Print Header
            _printer.PrintNormal(2, FS + P + logoNumber + logoMode + vbCrLf)
            _printer.PrintNormal(2, ESC & "|rATEL (123)-456-7890" & vbLf & vbLf & vbLf)

            'Print Message
            _printer.PrintNormal(2, ESC & "|cAThank you for coming to our shop!" & vbCrLf)

            'Cut receipt
            _printer.PrintNormal(2, ESC & "|fP")

            'Transaction Print End
            _printer.TransactionPrint(2, 12)

        Catch ex As Exception
            MessageBox.Show("POS Printer can't use", "NV Logo Print", MessageBoxButtons.OK)
            _printer.ClearOutput()
        End Try

    End Sub

    ''' <summary>
    ''' Open CashDrawer
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOpenCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenCashDrawer.Click

        ' The button stays disabled while the drawer is opened and the wait runs, which blocks
        ' repeat clicks. The wait runs on the UI thread, so the form pauses until it returns.
        btnOpenCashDrawer.Enabled = False

        _cashDrawer.OpenDrawer()

        ' The drawer waits for closing only when the device reports CapStatus. Otherwise the
        ' handler returns right after OpenDrawer.
        If _cashDrawer.CapStatus Then
            _cashDrawer.WaitForDrawerClose(5000, 1000, 100, 1000)
        End If

        btnOpenCashDrawer.Enabled = True
    End Sub

    ''' <summary>
    ''' Exit is enabled only while no device is held, or after a status event enables it again.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Application.Exit()
    End Sub

End Class
