' Drives a serially connected, node-addressed motion controller and positions it by wavelength in
' nanometres. Every command is a text line that starts with the node number and ends with CR LF,
' and each reply is read after a short sleep. openConnection must be called first, because it sets
' the open flag that every other operation checks. initialize then reads the controller's stored
' program and parses a serial number and a 91-point calibration table from it. It then runs a
' homing sequence and moves to 350 nm. setPositionNM and getPositionNM convert between nanometres
' and absolute increments through interpolateIncs and interpolateNM, which both treat table index
' k as 200 + 10·k nm.
Option Explicit On

Imports System.IO.Ports
Imports System.Windows.Forms

Public Class cMonoScan
    'Declaration================================================================

    Private Enum MCState
        ProgramActive = &H3
        ReferenceActice = &H1
    End Enum
    Private _CPort As System.IO.Ports.SerialPort
    Private _CalibrationData(90) As Integer
    Private _SerialNo As String
    ''' <summary>
    ''' Written in front of every command sent to the port.
    ''' </summary>
    Private _Node As Integer = 0
    Private _isComOpen As Boolean
    ''' <summary>
    ''' Set by openConnection and cleared by closeConnection. The device methods return early with a
    ''' failure value while it is False.
    ''' </summary>
    Private _isOpen As Boolean = False

#Region " Properties "

    Public Property Node() As Integer
        Get
            Return _Node
        End Get
        Set(ByVal Value As Integer)
            _Node = Value
        End Set
    End Property

    Public Property ComPort() As SerialPort
        Get
            Return _CPort
        End Get
        Set(ByVal Value As SerialPort)
            _CPort = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter replaces the array reference. interpolateIncs reads up to index 81, so a shorter
    ''' array makes conversions throw.
    ''' </summary>
    Public Property CalibrationData() As Integer()
        Get
            Return _CalibrationData
        End Get
        Set(ByVal Value As Integer())
            _CalibrationData = Value
        End Set
    End Property

    Public Property SerialNo() As String
        Get
            Return _SerialNo
        End Get
        Set(ByVal Value As String)
            _SerialNo = Value
        End Set
    End Property


#End Region


    ''' <summary>
    ''' Keeps a reference to the caller's port, so closing it here also closes it for the caller. If
    ''' Open throws, the exception propagates and _isOpen keeps its earlier value.
    ''' </summary>
    Public Function openConnection(ByRef Com As SerialPort) As Boolean
        _CPort = Com

        ' A port passed in already open is used as it is.
        If _CPort.IsOpen Then
        Else                  'Connection must be opened
            _CPort.Open()
        End If
        _isOpen = True
        Return True
    End Function

    Public Function closeConnection() As Boolean

        ' With no port assigned, nothing is closed and the function returns its default, False.
        If IsNothing(_CPort) Then

        Else

            _CPort.Close()
            _isOpen = False
            Return True

        End If

    End Function

    ''' <summary>
    ''' Must run after openConnection, because the nanometre conversions depend on the calibration
    ''' table it loads. The order is: read the table, send ANSW0 and V0, wait on status, move by the
    ''' status bits, home, then go to 350 nm.
    ''' </summary>
    Public Function initialize() As Boolean
        Dim status As Integer
        Dim inBuff As String
        initialize = False
        If _isOpen Then


            inBuff = String.Empty

            ' Drains buffered input so that the program dump read by getData is not mixed with
            ' older replies.
            _CPort.ReadExisting()

            initialize = getData(inBuff)

            ' This overwrites the getData result, so the function reports only whether the table
            ' parsed; without a table the device is neither homed nor moved.
            initialize = parseData(inBuff)       'Use Retreived Data from Controller to Parse and Fill Calibration Table
            If Not initialize Then Return False

            _CPort.Write(_Node & "ANSW0" & vbCrLf)  'disable ANSW Responses
            Threading.Thread.Sleep(50)
            _CPort.Write(_Node & "V0" & vbCrLf)
            Threading.Thread.Sleep(50)

            Dim busy As Boolean = True


            Dim resp As String = ""
            Dim respVal As Integer = 0

            ' Polls the status word until bits 0x1 and 0x2 are both clear, or until bit 0x100 is
            ' set. For example, a reply of 257 (0x101) ends the loop through the 0x100 check,
            ' while a reply of 1 keeps polling.
            Do
                Windows.Forms.Application.DoEvents()
                _CPort.Write(_Node & "OST" & vbCrLf)
                Threading.Thread.Sleep(50)

                resp = _CPort.ReadLine()

                ' ReadLine waits for a full line, and a non-numeric reply makes Convert.ToInt32
                ' throw.
                respVal = Convert.ToInt32(resp)

                If ((respVal And MCState.ReferenceActice) = MCState.ReferenceActice) Or ((respVal And &H2) = &H2) Then

                    busy = True

                Else

                    busy = False

                    Exit Do

                End If

                If ((respVal And &H100) = &H100) Then

                    busy = False

                End If

            Loop Until busy = False



            _CPort.Write(_Node & "OST" & vbCrLf)
            Threading.Thread.Sleep(50)
            status = Convert.ToInt32(_CPort.ReadLine)

            _CPort.Write(_Node & "V0" & vbCrLf)
            Threading.Thread.Sleep(100)
            ' Bits 0x100 and 0x200 each trigger a relative move of 10000 increments: negative for
            ' 0x100, positive for 0x200. Each move is sent as a relative target followed by M.
            If ((status And &H100) = &H100) Then
                _CPort.Write(_Node & "LR" & -10000 & vbCrLf & _Node & "M" & vbCrLf)
            End If
            If ((status And &H200) = &H200) Then
                _CPort.Write(_Node & "LR" & 10000 & vbCrLf & _Node & "M" & vbCrLf)
            End If


            ' The 1 s pause gives those moves time before the homing sequence starts, because
            ' their completion is not polled.
            Threading.Thread.Sleep(1000)
            _CPort.Write(_Node & "GOHOSEQ" & vbCrLf)
            Threading.Thread.Sleep(200)
            ' Uses the same exit rule as the first loop, but drains stale input before each query.
            Do
                Application.DoEvents()
                resp = _CPort.ReadExisting()
                _CPort.Write(_Node & "OST" & vbCrLf)
                Threading.Thread.Sleep(50)

                resp = _CPort.ReadLine()

                respVal = Convert.ToInt32(resp)

                If ((respVal And MCState.ReferenceActice) = MCState.ReferenceActice) Or ((respVal And &H2) = &H2) Then

                    busy = True

                Else

                    busy = False

                    Exit Do

                End If

                If ((respVal And &H100) = &H100) Then

                    busy = False

                End If


            Loop Until busy = False

        End If
        ' Also reached when the port is closed. In that case setPositionNM returns -1 at once and
        ' the function returns the False set at the start; otherwise it returns the True left by
        ' parseData.
        Threading.Thread.Sleep(200)
        setPositionNM(350)
        Threading.Thread.Sleep(1000)
    End Function

    ''' <summary>
    ''' Reruns the whole initialize sequence, so the table is reread and the device homed again.
    ''' </summary>
    Public Function resetDevice() As Boolean
        If _isOpen = True Then
            Return initialize()
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the position the controller reports after the move, converted back to nm. Rounding
    ''' in both conversions can make this differ slightly from the request.
    ''' </summary>
    Public Function setPositionNM(ByVal Wavelength As Double) As Double
        If Not _isOpen Then Return -1
        Dim AbsPos As Integer = 0             'Used to pass and recieve Absolute Positions

        If Wavelength < 200 Then
            Wavelength = 200
        End If

        If Wavelength > 1000 Then
            Wavelength = 1000
        End If

        AbsPos = interpolateIncs(Wavelength)
        _CPort.Write(_Node & "LA" & AbsPos & vbCrLf & _Node & "M" & vbCrLf)

        Dim stat As Integer = 0

        Threading.Thread.Sleep(200)
        ' The loop has no limit and ends only when GV answers 0.
        Do
            _CPort.ReadExisting()
            _CPort.Write(_Node & "GV" & vbCrLf)

            Threading.Thread.Sleep(50)


            stat = Convert.ToInt32(_CPort.ReadLine)

        Loop Until stat = 0

        _CPort.ReadExisting()
        _CPort.Write(_Node & "POS" & vbCrLf)
        Threading.Thread.Sleep(50)

        AbsPos = Convert.ToInt32(_CPort.ReadLine)

        Return interpolateNM(AbsPos)
    End Function


    ''' <summary>
    ''' Reads POS once and converts it through the calibration table; returns -1 when the port is
    ''' closed.
    ''' </summary>
    Public Function getPositionNM() As Double
        If Not _isOpen Then Return -1

        Dim newAbsPos As Integer = 0
        _CPort.Write(_Node & "POS" & vbCrLf)
        Threading.Thread.Sleep(50)

        newAbsPos = Convert.ToInt32(_CPort.ReadLine)

        Return interpolateNM(newAbsPos)
    End Function

    ''' <summary>
    ''' Sends the raw increment target and M without waiting for the move. The closed-port value is
    ''' 100000.
    ''' </summary>
    Public Function setPositionInc(ByVal AbsPosition As Integer) As Integer
        If _isOpen Then
            _CPort.Write(_Node & "LA" & AbsPosition & vbCrLf & _Node & "M" & vbCrLf)

        Else
            Return 100000
        End If
    End Function

    Public Function getPositionInc() As Integer
        Dim newPos As String

        ' Callers must tell this closed-port value of 100000 apart from a real position.
        If Not _isOpen Then Return 100000

        _CPort.Write(_Node & "POS" & vbCrLf)
        Threading.Thread.Sleep(50)

        newPos = _CPort.ReadLine()

        Return Convert.ToInt32(newPos)

    End Function

    Private Function parseData(ByVal CompProgram As String) As Boolean

        If Not _isOpen Then Return False

        Dim Lines As Object = Split(CompProgram, Chr(13))       'Split up the Recieved Restore program, Each Line on separate Array
        Dim Current As Object
        Dim i As Integer
        ' Fewer than 93 pieces means the dump is incomplete, and the existing table is left
        ' untouched.
        If Lines.length < 93 Then                               'Check that the two enclosing lines are there
            Return False
        End If

        'Serial Number First, Then Calibration Table
        Current = Split(Lines(1), " ")
        _SerialNo = "0" & Current(1)               'Set Serial Number in program memory

        For i = 2 To 92

            Current = Split(Lines(i), " ")
            ' The string token is converted to Integer implicitly. A non-numeric token throws,
            ' leaving the earlier entries already overwritten.
            _CalibrationData(i - 2) = Current(1)


        Next

        Return True

    End Function

    ''' <summary>
    ''' Waits a fixed 2 s and takes whatever has arrived, so a slower dump yields fewer lines, which
    ''' parseData rejects. Returns True whenever the port is open.
    ''' </summary>
    Private Function getData(ByRef Program As String) As Boolean
        If Not _isOpen Then Return False

        _CPort.Write(_Node & "GPROGSEQ" & vbCrLf)
        Threading.Thread.Sleep(2000)
        Program = _CPort.ReadExisting()
        Return True

    End Function

    ''' <summary>
    ''' Finds the segment k where entry k ≥ Pos &gt; entry k+1, so it expects values to fall as the
    ''' index rises. It then interpolates linearly inside that 10 nm segment.
    ''' </summary>
    Private Function interpolateNM(ByVal Pos As Integer) As Double
        If Not _isOpen Then Return -1
        Dim k As Integer
        Dim i As Integer = 0
        Dim locIndex As Integer = 0
        For k = 0 To _CalibrationData.Length - 2   'CalibrationTable Forward [200nm to 1000nm]
            ' Equal neighbours form a flat segment, which is skipped. The exception is past index
            ' 50, where a position at or below that segment selects it.
            If _CalibrationData(k) = _CalibrationData(k + 1) Then
                If Pos <= _CalibrationData(k) And k > 50 Then
                    locIndex = k
                    Exit For

                Else
                    Continue For
                End If
            End If

            If Pos <= _CalibrationData(k) And Pos > _CalibrationData(k + 1) Then
                locIndex = k
                Exit For
            End If

        Next

        ' If no segment matched, locIndex stays 0 and the result is extrapolated from the 200 nm
        ' point.
        Dim incBetw As Integer = _CalibrationData(locIndex + 1) - _CalibrationData(locIndex) 'Determine Absolute Increments between Calibration Table Points
        Dim incPn As Double

        ' A flat segment gives incPn 0, so every position in it maps to its start wavelength.
        If incBetw = 0 Then
            incPn = 0
        Else
            incPn = 10 / incBetw                                          'Determine nm per Increment
        End If

        Dim lastNMPos As Integer = 200 + ((locIndex) * 10)                'Absolute Nanometer Position of last Recorded Calibration Point (locIndex)
        Dim incOff As Integer = 0
        incOff = Pos - _CalibrationData(locIndex)                          'Determine the Offset from Last Recorded Calibration Point
        ' Example: entries 3 and 4 of 5000 and 4000 with Pos 4500 give k 3, incBetw -1000, incPn
        ' -0.01 and incOff -500. The result is 230 + 5 = 235 nm.
        Return lastNMPos + (incOff * incPn)


    End Function

    ''' <summary>
    ''' The inverse of interpolateNM: picks the 10 nm segment at or below the wavelength and moves
    ''' linearly between its two table entries. At 1000 nm the index is 80 with an offset of 0,
    ''' which returns entry 80.
    ''' </summary>
    Public Function interpolateIncs(ByVal Wavelength As Double) As Integer

        If _isOpen = False Then Return 100000

        If Wavelength < 200 Then
            Wavelength = 200
        End If

        If Wavelength > 1000 Then
            Wavelength = 1000
        End If
        Dim locIndex As Integer = 0

        ' Int drops the fraction before the integer division, so 209.6 nm gives index 0 and an
        ' offset of 9.6 nm.
        locIndex = Int(Wavelength - 200) \ 10



        Dim newPos As Integer = 0
        newPos = _CalibrationData(locIndex)                  'Absolute Position of last Recorded Calibration Point (locIndex)

        Dim incBetw As Double = 1

        incBetw = _CalibrationData(locIndex + 1) - _CalibrationData(locIndex)                'Determine Absolute Increments between Calibration Table Points
        Dim incPn As Double
        ' A flat segment gives incBetw 0, so incPn becomes infinity and the offset term works out
        ' to 0, returning the segment start.
        incPn = 10 / incBetw                                                                 'Determine nanometer/increment

        Dim nmOffset As Double = 0

        nmOffset = Wavelength - (locIndex * 10) - 200                 'NM Offset from previously recorded calibration point

        Dim incOff As Integer = 0
        ' Example with the same entries: 235 nm gives index 3, offset 5, incPn -0.01, incOff -500
        ' and position 4500. The Double result is rounded to the nearest integer on assignment.
        incOff = nmOffset / incPn                                  'Convert NM Offset from Prev. Calb. point to Absolute Position Increments
        newPos = newPos + incOff

        Return newPos


    End Function

    ''' <summary>
    ''' Sends only the target without M, so no move command follows. The closed-port value is the
    ''' same as in setPositionInc.
    ''' </summary>
    Private Function setAbsPosition(ByVal AbsPosition As Integer) As Integer
        If _isOpen Then
            _CPort.Write(_Node & "LA" & AbsPosition & vbCrLf)

        Else
            Return 100000
        End If
    End Function

    Private Function getAbsPosition() As Integer
        Dim newPos As String

        If Not _isOpen Then Return 100000

        _CPort.Write(_Node & "POS" & vbCrLf)
        Threading.Thread.Sleep(50)

        newPos = _CPort.ReadLine()

        Return Convert.ToInt32(newPos)

    End Function

    Public Sub New()
        _Node = 0
    End Sub

    ''' <summary>
    ''' Sets the node number that is written before every command.
    ''' </summary>
    Public Sub New(ByVal Node As Integer)
        _Node = Node

    End Sub
End Class
