' Stand-in for the OPOS POSPrinter control object and its receipt printer, a Windows COM part that
' can't be had here. The paper is the text file POSPrinter.<LDN>.txt in the folder that was current
' at Open: what is printed is appended to it, each control character other than CR and LF written
' as its two hex digits in angle brackets, and barcodes and bitmaps as one line that describes them.
Public Delegate Sub _IOPOSPOSPrinterEvents_OutputCompleteEventEventHandler(ByVal OutputID As Integer)
Public Delegate Sub _IOPOSPOSPrinterEvents_StatusUpdateEventEventHandler(ByVal Data As Integer)
Public Delegate Sub _IOPOSPOSPrinterEvents_ErrorEventEventHandler(ByVal ResultCode As Integer, ByVal ResultCodeExtended As Integer, ByVal ErrorLocus As Integer, ByRef pErrorResponse As Integer)

Public Class OPOSPOSPrinter
    Inherits OPOSControl

    ''' <summary>Raised, through the message loop, once output printed in AsyncMode is on the paper.</summary>
    Public Event OutputCompleteEvent As _IOPOSPOSPrinterEvents_OutputCompleteEventEventHandler
    Public Event StatusUpdateEvent As _IOPOSPOSPrinterEvents_StatusUpdateEventEventHandler
    ''' <summary>Raised only for errors in asynchronous output; this stand-in finds each error when the print is called.</summary>
    Public Event ErrorEvent As _IOPOSPOSPrinterEvents_ErrorEventEventHandler

    Private ReadOnly context As SynchronizationContext = SynchronizationContext.Current

    Private ReadOnly bitmaps As New Dictionary(Of Integer, Size)
    Private ReadOnly kept As New StringBuilder
    Private inTransaction As Boolean
    Private outputID As Integer

    Public Sub New()
        MyBase.New("POSPrinter", ".txt")
    End Sub

    ''' <summary>The receipt width in dots.</summary>
    Public ReadOnly Property RecLineWidth As Integer = 512
    Public Property RecLetterQuality As Boolean
    Public Property BinaryConversion As Integer
    Public Property AsyncMode As Boolean

    ''' <summary>The status that the printer's line in POS.Devices.txt gives after its LDN; 0 where none does.</summary>
    Private ReadOnly Property Status As Integer
        Get
            Return If(Registration.Length > 2, CInt(Registration(2)), 0)
        End Get
    End Property

    ''' <summary>Reports the status, through the message loop of the thread that made the printer, as a device does once enabled.</summary>
    Protected Overrides Sub OnEnable()
        If Registration.Length > 2 Then
            Dim data = Status
            context.Post(Sub(state) RaiseEvent StatusUpdateEvent(data), Nothing)
        End If
    End Sub

    ''' <summary>0 when the printer can print; 114 while its cover is open (11) or its paper empty (24).</summary>
    Private Function CanPrint() As Integer
        If CanUse() <> 0 Then Return ResultCode
        Return Answer(If(Status = 11 OrElse Status = 24, 114, 0))
    End Function

    ''' <summary>Puts the output on the paper, or keeps it while a transaction is open; in AsyncMode reports it complete.</summary>
    Private Function Print(ByVal output As String) As Integer
        If inTransaction Then
            kept.Append(output)
        Else
            File.AppendAllText(DeviceFile, output)
            If AsyncMode Then
                outputID += 1
                Dim id = outputID
                context.Post(Sub(state) RaiseEvent OutputCompleteEvent(id), Nothing)
            End If
        End If
        Return Answer(0)
    End Function

    Private Shared Function BitmapLine(ByVal size As Size) As String
        Return "[bitmap " & size.Width & "x" & size.Height & " pixels]"
    End Function

    ''' <summary>The size of the image that load gives, or Size.Empty where it gives none.</summary>
    Private Shared Function ImageSize(ByVal load As Func(Of Image)) As Size
        Try
            Using img = load()
                Return img.Size
            End Using
        Catch ex As Exception
            Return Size.Empty
        End Try
    End Function

    Public Function PrintNormal(ByVal Station As Integer, ByVal Data As String) As Integer
        If CanPrint() <> 0 Then Return ResultCode
        Data = Regex.Replace(Data, ChrW(27) & "\|(\d+)B",
            Function(m)
                Dim size As Size
                Return If(bitmaps.TryGetValue(CInt(m.Groups(1).Value), size), BitmapLine(size), m.Value)
            End Function)
        Return Print(Regex.Replace(Data, "[\x00-\x09\x0B\x0C\x0E-\x1F\x7F-\x9F]", Function(m) "<" & AscW(m.Value).ToString("X2") & ">"))
    End Function

    ''' <summary>Control 11 starts a transaction, 12 puts all that it kept on the paper.</summary>
    Public Function TransactionPrint(ByVal Station As Integer, ByVal Control As Integer) As Integer
        If CanPrint() <> 0 Then Return ResultCode
        Select Case Control
            Case 11
                kept.Clear()
                inTransaction = True
            Case 12
                inTransaction = False
                Print(kept.ToString())
                kept.Clear()
            Case Else
                Return Answer(106)
        End Select
        Return Answer(0)
    End Function

    ''' <summary>Drops what a transaction has kept.</summary>
    Public Function ClearOutput() As Integer
        kept.Clear()
        Return Answer(0)
    End Function

    Public Function PrintBarCode(ByVal Station As Integer, ByVal Data As String, ByVal Symbology As Integer, ByVal Height As Integer, ByVal Width As Integer, ByVal Alignment As Integer, ByVal TextPosition As Integer) As Integer
        If CanPrint() <> 0 Then Return ResultCode
        Return Print(String.Format("[barcode symbology {0} data {1} height {2} width {3} alignment {4} text {5}]", Symbology, Data, Height, Width, Alignment, TextPosition) & vbLf)
    End Function

    ''' <summary>Stores the image file as bitmap BitmapNumber; 106 where it is missing or not an image.</summary>
    Public Function SetBitmap(ByVal BitmapNumber As Integer, ByVal Station As Integer, ByVal FileName As String, ByVal Width As Integer, ByVal Alignment As Integer) As Integer
        If CanUse() <> 0 Then Return ResultCode
        Dim size = ImageSize(Function() Image.FromFile(FileName))
        If size.IsEmpty Then Return Answer(106)
        bitmaps(BitmapNumber) = size
        Return Answer(0)
    End Function

    Public Function PrintBitmap(ByVal Station As Integer, ByVal FileName As String, ByVal Width As Integer, ByVal Alignment As Integer) As Integer
        Return PrintImage(Function() Image.FromFile(FileName))
    End Function

    ''' <summary>
    ''' Prints the image whose bytes Data holds: three decimal digits a byte where BinaryConversion
    ''' is 2, else a character a byte. 106 where they are not an image.
    ''' </summary>
    Public Function PrintMemoryBitmap(ByVal Station As Integer, ByVal Data As String, ByVal Type As Integer, ByVal Width As Integer, ByVal Alignment As Integer) As Integer
        Return PrintImage(Function() Image.FromStream(New MemoryStream(Decode(Data))))
    End Function

    ''' <summary>Prints the image that load gives; 106 where it gives none.</summary>
    Private Function PrintImage(ByVal load As Func(Of Image)) As Integer
        If CanPrint() <> 0 Then Return ResultCode
        Dim size = ImageSize(load)
        If size.IsEmpty Then Return Answer(106)
        Return Print(BitmapLine(size) & vbLf)
    End Function

    Private Function Decode(ByVal data As String) As Byte()
        If BinaryConversion <> 2 Then Return Array.ConvertAll(data.ToCharArray(), Function(c) CByte(AscW(c) And 255))
        If data.Length Mod 3 <> 0 Then Throw New FormatException()
        Dim bytes(data.Length \ 3 - 1) As Byte
        For i = 0 To bytes.Length - 1
            bytes(i) = Byte.Parse(data.Substring(i * 3, 3), NumberStyles.None, CultureInfo.InvariantCulture)
        Next
        Return bytes
    End Function
End Class
