' One class: the stand-in driver's cards belong to the process, and xunit runs classes in parallel.
Public Class Provideo_PV150Tests

    ' Environment.SetEnvironmentVariable does not reach the C library's getenv on Linux.
    <DllImport("libc")>
    Private Shared Function setenv(name As String, value As String, overwrite As Integer) As Integer
    End Function

    Private Shared Function Started(cards As String) As Provideo_PV150
        ' Sets the card list in the C environment before Init(0), which the driver needs before
        ' any query; Init's result is ignored here.
        setenv("PV150_CARDS", cards, 1)
        Dim pv As New Provideo_PV150()
        pv.Init(0)
        Return pv
    End Function

    <Fact>
    Public Sub InitCountsTheCardsOnEachCall()
        setenv("PV150_CARDS", "10", 1)
        Dim pv As New Provideo_PV150()
        Assert.True(pv.Init(0))
        ' Per these assertions, "10" gives two cards.
        Assert.Equal(2, pv.NumberOfVideoDevices())
        ' An empty list makes Init fail and the count drop to zero, so Init does not keep an
        ' earlier count.
        setenv("PV150_CARDS", "", 1)
        Assert.False(pv.Init(0))
        Assert.Equal(0, pv.NumberOfVideoDevices())
    End Sub

    <Fact>
    Public Sub GetSignalReadsEachCard()
        Dim pv = Started("10")
        Assert.True(pv.GetSignal(0))
        Assert.False(pv.GetSignal(1))
        ' Index 2 is past the last card, so it reads as no signal.
        Assert.False(pv.GetSignal(2))
    End Sub

    <Fact>
    Public Sub GetPortReadsBackWhatSetPortWrote()
        Dim pv = Started("10")
        Assert.True(pv.SetPort(1, &H1234))
        Assert.Equal(&H1234, pv.GetPort(1))
        ' A missing card refuses the write, and GetPort reports -1 for it.
        Assert.False(pv.SetPort(2, 1))
        Assert.Equal(-1, pv.GetPort(2))
    End Sub

    <Fact>
    Public Sub CloseStopsTheDriver()
        Dim pv = Started("1")
        pv.Close()
        ' After Close an existing card also reads -1.
        Assert.Equal(-1, pv.GetPort(0))
    End Sub

    <Fact>
    Public Sub CheckDllAnswersOK()
        Assert.Equal("OK", New Provideo_PV150().CheckDll())
    End Sub

End Class
