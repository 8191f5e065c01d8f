' Stand-in for the OPOS CashDrawer control object and its drawer, a Windows COM part that can't be
' had here. The drawer is open while the file CashDrawer.<LDN>.open exists in the folder that was
' current at Open; a person shuts it by deleting that file.
Public Class OPOSCashDrawer
    Inherits OPOSControl

    Public Sub New()
        MyBase.New("CashDrawer", ".open")
    End Sub

    ''' <summary>This drawer reports whether it is open or shut.</summary>
    Public ReadOnly Property CapStatus As Boolean = True

    Public Function OpenDrawer() As Integer
        If CanUse() <> 0 Then Return ResultCode
        File.WriteAllText(DeviceFile, "")
        Return Answer(0)
    End Function

    ''' <summary>
    ''' Returns once the drawer is shut. While it stays open past BeepTimeout ms, it beeps every
    ''' BeepDelay ms by writing a line to standard output.
    ''' </summary>
    Public Function WaitForDrawerClose(ByVal BeepTimeout As Integer, ByVal BeepFrequency As Integer, ByVal BeepDuration As Integer, ByVal BeepDelay As Integer) As Integer
        If CanUse() <> 0 Then Return ResultCode
        Dim watch = Stopwatch.StartNew()
        Dim nextBeep As Long = BeepTimeout
        While File.Exists(DeviceFile)
            If watch.ElapsedMilliseconds >= nextBeep Then
                Console.WriteLine("beep {0} Hz {1} ms", BeepFrequency, BeepDuration)
                nextBeep += BeepDelay
            End If
            Thread.Sleep(50)
        End While
        Return Answer(0)
    End Function
End Class
