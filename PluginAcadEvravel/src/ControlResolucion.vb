' Changes the display mode through the Win32 EnumDisplaySettings and ChangeDisplaySettings
' functions in user32.dll. SetResolution reads the current display mode into a DEVMODE, replaces
' width, height and colour depth, and asks Windows to apply it, returning whether that succeeded.
' AjustarResolucion feeds it the primary monitor size from SystemInformation at 32 bits per pixel,
' and EscalarFormulario, called from the message forms' Load handlers, only runs AjustarResolucion
' without reading the form it receives.
Imports System.Runtime.InteropServices

Module ControlResolucion
    ''' <summary>
    ''' Sequential layout keeps the native DEVMODE field order; CharSet.Auto makes the two fixed
    ''' 32-character strings wide on Unicode Windows, which changes the size later stored in dmSize.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Private Structure DEVMODE
        Private Const CCDEVICENAME As Integer = 32
        Private Const CCFORMNAME As Integer = 32
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=CCDEVICENAME)> _
        Public dmDeviceName As String
        Public dmSpecVersion As Short
        Public dmDriverVersion As Short
        Public dmSize As Short
        Public dmDriverExtra As Short
        Public dmFields As Integer
        Public u1 As DEVMODE_union1
        Public dmScale As Short
        Public dmCopies As Short
        Public dmDefaultSource As Short
        Public dmPrintQuality As Short
        Public dmColor As Short
        Public dmDuplex As Short
        Public dmYResolution As Short
        Public dmTTOption As Short
        Public dmCollate As Short
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=CCFORMNAME)> _
        Public dmFormName As String
        Public dmUnusedPadding As Short
        Public dmBitsPerPel As Short
        Public dmPelsWidth As Integer
        Public dmPelsHeight As Integer
        Public u2 As DEVMODE_union2
        Public dmDisplayFrequency As Integer
        Public dmICMMethod As Integer
        Public dmICMIntent As Integer
        Public dmMediaType As Integer
        Public dmDitherType As Integer
        Public dmReserved1 As Integer
        Public dmReserved2 As Integer
        Public dmPanningWidth As Integer
        Public dmPanningHeight As Integer
    End Structure

    Private Structure POINTL
        Public x As Integer
        Public y As Integer
    End Structure

    ''' <summary>
    ''' Explicit offsets make this a union: dmPosition's two 4-byte integers occupy the same 8 bytes
    ''' as the four printer Short fields.
    ''' </summary>
    <StructLayout(LayoutKind.Explicit)> _
    Private Structure DEVMODE_union1
        <FieldOffset(0)> Public dmOrientation As Short
        <FieldOffset(2)> Public dmPaperSize As Short
        <FieldOffset(4)> Public dmPaperLength As Short
        <FieldOffset(6)> Public dmPaperWidth As Short
        <FieldOffset(0)> Public dmPosition As POINTL
    End Structure

    ''' <summary>
    ''' Both members sit at offset 0, so this union is 4 bytes whichever name is used.
    ''' </summary>
    <StructLayout(LayoutKind.Explicit)> _
    Private Structure DEVMODE_union2
        <FieldOffset(0)> Public dmDisplayFlags As Integer
        <FieldOffset(0)> Public dmNup As Integer
    End Structure

    <DllImportAttribute("user32.dll", SetLastError:=True, _
    CharSet:=CharSet.Auto)> _
     Private Function EnumDisplaySettings( _
    <MarshalAsAttribute(UnmanagedType.LPTStr)> ByVal lpszDeviceName As String, _
    ByVal iModeNum As Integer, _
    ByRef lpDevMode As DEVMODE) As Boolean

    End Function

    <DllImportAttribute("user32.dll", SetLastError:=True, _
    CharSet:=CharSet.Auto)> _
    Private Function ChangeDisplaySettings( _
    ByRef lpDevMode As DEVMODE, _
    ByVal dwFlags As Integer) As Integer
    End Function
    Private Const DISP_CHANGE_SUCCESSFUL As Integer = 0
    Private Const ENUM_CURRENT_SETTINGS As Integer = -1

    Public Function SetResolution(Width As Integer,
                                  Height As Integer,
                                  BitsPerPixel As Short) _
                                  As Boolean

        Dim DevM As New DEVMODE()
        'La consulta necesita el tamaño de la estructura
        DevM.dmSize = CShort(Marshal.SizeOf(GetType(DEVMODE)))

        ' Nothing targets the current display device; ENUM_CURRENT_SETTINGS reads its current
        ' settings, which supply every field not overwritten below.
        If EnumDisplaySettings(Nothing, ENUM_CURRENT_SETTINGS, DevM) = False Then
            Return False
        End If
        DevM.dmPelsWidth = Width
        DevM.dmPelsHeight = Height
        DevM.dmBitsPerPel = BitsPerPixel
        ' A dwFlags of 0 applies the mode dynamically for the current session; any other return
        ' than DISP_CHANGE_SUCCESSFUL, such as a rejected mode, yields False.
        Return ChangeDisplaySettings(DevM, 0) = DISP_CHANGE_SUCCESSFUL

    End Function
    Public Sub AjustarResolucion()
        ' PrimaryMonitorSize is the primary screen's current resolution, so this re-applies that
        ' size while requesting 32 bits per pixel; the Boolean result is discarded.
        Dim tamaño As Size = SystemInformation.PrimaryMonitorSize
        SetResolution(tamaño.Width, tamaño.Height, 32)
    End Sub
    Public Sub EscalarFormulario(ByRef formulario As Form)
        AjustarResolucion()
    End Sub

End Module
