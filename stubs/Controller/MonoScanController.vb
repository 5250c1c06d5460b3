''' <summary>
''' Stand-in for the MonoScan-2000 controller, which these machines lack. It plays the device on
''' node 0: it reads the commands on standard input and writes the replies on standard output, so
''' that socat can put it behind a pseudo-terminal that the program opens as its COM port.
''' Every command ends with CR LF and starts with the node number; OST, GV, POS and GPROGSEQ
''' answer, the rest answer nothing.
''' </summary>
Module MonoScanController
    Const SerialNumber As String = "2000117"
    Const Speed As Integer = 100000                 'motor steps a second
    Const HomePosition As Integer = 0               'where the homing sequence stops

    Private FromPosition As Integer = 0
    Private ToPosition As Integer = 0
    Private Started As Date = Date.MinValue
    Private Target As Integer = 0
    Private Homing As Boolean = False

    ''' <summary>
    ''' Motor position for 200 + 10·k nm. It falls as the wavelength rises, holds 5000 at 350 nm and
    ''' 4600 at 360 nm, and its steps are uneven, as a measured grating drive's are.
    ''' </summary>
    Private Function Calibration(ByVal k As Integer) As Integer
        Dim j As Integer = k - 15
        Return 5000 - 400 * j + j * (j - 1) + (j * (j - 1) \ 2 Mod 7) * 40
    End Function

    Private Function Moving() As Boolean
        Return (Date.Now - Started).TotalSeconds * Speed < Math.Abs(ToPosition - FromPosition)
    End Function

    Private Function Position() As Integer
        If Not Moving() Then Return ToPosition
        Return FromPosition + Math.Sign(ToPosition - FromPosition) * CInt((Date.Now - Started).TotalSeconds * Speed)
    End Function

    Private Sub MoveTo(ByVal NewPosition As Integer)
        FromPosition = Position()
        ToPosition = NewPosition
        Started = Date.Now
    End Sub

    Private Sub Answer(ByVal Text As String)
        Console.Write(Text & vbCrLf)
    End Sub

    Sub Main()
        Dim Line As String = Console.ReadLine()
        While Line IsNot Nothing
            Dim Digits As Integer = 0
            While Digits < Line.Length AndAlso Char.IsDigit(Line(Digits))
                Digits += 1
            End While
            Dim Node As String = Line.Substring(0, Digits)
            Dim Command As String = Line.Substring(Digits)
            If Node = "0" Then
                Select Case True
                    Case Command = "OST"
                        Answer(If(Homing And Moving(), "1", "0"))      'bit 0: reference run active
                    Case Command = "GV"
                        Answer(If(Moving(), Speed.ToString(), "0"))
                    Case Command = "POS"
                        Answer(Position().ToString())
                    Case Command = "GPROGSEQ"
                        Answer("PROGSEQ")
                        Answer("SN " & SerialNumber)
                        For k As Integer = 0 To 90
                            Answer("C" & (200 + 10 * k) & " " & Calibration(k))
                        Next
                        Answer("END")
                    Case Command.StartsWith("LA")
                        Target = CInt(Command.Substring(2))
                    Case Command.StartsWith("LR")
                        Target = Position() + CInt(Command.Substring(2))
                    Case Command = "M"
                        Homing = False
                        MoveTo(Target)
                    Case Command = "GOHOSEQ"
                        Homing = True
                        MoveTo(HomePosition)
                End Select
            End If
            Line = Console.ReadLine()
        End While
    End Sub
End Module
