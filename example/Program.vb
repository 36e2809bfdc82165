' Drives the cards as a script or an older program does: example CARD WORD
Module Program

    Sub Main(args As String())

        ' The card number comes from the first argument; CInt throws if it is missing or not
        ' numeric, before any driver call.
        Dim card As Integer = CInt(args(0))
        Dim pv As New PV150VB.Provideo_PV150()

        Console.WriteLine("CheckDll: " & pv.CheckDll())
        Console.WriteLine("Init(" & card & "): " & pv.Init(card))
        Dim count As Integer = pv.NumberOfVideoDevices()
        Console.WriteLine("NumberOfVideoDevices: " & count)
        ' Probes every device index Init reported; a count of zero skips the loop.
        For i As Integer = 0 To count - 1
            Console.WriteLine("GetSignal(" & i & "): " & pv.GetSignal(i))
        Next
        ' The second argument is the port word, printed as typed, then converted for SetPort and
        ' read back by GetPort.
        Console.WriteLine("SetPort(" & card & ", " & args(1) & "): " & pv.SetPort(card, CInt(args(1))))
        Console.WriteLine("GetPort(" & card & "): " & pv.GetPort(card))
        pv.Close()
        Console.WriteLine("Closed")

    End Sub

End Module
