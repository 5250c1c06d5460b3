Imports System.IO
Imports System.Threading

''' <summary>
''' Starts the controller stand-in behind a pseudo-terminal linked as Com3 in the working folder,
''' where the program opens the ports of its menu, for all the tests of the collection.
''' </summary>
Public Class Controller
    Implements IDisposable
    Public Const Port As String = "Com3"
    Private ReadOnly Socat As Process

    Public Sub New()
        Dim Link As String = Path.Combine(Environment.CurrentDirectory, Port)
        Dim Program As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MonoScanController.exe")
        Socat = Process.Start("socat", "PTY,link=" & Link & ",raw,echo=0 EXEC:""mono " & Program & """")
        SpinWait.SpinUntil(Function() File.Exists(Link), 5000)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Socat.Kill()
    End Sub
End Class

<CollectionDefinition("MonoScan")>
Public Class MonoScanCollection
    Implements ICollectionFixture(Of Controller)
End Class
