<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program's main form, made as My.Application makes it and run on a UI thread of its own; with a
''' satellite count, the modem stand-in on COM5 of a folder of the session's, and Start pressed on it.
''' </summary>
Public Class Session
    Implements IDisposable

    ''' <summary>
    ''' Set on the UI thread in Run; other threads use it only after the constructors have waited on
    ''' shown.
    ''' </summary>
    Private form As Form
    ''' <summary>
    ''' The form is created and pumped on this thread, so other threads must reach its controls
    ''' through OnUi.
    ''' </summary>
    Private ReadOnly ui As New Thread(AddressOf Run)
    Private ReadOnly shown As New ManualResetEvent(False)
    ''' <summary>
    ''' A random folder name under the temp path, so each session gets its own ports.
    ''' </summary>
    Private ReadOnly ports As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private modem As Process
    Public ReadOnly Output As New ConcurrentQueue(Of String) ' the lines the modem printed
    Public Rebooting, Ready As String ' lblStatus right after Start, and when Send is enabled

    Public Sub New()
        ui.Start()
        shown.WaitOne()
    End Sub

    Public Sub New(ByVal sats As Integer)
        Directory.CreateDirectory(ports)
        ' This sets the variable for the test process, and a child process inherits it by default,
        ' so the modem and the program under test see the same folder.
        Environment.SetEnvironmentVariable("M10_PORTS", ports)
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the test output folder one directory at a time until one holds a stubs
        ' folder.
        While Not Directory.Exists(Path.Combine(root, "stubs"))
            root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar))
        End While
        ' The arguments are the port number and the satellite count; for TwoSatellites this is "5
        ' 2".
        Dim info As New ProcessStartInfo(Path.Combine(root, "stubs", "modem"), "5 " & sats)
        info.UseShellExecute = False
        info.RedirectStandardInput = True
        info.RedirectStandardOutput = True
        modem = Process.Start(info)
        ' The handler is added before BeginOutputReadLine, so lines printed from the start are
        ' caught.
        AddHandler modem.OutputDataReceived, Sub(s, e) Output.Enqueue(e.Data)
        modem.BeginOutputReadLine()
        ' Waits for the modem to create COM5 in the session folder, so that the port is there when
        ' Start is pressed.
        WaitFor(Function() File.Exists(Path.Combine(ports, "COM5")))
        ui.Start()
        shown.WaitOne()
        Rebooting = Start("5")
        ' Send becoming enabled marks the modem as ready, and the status text at that moment
        ' becomes Ready.
        WaitFor(Function() OnUi(Function() Find("btnSend").Enabled))
        Ready = OnUi(Function() Find("lblStatus").Text)
    End Sub

    Private Sub Run()
        Dim app As Object = Activator.CreateInstance(GetType(VB_SatelliteMessenger.frmMain).Assembly.GetType("VB_SatelliteMessenger.My.MyApplication"), True)
        ' OnCreateMainForm builds the main form the way the application would at startup; MainForm
        ' is read with non-public binding as well.
        app.GetType().GetMethod("OnCreateMainForm", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(app, Nothing)
        form = app.GetType().GetProperty("MainForm", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(app)
        ' The constructors return only after Shown, when the form exists on screen and Invoke can
        ' reach it.
        AddHandler form.Shown, Sub() shown.Set()
        Application.Run(form)
    End Sub

    ''' <summary>The form's control of that name; call it on the UI thread, through OnUi.</summary>
    Public Function Find(ByVal name As String) As Control
        Return form.Controls(name)
    End Function

    Public Function OnUi(ByVal f As Func(Of Object)) As Object
        ' Invoke blocks until f has run on the UI thread and hands back its result.
        Return form.Invoke(f)
    End Function

    Public Function ModemSaid(ByVal line As String) As Boolean
        Return WaitFor(Function() Output.Contains(line))
    End Function

    ''' <summary>Types the port and presses Start; returns lblStatus right after.</summary>
    Public Function Start(ByVal port As String) As String
        Return OnUi(Function()
                        Find("txtPort").Text = port
                        ' PerformClick runs the click handler inside this Invoke, so the status
                        ' read next is the one the handler left.
                        CType(Find("btnStart"), Button).PerformClick()
                        Return Find("lblStatus").Text
                    End Function)
    End Function

    Public Sub Send(ByVal address As String, ByVal text As String)
        OnUi(Function()
                 Find("txtAddress").Text = address
                 Find("txtMsg").Text = text
                 CType(Find("btnSend"), Button).PerformClick()
                 Return Nothing
             End Function)
    End Sub

    Public Function Shows(ByVal status As String, ByVal queue As String) As Boolean
        Return WaitFor(Function() OnUi(Function() Find("lblStatus").Text = status AndAlso Find("lblQueue").Text = queue))
    End Function

    ''' <summary>Types a line into the modem.</summary>
    Public Sub Type(ByVal line As String)
        modem.StandardInput.WriteLine(line)
        modem.StandardInput.Flush()
    End Sub

    ''' <summary>
    ''' Checks the condition every 50 ms; with the default 20 seconds that is about 400 checks. On
    ''' timeout it returns False instead of throwing, so callers can assert on the result.
    ''' </summary>
    Public Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 20) As Boolean
        Dim until As Date = Date.Now.AddSeconds(seconds)
        While Not condition()
            If Date.Now > until Then Return False
            Thread.Sleep(50)
        End While
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing the form on its own thread ends Application.Run, which lets Join return.
        form.Invoke(New Action(AddressOf form.Close))
        ui.Join()
        If modem IsNot Nothing Then
            modem.StandardInput.Close()
            ' The wait is capped at 5000 ms before the port folder is deleted.
            modem.WaitForExit(5000)
            Directory.Delete(ports, True)
        End If
    End Sub

End Class
