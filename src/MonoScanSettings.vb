''' <summary>
''' Holds the COM port number, the topmost flag and the window position as plain get/set properties
''' with no validation. It starts at port 1, not topmost, with the window at 100,100.
''' </summary>
Public Class MonoScanSettings
    ''' <summary>
    ''' These defaults hold until a setter runs, and Comport accepts any integer, including zero or
    ''' a negative number.
    ''' </summary>
    Private _Comport As Integer = 1
    Private _Topmost As Boolean = False
    Private _Left As Integer = 100
    Private _Top As Integer = 100

    Public Property Comport() As Integer
        Get
            Return _Comport
        End Get
        Set(ByVal Value As Integer)
            _Comport = Value
        End Set
    End Property

    Public Property Topmost() As Boolean
        Get
            Return _Topmost
        End Get
        Set(ByVal Value As Boolean)
            _Topmost = Value
        End Set
    End Property

    Public Property Left() As Integer
        Get
            Return _Left
        End Get
        Set(ByVal Value As Integer)
            _Left = Value
        End Set
    End Property

    Public Property Top() As Integer
        Get
            Return _Top
        End Get
        Set(ByVal Value As Integer)
            _Top = Value
        End Set
    End Property


End Class
