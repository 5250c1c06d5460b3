' Declares entry points in the native MonoScandrv.dll, so the program can open a port, move a
' device node by wavelength or raw position, run a reference sequence and poll the node's status.
' The integer that MONO_OpenConnection returns is passed as the handle to each later call,
' including MONO_CloseConnection. Each per-node call also takes a Node number.
Imports System.Runtime.InteropServices

Module MonoScan
    ''' <summary>
    ''' PortName is marshalled as an ANSI string by default, and the returned integer is the handle
    ''' that every later call expects.
    ''' </summary>
    <DllImport("MonoScandrv.dll", EntryPoint:="MONO_OpenConnection")> _
    Public Function MONO_OpenConnection(ByVal PortName As String) As Integer
    End Function

    <DllImport("MonoScandrv.dll", EntryPoint:="MONO_CloseConnection")> _
    Public Function MONO_CloseConnection(ByVal PortHandle As Integer) As Short
    End Function

    ''' <summary>
    ''' CalibrationData is passed by reference, so the native function gets the variable's address
    ''' rather than a copy of its value.
    ''' </summary>
    <DllImport("MonoScandrv.dll", EntryPoint:="MONO_SetWavelength")> _
    Public Function MONO_SetWavelength(ByVal PortHandle As Integer, _
                                       ByVal Node As Short, _
                                       ByVal WavelengthInNm As Double, _
                                       ByRef CalibrationData As Integer) As Short
    End Function

    <DllImport("MonoScandrv.dll", EntryPoint:="MONO_GetWavelength")> _
    Public Function MONO_GetWavelength(ByVal PortHandle As Integer, _
                                       ByVal Node As Short, _
                                       ByRef CalibrationData As Integer) As Double
    End Function

    ''' <summary>
    ''' Long is 64-bit in VB.NET, so Serialnumber is an 8-byte slot passed by reference, as
    ''' CalDataPointer is.
    ''' </summary>
    Public Declare Function MONO_GetDeviceData Lib "MonoScandrv.dll" _
                                               (ByVal Handle As Integer, _
                                                ByRef CalDataPointer As Integer, _
                                                ByRef Serialnumber As Long) As Short


    <DllImport("MonoScandrv.dll", EntryPoint:="MONO_RunReferenceSequence")> _
    Public Function MONO_RunReferenceSequence(ByVal PortHandle As Integer, _
                                              ByVal Node As Short) As Short
    End Function

    ''' <summary>
    ''' Position is a VB.NET Long, so it is marshalled as a 64-bit value.
    ''' </summary>
    <DllImport("MonoScandrv.dll", EntryPoint:="MONO_SetPosition")> _
    Public Function MONO_SetPosition(ByVal PortHandle As Integer, _
                                     ByVal Node As Short, _
                                     ByVal Position As Long) As Short
    End Function

    <DllImport("MonoScandrv.dll", EntryPoint:="MONO_GetPosition")> _
    Public Function MONO_GetPosition(ByVal PortHandle As Integer, _
                                     ByVal Node As Short) As Long
    End Function

    <DllImport("MonoScandrv.dll", EntryPoint:="MONO_HomingRunActive")> _
    Public Function MONO_HomingRunActive(ByVal PortHandle As Integer, _
                                         ByVal Node As Short) As Short
    End Function

    <DllImport("MonoScandrv.dll", EntryPoint:="MONO_PositionReached")> _
    Public Function MONO_PositionReached(ByVal PortHandle As Integer, _
                                         ByVal Node As Short) As Short
    End Function

End Module
