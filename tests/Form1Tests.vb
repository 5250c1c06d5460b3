Imports System.IO
Imports System.Reflection
Imports System.Xml.Serialization
Imports MonoScan_2000

''' <summary>
''' The jobs of the main window, as a user does them, on the controller stand-in.
''' </summary>
<Collection("MonoScan")>
Public Class Form1Tests
    Implements IDisposable
    ''' <summary>
    ''' Kept beside the executable rather than in the working folder, so it is the same file
    ''' whichever folder a test switches to.
    ''' </summary>
    Private ReadOnly SettingsFile As String = Path.Combine(Application.StartupPath, "MonoScanSettings.xml")
    ''' <summary>
    ''' Captured before any test changes the working folder. Dispose restores it because the Com3
    ''' link lives in this folder.
    ''' </summary>
    Private ReadOnly Folder As String = Environment.CurrentDirectory
    ''' <summary>
    ''' Every window made by Start, so Dispose can clean up each one.
    ''' </summary>
    Private ReadOnly Forms As New List(Of Form1)

    Public Sub New()
        ' Each test starts from the defaults. File.Delete does not throw when the file is absent.
        File.Delete(SettingsFile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = Folder
        For Each Form As Form1 In Forms
            ' The port is closed before Dispose so the pseudo-terminal is free for the next test's
            ' connection.
            If Form.SerialPort1.IsOpen Then Form.SerialPort1.Close()
            Form.Dispose()
        Next
        ' Closing a window writes this file, as the settings test relies on, so it is removed once
        ' all windows are gone.
        File.Delete(SettingsFile)
    End Sub

    Private Function Start() As Form1
        Dim Form As New Form1
        Forms.Add(Form)
        ' Show raises Load, which the tests expect to have applied any settings file before they
        ' read the window.
        Form.Show()
        Return Form
    End Function

    ' Raises a control's event as Windows Forms does, through its protected On... method.
    Private Shared Sub Raise(ByVal Target As Object, ByVal Method As String, ByVal e As EventArgs)
        ' GetMethod with NonPublic and Instance also finds protected On... methods inherited from
        ' base controls. e is passed as the single argument.
        Target.GetType().GetMethod(Method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, {e})
    End Sub

    Private Function Connect(Optional ByVal Form As Form1 = Nothing) As Form1
        If Form Is Nothing Then Form = Start()
        Form.MenuCBComport.SelectedItem = Controller.Port
        ' Setting SelectedItem from code raises no DropDownClosed, so the event that ends a user's
        ' choice is raised by hand before Connect is clicked.
        Raise(Form.MenuCBComport, "OnDropDownClosed", EventArgs.Empty)
        Form.MenuConnect.PerformClick()
        Return Form
    End Function

    Private Shared Sub Type(ByVal Form As Form1, ByVal Text As String)
        Form.tbWavelength.Text = Text
        ' The carriage return stands for the user's Enter, which the tests treat as committing the
        ' typed value.
        Raise(Form.tbWavelength, "OnKeyPress", New KeyPressEventArgs(ControlChars.Cr))
    End Sub

    ' Runs Action and answers the message box it shows with OK, as the user does; tells whether one
    ' was shown.
    Private Shared Function MessageShown(ByVal Action As Action) As Boolean
        Dim Shown As Boolean = False
        ' A Windows Forms timer ticks from the message loop, which keeps running while Action
        ' waits in a modal dialog, so the handler can close it. If Action shows none, the Using
        ' block stops the timer when Action returns and Shown stays False.
        Using Answer As New Timer With {.Interval = 200}
            AddHandler Answer.Tick, Sub()
                                        For Each Open As Form In Application.OpenForms
                                            If Open.Modal Then
                                                Shown = True
                                                Open.Close()
                                                Exit For
                                            End If
                                        Next
                                    End Sub
            Answer.Start()
            Action()
        End Using
        Return Shown
    End Function

    Private Shared Sub AssertConnected(ByVal Form As Form1, ByVal Connected As Boolean)
        ' The connected state is checked in two places: the status text, and the enabled state of
        ' the four step buttons and the wavelength box together.
        Assert.Equal(If(Connected, "CONNECTED", "NOT CONNECTED"), Form.StatusConnectionStatus.Text)
        For Each Control As Control In {Form.bt10nmshorter, Form.bt1nmshorter, Form.bt1nmlonger, Form.bt10nmlonger, Form.tbWavelength}
            Assert.Equal(Connected, Control.Enabled)
        Next
    End Sub

    <Fact>
    Public Sub StartsWithDefaultsOrTheSettingsFile()
        Dim Form As Form1 = Start()
        ' With no settings file, the defaults are Com1, not topmost, at 100,100.
        Assert.Equal("Com1", Form.MenuCBComport.SelectedItem)
        Assert.False(Form.TopMost)
        Assert.Equal(New Point(100, 100), Form.Location)
        AssertConnected(Form, False)

        Using Stream As New FileStream(SettingsFile, FileMode.Create)
            ' Comport is stored as a number, and 3 is expected back as the menu item Com3.
            Dim Saved As New MonoScanSettings With {.Comport = 3, .Topmost = True, .Left = 40, .Top = 60}
            Call New XmlSerializer(GetType(MonoScanSettings)).Serialize(Stream, Saved)
        End Using
        Form = Start()
        Assert.Equal("Com3", Form.MenuCBComport.SelectedItem)
        Assert.True(Form.TopMost And Form.MenuAlwaysOnTop.Checked)
        Assert.Equal(New Point(40, 60), Form.Location)
        AssertConnected(Form, False)
    End Sub

    <Fact>
    Public Sub SettingsAreSavedOnClosingAndRestoredWhateverTheWorkingFolder()
        ' The working folder moves to the temp folder before the window opens. The second Start
        ' must still find what Close saved.
        Environment.CurrentDirectory = Path.GetTempPath()
        Dim Form As Form1 = Start()
        Form.MenuCBComport.SelectedItem = "Com5"
        Form.MenuAlwaysOnTop.PerformClick()
        Form.Location = New Point(70, 80)
        Form.Close()

        Form = Start()
        Assert.Equal("Com5", Form.MenuCBComport.SelectedItem)
        Assert.True(Form.TopMost)
        Assert.Equal(New Point(70, 80), Form.Location)
    End Sub

    <Fact>
    Public Sub AlwaysOnTopTogglesTheWindowAndTheMenuCheck()
        Dim Form As Form1 = Start()
        Form.MenuAlwaysOnTop.PerformClick()
        Assert.True(Form.TopMost And Form.MenuAlwaysOnTop.Checked)
        Form.MenuAlwaysOnTop.PerformClick()
        Assert.False(Form.TopMost Or Form.MenuAlwaysOnTop.Checked)
    End Sub

    <Fact>
    Public Sub ConnectOnTheChosenPortReaches350()
        Dim Form As Form1 = Connect()
        AssertConnected(Form, True)
        ' The box reads 350 right after connecting, before any wavelength is typed.
        Assert.Equal("350", Form.tbWavelength.Text)
    End Sub

    <Fact>
    Public Sub StepButtonsMoveByTheirStep()
        Dim Form As Form1 = Connect()
        Form.bt10nmlonger.PerformClick()
        Assert.Equal("360", Form.tbWavelength.Text)
        Form.bt1nmlonger.PerformClick()
        Assert.Equal("361", Form.tbWavelength.Text)
        Form.bt1nmshorter.PerformClick()
        Assert.Equal("360", Form.tbWavelength.Text)
        Form.bt10nmshorter.PerformClick()
        Assert.Equal("350", Form.tbWavelength.Text)
    End Sub

    <Fact>
    Public Sub StepOutOfTheLimitsIsRefused()
        Dim Form As Form1 = Connect()
        Type(Form, "225")
        ' 225 − 10 = 215 lies below the lower limit 219.5, so the step is refused and the text
        ' stays. 225 + 1 = 226 is allowed.
        Form.bt10nmshorter.PerformClick()
        Assert.Equal("225", Form.tbWavelength.Text)
        Form.bt1nmlonger.PerformClick()
        Assert.Equal("226", Form.tbWavelength.Text)
    End Sub

    <Fact>
    Public Sub TypedWavelengthWithACommaIsReached()
        Dim Form As Form1 = Connect()
        Type(Form, "512,3")
        ' The comma is taken as a decimal separator, and the box shows the reached value with a
        ' point.
        Assert.Equal("512.3", Form.tbWavelength.Text)

        ' Outside 219.5..900.5 the wavelength is refused and the device stays where it is.
        Assert.True(MessageShown(Sub() Type(Form, "150")))
        ' Stepping from 512.3 to 513.3 shows that the refused 150 left the position where it was.
        Form.bt1nmlonger.PerformClick()
        Assert.Equal("513.3", Form.tbWavelength.Text)
    End Sub

    <Fact>
    Public Sub EnterWithNoNumberInTheSecondBoxIsIgnored()
        Dim Form As Form1 = Start()
        Form.TextBox1.Text = ""
        ' There is no assertion: the test passes as long as Enter on an empty box throws nothing.
        Raise(Form.TextBox1, "OnKeyPress", New KeyPressEventArgs(ControlChars.Cr))
    End Sub

    <Fact>
    Public Sub DisconnectReturnsToNotConnected()
        Dim Form As Form1 = Connect()
        Form.MenuDisconnet.PerformClick()
        AssertConnected(Form, False)
        Assert.False(Form.SerialPort1.IsOpen)
    End Sub

    <Fact>
    Public Sub StepAfterAReconnectStartsFrom350()
        Dim Form As Form1 = Connect()
        Type(Form, "500")
        Form.MenuDisconnet.PerformClick()
        Connect(Form)
        Form.bt1nmlonger.PerformClick()
        ' The result is 351 rather than 501, because the reconnect brings the device back to 350
        ' and the step starts from there.
        Assert.Equal("351", Form.tbWavelength.Text)
    End Sub

    <Fact>
    Public Sub ExitWhileConnectedClosesTheDriver()
        Dim Form As Form1 = Connect()
        Form.ExitToolStripMenuItem.PerformClick()
        Assert.False(Form.Visible)
    End Sub
End Class
