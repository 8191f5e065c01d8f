' Stand-in for the OPOS control objects and the devices behind them, which are Windows COM parts
' that can't be had here. This is what the printer and the drawer share: the registered devices,
' read from POS.Devices.txt beside the program, the open, claimed and enabled states, and the
' result codes (UPOS numbers) that every method answers and leaves in ResultCode.
Public MustInherit Class OPOSControl
    Private ReadOnly deviceClass As String
    Private ReadOnly fileExtension As String
    Private opened As Boolean
    Private claimed As Boolean
    Private enabled As Boolean
    Private _resultCode As Integer

    ''' <summary>The words of the device's line in POS.Devices.txt: its class, its LDN and what follows.</summary>
    Protected Registration As String()

    ''' <summary>The file that stands for the device in the folder that was current at Open.</summary>
    Protected DeviceFile As String

    Protected Sub New(ByVal deviceClass As String, ByVal fileExtension As String)
        Me.deviceClass = deviceClass
        Me.fileExtension = fileExtension
    End Sub

    Public ReadOnly Property ResultCode As Integer
        Get
            Return _resultCode
        End Get
    End Property

    Protected Function Answer(ByVal code As Integer) As Integer
        _resultCode = code
        Return code
    End Function

    ''' <summary>0 when the device is open, claimed and enabled, else 101, 103 or 105.</summary>
    Protected Function CanUse() As Integer
        If Not opened Then Return Answer(101)
        If Not claimed Then Return Answer(103)
        If Not enabled Then Return Answer(105)
        Return Answer(0)
    End Function

    ''' <summary>Opens the device registered under this LDN for its class; 109 when there is none.</summary>
    Public Function Open(ByVal DeviceName As String) As Integer
        For Each line In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "POS.Devices.txt"))
            Dim words = line.Split(New Char() {}, StringSplitOptions.RemoveEmptyEntries)
            If words.Length >= 2 AndAlso words(0) = deviceClass AndAlso words(1) = DeviceName Then
                Registration = words
                DeviceFile = Path.GetFullPath(deviceClass & "." & DeviceName & fileExtension)
                opened = True
                Return Answer(0)
            End If
        Next
        Return Answer(109)
    End Function

    Public Function ClaimDevice(ByVal Timeout As Integer) As Integer
        If Not opened Then Return Answer(101)
        claimed = True
        Return Answer(0)
    End Function

    Public Property DeviceEnabled As Boolean
        Get
            Return enabled
        End Get
        Set(ByVal value As Boolean)
            If Not opened Then
                Answer(101)
            ElseIf Not claimed Then
                Answer(103)
            Else
                enabled = value
                Answer(0)
                If value Then OnEnable()
            End If
        End Set
    End Property

    ''' <summary>What the device does when it is enabled.</summary>
    Protected Overridable Sub OnEnable()
    End Sub

    Public Function ReleaseDevice() As Integer
        If Not opened Then Return Answer(101)
        If Not claimed Then Return Answer(103)
        claimed = False
        enabled = False
        Return Answer(0)
    End Function

    Public Function Close() As Integer
        If Not opened Then Return Answer(101)
        opened = False
        claimed = False
        enabled = False
        Return Answer(0)
    End Function
End Class
