Imports System.IO.Ports
Imports MonoScan_2000

''' <summary>
''' cMonoScan's rules through its public calls, on the controller stand-in.
''' </summary>
<Collection("MonoScan")>
Public Class cMonoScanTests
    Implements IDisposable
    ''' <summary>
    ''' xUnit builds a new instance per test, so each test gets its own unopened port on Com3, which
    ''' Dispose closes again.
    ''' </summary>
    Private ReadOnly Port As New SerialPort(Controller.Port)
    Private ReadOnly Mono1 As New cMonoScan

    Public Sub Dispose() Implements IDisposable.Dispose
        Port.Close()
    End Sub

    Private Sub Connect()
        Assert.True(Mono1.openConnection(Port))
        ' initialize is called only after openConnection has succeeded, and both must report True.
        Assert.True(Mono1.initialize())
    End Sub

    <Fact>
    Public Sub APortAlreadyOpenIsUsed()
        ' The port is opened before openConnection, which is expected to use it rather than fail.
        Port.Open()
        Connect()
        Assert.Equal(350.0, Math.Round(Mono1.getPositionNM(), 1))
    End Sub

    <Fact>
    Public Sub WavelengthIsClampedTo200To1000()
        Connect()
        ' Requests below 200 or above 1000 nm come back as the nearest limit.
        Assert.Equal(200.0, Math.Round(Mono1.setPositionNM(150), 1))
        Assert.Equal(1000.0, Math.Round(Mono1.setPositionNM(1200), 1))
    End Sub

    <Fact>
    Public Sub PositionFor355IsTheCommentsExample()
        Connect()
        Assert.Equal(355.0, Mono1.setPositionNM(355))
        ' 355 nm lies halfway between the table's 5000 at 350 nm and 4600 at 360 nm, so linear
        ' interpolation gives 4800.
        Assert.Equal(4800, Mono1.getPositionInc())
    End Sub

    <Fact>
    Public Sub LastHalfNanometreStaysInItsInterval()
        Connect()
        Assert.Equal(249.6, Math.Round(Mono1.setPositionNM(249.6), 1))
        ' Inside 240..250 nm, where the stand-in's table holds 9652 and 9350: 9652 - 9.6 * 30.2.
        Assert.Equal(9362, Mono1.getPositionInc())
    End Sub

    <Fact>
    Public Sub ResetHomesAndReturnsTo350()
        Connect()
        Mono1.setPositionNM(500)
        Assert.True(Mono1.resetDevice())
        Assert.Equal(350.0, Math.Round(Mono1.getPositionNM(), 1))
    End Sub

    <Fact>
    Public Sub OpeningAPortWhereNothingIsThrows()
        ' Only Com3 is linked in the working folder, so Com7 names no device.
        Assert.ThrowsAny(Of Exception)(Sub() Mono1.openConnection(New SerialPort("Com7")))
    End Sub

    <Fact>
    Public Sub ClosedConnectionGivesNotOpenValues()
        Connect()
        Mono1.closeConnection()
        ' After closeConnection the calls still return, giving -1, 100000 and False in place of
        ' device values.
        Assert.Equal(-1.0, Mono1.setPositionNM(400))
        Assert.Equal(100000, Mono1.getPositionInc())
        Assert.False(Mono1.resetDevice())
    End Sub
End Class
