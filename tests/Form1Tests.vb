''' <summary>
''' Form1's buttons, clicked as a user clicks them, on the POS.Devices stand-in: what came out is
''' read from the printer's paper file and the drawer's file in the current folder.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly form As Form1
    Private ReadOnly image As String

    Public Sub New()
        ' Each test gets a new empty folder as the current one, because Open resolves the paper
        ' file POSPrinter.<LDN>.txt and the drawer file CashDrawer.<LDN>.open against the current
        ' folder; no test sees another's paper or drawer.
        Directory.SetCurrentDirectory(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName)
        ' The images lie outside the folder that the file dialog lists: Mono's dialog can hang when it
        ' is closed while it draws thumbnails of the images in its list.
        image = Path.Combine(Directory.CreateDirectory("images").FullName, "logo.png")
        ' A 40 by 20 PNG, which the tests expect to come out as "[bitmap 40x20 pixels]".
        Using bitmap As New Bitmap(40, 20)
            bitmap.Save(image, Imaging.ImageFormat.Png)
        End Using
        form = New Form1()
        ' Showing the form and pumping messages once lets its load handling run before any test
        ' clicks.
        form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    Private Function Button(ByVal name As String) As Button
        Return CType(form.Controls(name), Button)
    End Function

    Private Function Paper() As String
        ' The printer creates its paper file only on the first append, so a missing file reads as
        ' "", which lets a test assert that nothing was printed.
        Return If(File.Exists("POSPrinter.Unit1.txt"), File.ReadAllText("POSPrinter.Unit1.txt"), "")
    End Function

    Private Shared Function Enabled(ByVal window As Form) As String
        ' Names are sorted and joined with spaces so that the result can be compared with
        ' StartState or OpenState whatever the order of the controls.
        Return String.Join(" ", window.Controls.OfType(Of Button)().Where(Function(b) b.Enabled).Select(Function(b) b.Name).OrderBy(Function(n) n))
    End Function

    ''' <summary>
    ''' Clicks the button and answers each window it opens as a user would: a message box with OK,
    ''' the file dialog with the file named, or with Cancel where none is; with events, also those that
    ''' the events posted by the click open. Returns the messages shown.
    ''' </summary>
    Private Function Click(ByVal name As String, Optional ByVal chosenFile As String = Nothing, Optional ByVal events As Boolean = False) As List(Of String)
        Dim messages As New List(Of String)
        Dim answered As New List(Of Form)
        ' This timer ticks on the UI thread, and it keeps ticking while PerformClick sits inside a
        ' modal message box or file dialog, because those windows pump messages; that is how the
        ' windows the click opens get answered.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    ' Takes one new visible window per tick; answered keeps a window that is still
                    ' closing from being answered a second time.
                    Dim window = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(w) w IsNot form AndAlso w.Visible AndAlso Not answered.Contains(w))
                    If window Is Nothing Then Return
                    answered.Add(window)
                    Dim buttons = window.Controls.OfType(Of Button)()
                    ' The file dialog is told apart from a message box by a ComboBox whose text is
                    ' "Logo"; every other window is treated as a message box.
                    Dim fileName = window.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.Text = "Logo")
                    If fileName Is Nothing Then
                        ' The text that Mono's message box draws.
                        messages.Add(CStr(window.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(window)))
                        buttons.First(Function(b) b.Text = "OK").PerformClick()
                    ElseIf chosenFile Is Nothing Then
                        buttons.First(Function(b) b.Text = "Cancel").PerformClick()
                    Else
                        fileName.Text = chosenFile
                        buttons.First(Function(b) b.Text = "Open").PerformClick()
                    End If
                End Sub
            timer.Start()
            Button(name).PerformClick()
            ' With events on, DoEvents runs what the printer posted through its
            ' SynchronizationContext, such as OutputCompleteEvent, while the timer still runs, so
            ' message boxes opened by those handlers are answered and recorded too.
            If events Then Application.DoEvents()
        End Using
        Return messages
    End Function

    ''' <summary>Opens the service on a printer that a line of POS.Devices.txt registers as Unit2 with its paper empty (24).</summary>
    Private Sub OpenPaperEmptyPrinter()
        Dim settings = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "POS.Devices.txt")
        Dim shipped = File.ReadAllText(settings)
        ' Appends a Unit2 line whose third word, 24, becomes the printer's Status; CanPrint then
        ' answers 114 and OnEnable posts a StatusUpdateEvent with 24.
        File.AppendAllText(settings, "POSPrinter Unit2 24" & vbLf)
        Try
            form.Controls("txtPrinterLDN").Text = "Unit2"
            Click("btnOpenService")
        Finally
            ' Restores the registration file beside the program even if the click fails, because
            ' every test's Open reads that shared file.
            File.WriteAllText(settings, shipped)
        End Try
    End Sub

    Private Const StartState As String = "btnExit btnOpenService"
    ''' <summary>
    ''' The enabled buttons after a successful Open, sorted the same way Enabled sorts them.
    ''' </summary>
    Private Const OpenState As String = "btnAsynchronous btnCloseService btnOpenCashDrawer btnPrintBarcode btnPrintBitmap btnPrintNVLogo btnTransaction"

    <Fact>
    Public Sub StartShowsTheMainWindowAndExitEndsTheProgram()
        Dim seen As String = Nothing
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick,
                Sub()
                    timer.Stop()
                    ' Runs inside the message loop started by the entry point 200 ms in, and finds
                    ' the Form1 that the program made, not the test's own form.
                    Dim main = CType(Application.OpenForms.Cast(Of Form)().First(Function(w) TypeOf w Is Form1), Form1)
                    seen = main.Text & "|" & main.Controls("txtPrinterLDN").Text & "|" & main.Controls("txtDrawerLDN").Text & "|" & Enabled(main)
                    CType(main.Controls("btnExit"), Button).PerformClick()
                End Sub
            timer.Start()
            ' Invoke returns only after the program's message loop ends, so it returning at all
            ' shows that Exit ended the program.
            GetType(Form1).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}})
        End Using
        Assert.Equal("OPOS POS Device VB Sample|Unit1|Unit1|" & StartState, seen)
        Assert.Empty(Application.OpenForms.OfType(Of Form1)().Where(Function(w) w IsNot form))
    End Sub

    <Fact>
    Public Sub OpenServiceEnablesThePrintAndDrawerButtons()
        Assert.Empty(Click("btnOpenService"))
        Assert.Equal(OpenState, Enabled(form))
    End Sub

    <Fact>
    Public Sub UnregisteredPrinterIsReportedAndTheDrawerLeftAlone()
        form.Controls("txtPrinterLDN").Text = "Unit9"
        Assert.Equal({"This device(POSPrinter:Unit9) has not been registered, or cannot use."}, Click("btnOpenService"))
        Assert.Equal(StartState, Enabled(form))

        form.Controls("txtPrinterLDN").Text = "Unit1"
        ' An empty LDN can't match a line, because the split drops empty words, so Open answers
        ' 109 for the drawer.
        form.Controls("txtDrawerLDN").Text = ""
        Assert.Equal({"This device(CashDrawer:) has not been registered, or cannot use."}, Click("btnOpenService"))
        ' The printer opened, yet the drawer button stays disabled because the drawer's Open
        ' failed.
        Assert.False(Button("btnOpenCashDrawer").Enabled)
    End Sub

    <Fact>
    Public Sub CloseServiceReturnsToTheStartAndOpenWorksAgain()
        Click("btnOpenService")
        Assert.Empty(Click("btnCloseService"))
        Assert.Equal(StartState, Enabled(form))
        Assert.Empty(Click("btnOpenService"))
        Assert.Equal(OpenState, Enabled(form))
    End Sub

    <Fact>
    Public Sub TransactionPrintPrintsTheReceipt()
        Click("btnOpenService")
        Assert.Empty(Click("btnTransaction"))
        Dim receipt = Paper()
        ' PrintNormal writes escape (27) as <1B> and keeps CR and LF as they are, so the form's
        ' escape sequences can be seen in the text.
        Assert.StartsWith("<1B>|rATEL (123)-456-7890" & vbLf, receipt)
        Assert.Contains("<1B>|cAThank you for coming to our shop!", receipt)
        Assert.Contains("<1B>|cA" & Date.Today.ToString("d"), receipt)
        For Each line In {"Chicken", "Hamburger", "Pizza", "Lemons", "Drink", "Excluded tax", "<1B>|uCTax(5%)", "<1B>|bC<1B>|2CTotal", "Payment", "Change"}
            Assert.Contains(vbCrLf & line & " ", receipt)
        Next
        Assert.EndsWith("$42.50" & vbCrLf & vbCrLf & "<1B>|fP", receipt)
    End Sub

    <Fact>
    Public Sub PrintBarcodePrintsTheEightBarcodes()
        Click("btnOpenService")
        Assert.Empty(Click("btnPrintBarcode"))
        ' Splitting at LF alone works here because PrintBarCode ends each barcode line with LF
        ' only.
        Dim lines = Paper().Split(ChrW(10))
        Assert.Equal({"Code 39", "[barcode symbology 108 data 012378901 height 40 width 512 alignment -2 text -13]",
                      "Code93", "[barcode symbology 109 data 0128765 height 40 width 512 alignment -2 text -13]",
                      "Interleaved 2of5", "[barcode symbology 106 data 098321 height 40 width 512 alignment -2 text -13]",
                      "Code 128 A-Type", "[barcode symbology 110 data {ACODE 128 height 40 width 512 alignment -2 text -13]",
                      "Code 128 B-Type", "[barcode symbology 110 data {BCode 128 height 40 width 512 alignment -2 text -13]",
                      "Code 128 C-Type", "[barcode symbology 110 data {C12345 height 40 width 512 alignment -2 text -13]",
                      "Codabar", "[barcode symbology 107 data A102456A height 40 width 512 alignment -2 text -13]",
                      "Codabar", "[barcode symbology 107 data A102456A height 40 width 512 alignment -2 text -13]",
                      "<1B>|fP"}, lines)
    End Sub

    <Fact>
    Public Sub AsynchronousPrintPrintsTheStoredBitmapReceiptAndBarcode()
        Click("btnOpenService")
        ' Clicking PrintBitmap first stores the logo through SetBitmap; the paper is then deleted
        ' so that only the asynchronous output is checked.
        Click("btnPrintBitmap", image)
        File.Delete("POSPrinter.Unit1.txt")
        ' OutputCompleteEvent is posted, so it runs only during the DoEvents that events turns on;
        ' a single ID of 1 shows one completed output.
        Assert.Equal({"Complete printing 1"}, Click("btnAsynchronous", events:=True))
        Dim receipt = Paper()
        ' The stored bitmap's escape sequence was replaced with its size line, because SetBitmap
        ' had recorded a size under that number.
        Assert.StartsWith("[bitmap 40x20 pixels]" & vbLf & vbLf & "<1B>|rATEL", receipt)
        Assert.Contains("Change                              $42.50", receipt)
        Assert.EndsWith("[barcode symbology 108 data 012345678901 height 40 width 512 alignment -2 text -13]" & vbLf & "<1B>|fP", receipt)
    End Sub

    <Fact>
    Public Sub PrintBitmapPrintsTheChosenImageThreeWays()
        Click("btnOpenService")
        Assert.Empty(Click("btnPrintBitmap", image))
        ' The first part keeps CR LF because it goes through PrintNormal; the other two come from
        ' PrintImage, which ends the bitmap line with LF.
        Assert.Equal("SetBitmap Method" & vbCrLf & "[bitmap 40x20 pixels]" & vbCrLf & "<1B>|fP" &
                     "PrintBitmap Method" & vbCrLf & "[bitmap 40x20 pixels]" & vbLf & "<1B>|fP" &
                     "PrintMemoryBitmap Method" & vbLf & vbLf & "[bitmap 40x20 pixels]" & vbLf & "<1B>|fP", Paper())
    End Sub

    <Fact>
    Public Sub CancelPrintsNothingAndAFileThatIsNoImageIsRefused()
        Click("btnOpenService")
        ' With no file given, the dialog is cancelled, and no message shows.
        Assert.Empty(Click("btnPrintBitmap"))
        Dim notAnImage = Path.Combine(Path.GetDirectoryName(image), "not an image.png")
        File.WriteAllText(notAnImage, "text")
        ' Loading a text file as an image fails, ImageSize returns Size.Empty, and the printer
        ' answers 106, which the form reports.
        Assert.Equal({"POS Printer can't use"}, Click("btnPrintBitmap", notAnImage))
        Assert.Equal("", Paper())
    End Sub

    <Fact>
    Public Sub PrintNVLogoPrintsTheLogoCommandAndMessage()
        Click("btnOpenService")
        Assert.Empty(Click("btnPrintNVLogo"))
        ' Every control character other than CR and LF appears as two hex digits in angle
        ' brackets.
        Assert.Equal("<1C>p<01>0" & vbCrLf & "<1B>|rATEL (123)-456-7890" & vbLf & vbLf & vbLf &
                     "<1B>|cAThank you for coming to our shop!" & vbCrLf & "<1B>|fP", Paper())
    End Sub

    <Fact>
    Public Sub OpenCashDrawerWaitsUntilTheDrawerIsShutBeepingAfterFiveSeconds()
        Click("btnOpenService")
        Dim drawer = Path.GetFullPath("CashDrawer.Unit1.open")
        Dim enabledWhileOpen As Boolean = True
        Dim person = Threading.Tasks.Task.Run(
            Sub()
                ' Plays the person at the drawer: it waits up to 5 s for OpenDrawer to create the
                ' file, then keeps the drawer open 5.6 s, past the five seconds after which the
                ' test expects the first beep.
                Threading.SpinWait.SpinUntil(Function() File.Exists(drawer), 5000)
                Threading.Thread.Sleep(5600)
                ' Read while WaitForDrawerClose is still blocking the click, so it shows the
                ' button's state during the wait.
                enabledWhileOpen = Button("btnOpenCashDrawer").Enabled
                File.Delete(drawer)
            End Sub)
        Dim output = Console.Out
        Dim beeps As New StringWriter()
        ' Beeps are lines written to standard output, so the output is captured and the Finally
        ' puts the original writer back.
        Console.SetOut(beeps)
        Try
            Click("btnOpenCashDrawer")
        Finally
            Console.SetOut(output)
        End Try
        person.Wait()
        Assert.False(enabledWhileOpen)
        Assert.StartsWith("beep 1000 Hz 100 ms" & Environment.NewLine, beeps.ToString())
        Assert.True(Button("btnOpenCashDrawer").Enabled)
    End Sub

    <Fact>
    Public Sub PaperEmptyStatusDisablesThePrintButtonsDrawerAndExit()
        OpenPaperEmptyPrinter()
        Assert.Equal(OpenState, Enabled(form))
        ' The status that enabling posted runs only now; before this, the buttons are still in the
        ' open state.
        Application.DoEvents()
        Assert.Equal("btnCloseService", Enabled(form))
    End Sub

    <Fact>
    Public Sub APrintThePrinterRefusesIsReportedAndPrintsNothing()
        OpenPaperEmptyPrinter()
        Assert.Equal({"POS Printer can't use"}, Click("btnTransaction"))
        ' CanPrint refused before Print ran, so no Unit2 paper file was made.
        Assert.False(File.Exists("POSPrinter.Unit2.txt"))
    End Sub
End Class
