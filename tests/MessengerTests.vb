''' <summary>
''' Drives the main form through Session and checks what it shows and what the modem prints.
''' StartTests uses the parameterless Session, which starts no modem process, so only the opening
''' state and the port prompt are checked. ModemTests gets one TwoSatellites instance from the xUnit
''' class fixture, so all its tests share one form and one modem, and earlier sends stay in the log
''' and output. NoSatelliteTests builds its own zero-satellite session so that a queued message
''' leaves the shared one alone.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainFormOpensWithSendLogAndMessageDisabledUntilAModemIsReady()
        Using s As New Session()
            Assert.Equal("Satellite Messenger", s.OnUi(Function() s.Find("btnSend").FindForm().Text))
            For Each name As String In {"btnSend", "txtLog", "txtMsg"}
                ' The control name is the assertion message, so a failure shows which control was
                ' still enabled.
                Assert.False(s.OnUi(Function() s.Find(name).Enabled), name)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub StartWithAnEmptyOrNonNumericPortAsksForThePortNumber()
        Using s As New Session()
            ' An empty port and one with a prefix both get the same prompt.
            For Each port As String In {"", "COM5"}
                Assert.Equal("Enter the COM port number.", s.Start(port))
            Next
        End Using
    End Sub

End Class

Public Class TwoSatellites
    Inherits Session

    Public Sub New()
        ' Passing 2 starts the modem process with two satellites in view and presses Start on port
        ' 5 before any test runs.
        MyBase.New(2)
    End Sub

End Class

''' <summary>One modem with two satellites in view, connected once for all these tests.</summary>
Public Class ModemTests
    Implements IClassFixture(Of TwoSatellites)

    Private ReadOnly s As Session

    Public Sub New(ByVal s As TwoSatellites)
        Me.s = s
    End Sub

    <Fact>
    Public Sub ConnectResetsTheModemAndEnablesTheInterfaceAfterTheReboot()
        Assert.True(s.ModemSaid("reset"))
        Assert.Equal(" No Satellite, Modem is rebooting...", s.Rebooting)
        Assert.Equal("No Satellite, Modem is idle.", s.Ready)
        Assert.True(s.OnUi(Function() s.Find("txtLog").Enabled AndAlso s.Find("txtMsg").Enabled))
    End Sub

    <Fact>
    Public Sub StatusShowsTheSatellitesAndTheQueue()
        Assert.True(s.Shows("Satellite2 in view. Modem idle.", "Queue: 0snd 0rcv"))
    End Sub

    <Fact>
    Public Sub SendGoesToTheModemAndIntoTheLog()
        s.Send("bob", "hello")
        Assert.True(s.ModemSaid("to bob: hello"))
        Assert.Contains("Me: hello" & vbCrLf, s.OnUi(Function() s.Find("txtLog").Text))
        Assert.Equal("", s.OnUi(Function() s.Find("txtMsg").Text))
    End Sub

    <Fact>
    Public Sub ReceivedMessageShowsInTheLog()
        s.Type("alice: hi there")
        ' Received text reaches the log asynchronously, so the check polls through WaitFor instead
        ' of reading the log once.
        Assert.True(Session.WaitFor(Function() s.OnUi(Function() s.Find("txtLog").Text).Contains("alice: hi there" & vbCrLf)))
    End Sub

End Class

Public Class NoSatelliteTests

    <Fact>
    Public Sub WithoutASatelliteASentMessageWaitsInTheQueue()
        Using s As New Session(0)
            s.Send("bob", "hello")
            Assert.True(s.Shows("No Satellite. Modem sending message.", "Queue: 1snd 0rcv"))
            ' Checked only once Shows has succeeded; modem output is read asynchronously, so this
            ' shows only that the line had not appeared by then.
            Assert.DoesNotContain("to bob: hello", s.Output)
        End Using
    End Sub

End Class
