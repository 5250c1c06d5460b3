' Runs a single-window controller for a MonoScan monochromator over a serial port, with step
' buttons and a text box that move it to a chosen wavelength in nm. Form1_Load restores the window
' position, topmost flag and COM port from an XML settings file, and Form1_FormClosed saves them
' back through the same serializer. Connecting opens SerialPort1 through the shared cMonoScan
' instance, initializes the device and only then sets ComOpen and enables the controls. Each move
' goes through setPositionNM. A returned -1 counts as failure, and any other value becomes the new
' ActWavelength, so every later step starts from the last confirmed position.
Imports System.IO
Imports System.IO.Ports
Imports System.Xml
Imports System.Xml.Serialization

Public Class Form1
    Private SerialNo As String
    Private ComHandle As Integer
    Private actPosition As Integer
    ''' <summary>
    ''' Last wavelength the device reported, in nm, rounded to one decimal. Each relative step adds
    ''' its offset to this value, not to the text box contents.
    ''' </summary>
    Private ActWavelength As Double = 350
    Private Comport As String = "Com0"
    ''' <summary>
    ''' Set only after both openConnection and initialize succeed. The four step handlers do nothing
    ''' while it is False.
    ''' </summary>
    Private ComOpen As Boolean = False
    ''' <summary>
    ''' Upper and lower limits are checked before every move. From 225 nm, "10 nm shorter" asks for
    ''' 215, which is below 219.5, so nothing happens, while "1 nm shorter" asks for 224 and is
    ''' sent.
    ''' </summary>
    Private UpperLimit As Double = 900.5
    Private LowerLimit As Double = 219.5

    ''' <summary>
    ''' The one device object used by the connect, disconnect, step and interpolation handlers. It
    ''' also owns SerialPort1 after openConnection.
    ''' </summary>
    Dim Mono1 As New cMonoScan
    ''' <summary>
    ''' Stays Nothing until Form1_Load calls GetSettings, which always assigns it. FormClosed relies
    ''' on that.
    ''' </summary>
    Dim MonoSettings As MonoScanSettings

    'clean up when closed
    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The port is stored 1-based: list index 2 is saved as 3, and Form1_Load subtracts 1
        ' again.
        MonoSettings.Comport = MenuCBComport.SelectedIndex + 1      'Save Settings on close
        MonoSettings.Topmost = MenuAlwaysOnTop.Checked
        MonoSettings.Left = Me.Left
        MonoSettings.Top = Me.Top
        ' Settings are written before the port is closed, so a save error still lets the port
        ' close afterwards.
        SaveSettings(MonoSettings)
        If SerialPort1.IsOpen = True Then
            SerialPort1.Close()                                     'Close Com-Port
        End If
    End Sub

    'initialisation
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'set culture to English
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-us")
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en")
        'load setting from XML file
        GetSettings(MonoSettings)
        Me.Top = MonoSettings.Top                                   'set window location accroding to setting
        Me.Left = MonoSettings.Left
        'set Menu items
        MenuAlwaysOnTop.Checked = MonoSettings.Topmost
        Me.TopMost = MonoSettings.Topmost
        ' An entry is selected first, and then the saved one is applied, so Comport below reads a
        ' selected item.
        MenuCBComport.SelectedIndex = 0
        MenuCBComport.SelectedIndex = MonoSettings.Comport - 1
        Comport = MenuCBComport.SelectedItem                            'set COM-PORT for communication
        MenuConnect.Checked = False
        MenuDisconnet.Checked = True
        StatusConnectionStatus.Text = "NOT CONNECTED"
        StatusConnectionStatus.ForeColor = Color.Red
        ComOpen = False
        ' The form starts disconnected whatever the saved settings say. The user has to pick
        ' Connect.
        SwitchEnabledState(False)
    End Sub

    'turn Buttons on/off
    Private Sub SwitchEnabledState(ByVal EnabledState As Boolean)
        ' Disabling tbWavelength here is what keeps its Enter handler, which does not check
        ' ComOpen, from moving the device while disconnected.
        bt10nmlonger.Enabled = EnabledState
        bt10nmshorter.Enabled = EnabledState
        bt1nmlonger.Enabled = EnabledState
        bt1nmshorter.Enabled = EnabledState
        tbWavelength.Enabled = EnabledState
    End Sub

    'Toggle AlwaysOnTop-Mode
    Private Sub MenuAlwaysOnTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAlwaysOnTop.Click
        ' The window flag and the menu check are toggled separately. They stay in step only
        ' because Form1_Load set them to the same value.
        Me.TopMost = Not (Me.TopMost)
        MenuAlwaysOnTop.Checked = Not (MenuAlwaysOnTop.Checked)
    End Sub

    'press Button "10 nm shorter"
    Private Sub bt10nmshorter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt10nmshorter.Click
        Try
            ' "And" evaluates every operand, but they are all cheap comparisons. The target must
            ' lie within the limits after the 10 nm offset.
            If ComOpen = True And (ActWavelength - 10 >= LowerLimit And ActWavelength - 10 <= UpperLimit) Then
                Dim iAnswer As Double = Mono1.setPositionNM(ActWavelength - 10)
                ' A reply of 340.04 is stored as 340.0. On -1 the old value is kept, so the text
                ' box below falls back to the last good position.
                If iAnswer <> -1 Then ActWavelength = Math.Round(iAnswer, 1)
                ' Always rewritten, so a failed move shows the previous wavelength again.
                tbWavelength.Text = ActWavelength
                If iAnswer = -1 Then MsgBox("Error")
            End If
        Catch ex As Exception
            MsgBox("Error")
        End Try
    End Sub

    'press Button "1 nm shorter"
    Private Sub bt1nmshorter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt1nmshorter.Click
        Try
            If ComOpen = True And (ActWavelength - 1 >= LowerLimit And ActWavelength - 1 <= UpperLimit) Then
                Dim iAnswer As Double = Mono1.setPositionNM(ActWavelength - 1)
                If iAnswer <> -1 Then ActWavelength = Math.Round(iAnswer, 1)
                tbWavelength.Text = ActWavelength
                If iAnswer = -1 Then MsgBox("Error")
            End If
        Catch ex As Exception
            MsgBox("Error")
        End Try
    End Sub

    'press Button "1 nm longer"
    Private Sub bt1nmlonger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt1nmlonger.Click
        Try
            Dim iAnswer As Double
            ' Same pattern as the other step buttons, with a +1 nm offset.
            If ComOpen = True And (ActWavelength + 1 >= LowerLimit And ActWavelength + 1 <= UpperLimit) Then
                iAnswer = Mono1.setPositionNM(ActWavelength + 1)
                If iAnswer <> -1 Then ActWavelength = Math.Round(iAnswer, 1)
                tbWavelength.Text = ActWavelength
                If iAnswer = -1 Then MsgBox("Error")
            End If
        Catch ex As Exception
            MsgBox("Error")
        End Try
    End Sub

    'press Button "10 nm longer"
    Private Sub bt10nmlonger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt10nmlonger.Click
        Try
            Dim iAnswer As Double = -1
            ' iAnswer starts at -1, but it is only read after setPositionNM has overwritten it.
            If ComOpen = True And (ActWavelength + 10 >= LowerLimit And ActWavelength + 10 <= UpperLimit) Then
                iAnswer = Mono1.setPositionNM(ActWavelength + 10)
                If iAnswer <> -1 Then ActWavelength = Math.Round(iAnswer, 1)
                tbWavelength.Text = ActWavelength
                If iAnswer = -1 Then MsgBox("Error")
            End If
        Catch ex As Exception
            MsgBox("Error")
        End Try
    End Sub

    'Set wavelength - Textbox
    Private Sub tbWavelength_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbWavelength.KeyPress
        Dim iAnswer As Double
        Select Case e.KeyChar
            Case ControlChars.Cr                                ' ControlChars.Cr = (VK_RETURN)
                ' The thread culture is en-US, where a comma would be read as a thousands
                ' separator ("500,5" would become 5005). Replacing it lets both decimal styles be
                ' typed.
                tbWavelength.Text = tbWavelength.Text.Replace(",", ".")
                ' AndAlso stops the Convert calls when the text is not numeric, so non-numbers
                ' reach the message box instead of throwing.
                If IsNumeric(tbWavelength.Text) AndAlso Convert.ToDouble(tbWavelength.Text) >= LowerLimit AndAlso Convert.ToDouble(tbWavelength.Text) <= UpperLimit Then
                    iAnswer = Mono1.setPositionNM(Convert.ToDouble(tbWavelength.Text))
                    If iAnswer <> -1 Then ActWavelength = Math.Round(iAnswer, 1)
                    tbWavelength.Text = ActWavelength
                    If iAnswer = -1 Then MsgBox("Error")
                Else
                    MsgBox("Check wavelength input")
                End If
        End Select
        ' Only Enter is acted on. Every key, Enter included, is still passed on to the text box.
        e.Handled = False
    End Sub

    'choose COM-Port
    Private Sub MenuCBComport_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCBComport.DropDownClosed
        ' Only the field changes here. The new port takes effect at the next Connect, and it is
        ' saved on close.
        Comport = MenuCBComport.SelectedItem
    End Sub

    'Connect to Monoscan
    Private Sub MenuConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuConnect.Click
        Dim FormConnecting As New Form2()
        ' This centres the splash over the main window; Top is shifted 10 pixels lower.
        FormConnecting.Left = Me.Left + Me.Width / 2 - FormConnecting.Width / 2        'Display splash screen
        FormConnecting.Top = Me.Top + Me.Height / 2 - FormConnecting.Height / 2 + 10
        If Me.TopMost = True Then FormConnecting.TopMost = True
        FormConnecting.Show()
        ' Both forms are repainted now, because the serial calls below block the UI thread and the
        ' splash would otherwise stay blank.
        Me.Refresh()
        FormConnecting.Refresh()

        Try
            ' Disabling the main form blocks menu and button input during the blocking connect
            ' sequence. Finally turns it back on even after an exception.
            Me.Enabled = False
            Dim isConnected As Boolean = False
            SerialPort1.PortName = Comport                                      'Use the COM-Port chosen in the menu
            ' If openConnection returns False, initialize is skipped and the form stays
            ' disconnected without a message. Only exceptions reach the Catch.
            isConnected = Mono1.openConnection(SerialPort1)                     'Open connection to com-port
            If isConnected = True Then isConnected = Mono1.initialize()         'Initialize Monoscan
            If isConnected = True Then
                SwitchEnabledState(True)                                        'Enable buttons
                ComOpen = True
                MenuConnect.Checked = True                                      'Set Menu items accordingly
                MenuDisconnet.Checked = False
                StatusConnectionStatus.Text = "CONNECTED"                       'Set Status bar
                StatusConnectionStatus.ForeColor = Color.Green
                ' initialize leaves the device at 350 nm, so the steps start from there.
                ActWavelength = 350
                tbWavelength.Text = 350                                         'Default start value
            End If
        Catch e2 As Exception                                                   'Display error message
            MsgBox("An error occured while initializing" & vbCrLf & "the MonoScan-2000" & vbCrLf & vbCrLf & "Please check connections, and try again")
        Finally
            ' Runs on success, failure and exception alike, so the splash never outlives the
            ' attempt.
            FormConnecting.Hide()                                               'Hide splash screen
            FormConnecting.Dispose()                                            'Release ressources
            Me.Enabled = True
        End Try
    End Sub

    'Disconnet from Monoscan
    Private Sub MenuDisconnet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDisconnet.Click
        ' A second Disconnect, or one made before connecting, does nothing.
        If ComOpen = True Then
            Mono1.closeConnection()
            ComOpen = False
            SwitchEnabledState(False)
            MenuConnect.Checked = False
            MenuDisconnet.Checked = True
            StatusConnectionStatus.Text = "NOT CONNECTED"
            StatusConnectionStatus.ForeColor = Color.Red
        End If
    End Sub

    'Exit - Toolstripmenu
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        If ComOpen = True Then
            ' Closes through the MonoScan module using ComHandle, not through Mono1 as Disconnect
            ' does.
            MonoScan.MONO_CloseConnection(ComHandle)
            MenuConnect.Checked = False
            MenuDisconnet.Checked = False
        End If
        ' Application.Exit still raises FormClosed, so settings are saved and SerialPort1 is
        ' closed there.
        Application.Exit()
    End Sub

    Private Sub compression()
        Dim textFile As String = My.Computer.FileSystem.CurrentDirectory + "\informationen.txt"
        Dim fis As New FileStream(textFile, FileMode.Open)
        ' The upper bound is Length - 1, so the array is exactly as long as the file. An empty
        ' file gives a zero-length array.
        Dim orgData(fis.Length - 1) As Byte
        fis.Read(orgData, 0, orgData.Length)
        fis.Close()

        ' Speicherort der Komprimierung
        Dim zipFile As String = My.Computer.FileSystem.CurrentDirectory + "\informationen.zip"
        Dim fos As New FileStream(zipFile, FileMode.Create)

        ' Zip-Date erstellen 
        Dim gzDS1 As New System.IO.Compression.GZipStream(fos, System.IO.Compression.CompressionMode.Compress)
        ' The whole file is written through the gzip stream in one call. The ".zip" file holds
        ' gzip data.
        gzDS1.Write(orgData, 0, orgData.Length)

        ' Kompression beenden und Daten schreiben
        gzDS1.Flush()

        ' Datenstrom Schließen
        gzDS1.Close()
        ' Closing gzDS1 first writes the gzip trailer. The file must be complete before it is
        ' reopened for decompression below.
        fos.Close()

        'Kompression zurück in den orginalen Datenstrom (Dekompression)
        Dim gzDS2 As New System.IO.Compression.GZipStream(New FileStream(zipFile, FileMode.Open), System.IO.Compression.CompressionMode.Decompress)

        ' Dekompression des Zip-Datestroms aus informationen.zip mit dem StreamReader
        Dim sr As New System.IO.StreamReader(gzDS2)
        ' The decompressed bytes are decoded as text by StreamReader and written to
        ' dekomprimierte.txt, overwriting it (append is False).
        My.Computer.FileSystem.WriteAllText(My.Computer.FileSystem.CurrentDirectory + "\dekomprimierte.txt", sr.ReadToEnd, False)
        sr.Close()
        fis.Close()
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Select Case e.KeyChar
            Case ControlChars.Cr                                ' ControlChars.Cr = (VK_RETURN)
                ' On Enter, numeric input is passed to interpolateIncs and the result is ignored.
                ' Neither ComOpen nor the limits are checked here.
                If IsNumeric(TextBox1.Text) Then Mono1.interpolateIncs(Convert.ToDouble(TextBox1.Text))
        End Select
    End Sub

    'save settings to XML file 
    Public Sub SaveSettings(ByVal settings As MonoScanSettings)
        Dim Serializer As New XmlSerializer(GetType(MonoScanSettings))
        ' FileMode.Create truncates an existing file. The path is under the startup folder, not
        ' the current directory used by compression.
        Dim FS As New FileStream(Application.StartupPath & "\MonoScanSettings.xml", FileMode.Create, FileAccess.Write, FileShare.Read)
        Try
            Serializer.Serialize(FS, settings)
        Catch ex As Exception
            MsgBox("Exception in SaveSettings")
        End Try
        ' Reached after a caught serialization error too, so the stream is closed either way.
        FS.Close()
    End Sub

    'Get settings fron XML file
    Public Sub GetSettings(ByRef settings As MonoScanSettings)
        Dim Serializer As New XmlSerializer(GetType(MonoScanSettings))
        Dim FS As FileStream = Nothing
        Try
            FS = New FileStream(Application.StartupPath & "\MonoScanSettings.xml", FileMode.Open, FileAccess.Read, FileShare.Read)
            ' ByRef replaces the caller's variable, so Form1_Load's MonoSettings gets the
            ' deserialized object.
            settings = DirectCast(Serializer.Deserialize(FS), MonoScanSettings)
            FS.Close()
        Catch ex As Exception
            If FS IsNot Nothing Then FS.Close()
            ' Any failure, such as a missing file or malformed XML, falls back to a new
            ' MonoScanSettings, so Form1_Load always has an object to read.
            settings = New MonoScanSettings                                                 'Default settings
        End Try
    End Sub

End Class
