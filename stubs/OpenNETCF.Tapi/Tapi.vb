' Stand-in for OpenNETCF.Tapi, the phone's telephony (TAPI) wrapper, which no registry serves.
' It holds only what ModTapi calls. The device has a few line devices, one of them the
' "Cellular Line"; each call that changes the device (flight mode or radio on, registration)
' writes one line to the console.

Public Enum LINEMEDIAMODE
    LINEMEDIAMODE_INTERACTIVEVOICE = &H4
End Enum

<Flags()> Public Enum LINECALLPRIVILEGE
    LINECALLPRIVILEGE_MONITOR = &H2
    LINECALLPRIVILEGE_OWNER = &H4
End Enum

Public Enum LINEEQUIPSTATE
    LINEEQUIPSTATE_MINIMUM = 1
    LINEEQUIPSTATE_FULL = 5
End Enum

Public Class TapiException
    Inherits Exception
End Class

''' <summary>
''' The device's line devices and the open lines, shared by every Tapi session.
''' </summary>
Friend Module Device
    Friend ReadOnly LineNames() As String = {"Hayes Compatible on COM1:", "Cellular Line", "IrDA Line"}
    Friend ReadOnly OpenLines As New Dictionary(Of IntPtr, Integer)
    Friend NextHandle As Integer = &H1000
End Module

Public Class Tapi
    Private m_hLineApp As IntPtr = IntPtr.Zero

    Public ReadOnly Property hLineApp() As IntPtr
        Get
            Return m_hLineApp
        End Get
    End Property

    Public ReadOnly Property NumDevices() As Integer
        Get
            Return LineNames.Length
        End Get
    End Property

    Public Sub Initialize()
        NextHandle += 1
        m_hLineApp = New IntPtr(NextHandle)
    End Sub

    ''' <summary>
    ''' Every line device speaks TAPI 2.0.
    ''' </summary>
    Public Function NegotiateVersion(ByVal deviceID As Integer) As Integer
        Return &H20000
    End Function

    Public Function CreateLine(ByVal deviceID As Integer, ByVal mediaMode As LINEMEDIAMODE, ByVal privileges As LINECALLPRIVILEGE) As Line
        NextHandle += 1
        Dim hLine As New IntPtr(NextHandle)
        OpenLines(hLine) = deviceID
        Return New Line(hLine)
    End Function

    Public Sub Shutdown()
        m_hLineApp = IntPtr.Zero
    End Sub
End Class

Public Class Line
    Implements IDisposable
    Private m_hLine As IntPtr

    Friend Sub New(ByVal hLine As IntPtr)
        m_hLine = hLine
    End Sub

    Public ReadOnly Property hLine() As IntPtr
        Get
            Return m_hLine
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        OpenLines.Remove(m_hLine)
    End Sub
End Class

''' <summary>
''' The device capabilities buffer: dwTotalSize at offset 0, dwLineNameSize at 32
''' and dwLineNameOffset at 36, as in TAPI; the name is Unicode.
''' </summary>
Public Class LINEDEVCAPS
    Public Data() As Byte
    Public LineName As String = ""

    Public Sub New(ByVal size As Integer)
        Data = New Byte(size - 1) {}
    End Sub

    Public Sub Store()
        BitConverter.GetBytes(Data.Length).CopyTo(Data, 0)
    End Sub

    Public Sub Load()
        Dim size As Integer = BitConverter.ToInt32(Data, 32)
        Dim offset As Integer = BitConverter.ToInt32(Data, 36)
        LineName = Text.Encoding.Unicode.GetString(Data, offset, size).TrimEnd(ChrW(0))
    End Sub
End Class

Public Class NativeTapi
    Private Const LINEDEVCAPS_FIXEDSIZE As Integer = 40

    ''' <summary>
    ''' Writes the device's line name into the caller's buffer; 0 on success, as TAPI returns.
    ''' </summary>
    Public Shared Function lineGetDevCaps(ByVal hLineApp As IntPtr, ByVal dwDeviceID As Integer, ByVal dwAPIVersion As Integer, ByVal dwExtVersion As Integer, ByVal lpLineDevCaps() As Byte) As Integer
        Dim name() As Byte = Text.Encoding.Unicode.GetBytes(LineNames(dwDeviceID) & ChrW(0))
        BitConverter.GetBytes(name.Length).CopyTo(lpLineDevCaps, 32)
        BitConverter.GetBytes(LINEDEVCAPS_FIXEDSIZE).CopyTo(lpLineDevCaps, 36)
        name.CopyTo(lpLineDevCaps, LINEDEVCAPS_FIXEDSIZE)
        Return 0
    End Function
End Class

''' <summary>
''' The cellular line's extended calls.
''' </summary>
Public Class CellTSP
    Public Shared Function lineSetEquipmentState(ByVal hLine As IntPtr, ByVal dwState As Integer) As Integer
        Console.WriteLine("TAPI: " & LineNames(OpenLines(hLine)) & " equipment state " & CType(dwState, LINEEQUIPSTATE).ToString())
        Return 0
    End Function

    Public Shared Function lineRegister(ByVal hLine As IntPtr, ByVal dwRegisterMode As Integer, ByVal lpszOperator As String, ByVal dwOperatorFormat As Integer) As Integer
        Console.WriteLine("TAPI: " & LineNames(OpenLines(hLine)) & " registers, mode " & dwRegisterMode & If(lpszOperator Is Nothing, "", " on " & lpszOperator))
        Return 0
    End Function
End Class
