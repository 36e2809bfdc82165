' Wraps the native pvprop150.dll as a COM-visible class for reading and writing GPIO data and
' checking video signal on numbered devices. Init must run first: it initializes the library, sets
' GPIO on one device, then counts devices by probing the signal call. GetSignal relies on that
' count, and Close releases the library. Every method except the constructor suppresses runtime
' errors with On Error Resume Next.
Option Strict Off
Option Explicit On


''' <summary>
''' The three GUID constants below give the COM class, interface and events identities.
''' </summary>
<ComClass(Provideo_PV150.ClassId, Provideo_PV150.InterfaceId, Provideo_PV150.EventsId)> Public Class Provideo_PV150

    Public Const ClassId As String = "7D42B7C3-B21F-4f93-B032-915141994638"
    Public Const InterfaceId As String = "3D8B5BA4-FB8C-5ff8-8468-11BF6BD5CF91"
    Public Const EventsId As String = "2B691787-6ED7-401e-90A4-B3B9C0360E31"

	''' <summary>
	''' Written only by Init: the number of consecutive device indices, from 0, for which
	''' PV_GetVideoSignal returned True.
	''' </summary>
	Private NumDevices As Long
    Private Declare Function PV_InitProperty Lib "pvprop150.dll" () As Boolean
    Private Declare Sub PV_UnInitProperty Lib "pvprop150.dll" ()

    Private Declare Function PV_GpioInitialize Lib "pvprop150.dll" (ByVal iDevNum As Integer, ByVal wData As Long) As Boolean
    Private Declare Function PV_GpioSetData Lib "pvprop150.dll" (ByVal iDevNum As Integer, ByVal wData As Long) As Boolean
    Private Declare Function PV_GpioGetData Lib "pvprop150.dll" (ByVal iDevNum As Integer, ByRef wData As Long) As Boolean

    Private Declare Function PV_GetVideoSignal Lib "pvprop150.dll" (ByVal iDevNum As Integer, ByRef bHasSignal As Boolean) As Boolean

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub Close()

        On Error Resume Next

        PV_UnInitProperty()

    End Sub

    Public Function Init(ByVal xDev As Integer) As Boolean

        On Error Resume Next

        If PV_InitProperty() Then

            ' Init returns True only when both library and GPIO initialization succeed; the device
            ' count below is taken either way.
            Init = PV_GpioInitialize(xDev, &HFF00)

        End If

        Dim DevStatus As Boolean, HasSignal As Boolean

        NumDevices = 0

        ' If indices 0 and 1 answer and index 2 fails, the loop stops with NumDevices = 2.
        Do

            DevStatus = PV_GetVideoSignal(CInt(NumDevices), HasSignal)

            If DevStatus Then

                NumDevices = NumDevices + 1

            End If

        Loop While DevStatus

    End Function

    Public Function SetPort(ByVal xDev As Integer, ByVal xData As Integer) As Boolean

        On Error Resume Next

        SetPort = PV_GpioSetData(xDev, xData)

    End Function

    Public Function GetPort(ByVal xDev As Integer) As Integer

        Dim GPIOdata As Long
        Dim DevStatus As Boolean


        On Error Resume Next

        ' A call that throws leaves DevStatus False, so the read fails with -1.
        DevStatus = PV_GpioGetData(xDev, GPIOdata)

        If DevStatus Then

            GetPort = CInt(GPIOdata)

        Else

            ' -1 tells the caller the GPIO read failed.
            GetPort = -1

        End If

    End Function

    ' Verify signal from device X

    Public Function GetSignal(ByVal xDev As Integer) As Boolean

        Dim HasSignal As Boolean

        On Error Resume Next

        ' Before Init runs, NumDevices is 0.
        If (xDev > NumDevices) Then

            GetSignal = False

            Exit Function

        End If

        PV_GetVideoSignal(xDev, HasSignal)

        GetSignal = HasSignal

    End Function

    ' Number of devices connected

    Public Function NumberOfVideoDevices() As Integer

        On Error Resume Next

        NumberOfVideoDevices = CInt(NumDevices)

    End Function

    Public Function CheckDll() As String

        On Error Resume Next

        ' No call into pvprop150.dll is made, so "OK" does not show that the library loads.
        CheckDll = "OK"

    End Function

End Class
