<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The board stand-in for one test, started by stubs/start-device.sh as a user starts it, with
''' the commands it reports on standard error; and Form1 created and shown as the program does it.
''' </summary>
Public NotInheritable Class Board
    Implements IDisposable

    Public Const Port = "/dev/ttyACM0"
    Public Const SynergyLink = "/dev/serial/by-id/usb-Synergy_Pet_Monitor-if00"
    Public Shared ReadOnly Root As String = FindRoot(AppDomain.CurrentDomain.BaseDirectory)
    Private ReadOnly Script As Process
    Private ReadOnly Reported As New List(Of String)

    Public Sub New(Optional synergy As Boolean = True, Optional state As String = Nothing)
        Dim arguments As String = """" & Path.Combine(Root, "stubs", "start-device.sh") & """" &
            If(synergy, "", " --no-synergy") & If(state Is Nothing, "", " """ & state & """")
        Script = New Process()
        Script.StartInfo = New ProcessStartInfo("bash", arguments) With {.UseShellExecute = False, .RedirectStandardError = True}
        AddHandler Script.ErrorDataReceived, Sub(sender, e)
                                                 If e.Data IsNot Nothing Then SyncLock Reported : Reported.Add(e.Data) : End SyncLock
                                             End Sub
        Script.Start()
        Script.BeginErrorReadLine()
        Assert.True(Until(Function() File.Exists(Port) AndAlso (Not synergy OrElse File.Exists(SynergyLink)) AndAlso
                                     Reports().Any(Function(line) line.StartsWith("board ready")), 60), "the board stand-in did not start")
    End Sub

    ''' <summary>The commands the board has got, in order.</summary>
    Public Function Commands() As List(Of String)
        Return Reports().Where(Function(line) line.StartsWith("command: ")).Select(Function(line) line.Substring(9)).ToList()
    End Function

    Private Function Reports() As String()
        SyncLock Reported
            Return Reported.ToArray()
        End SyncLock
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", "-TERM " & Script.Id).WaitForExit()
        Script.WaitForExit(10000)
        Until(Function() Not File.Exists(Port) AndAlso Not File.Exists(SynergyLink), 10)
    End Sub

    ''' <summary>Lets the UI thread run, as the program's wait does, until the condition holds.</summary>
    Public Shared Function Until(condition As Func(Of Boolean), seconds As Double) As Boolean
        Dim deadline As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until condition()
            If DateTime.Now > deadline Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return True
    End Function

    Public Shared Function OpenForm() As Form1
        Dim form As New Form1()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Form1 connected to the board by its Connect button.</summary>
    Public Shared Function Connected() As Form1
        Dim form As Form1 = OpenForm()
        form.ConnectButton.PerformClick()
        Assert.True(form.DisconnectButton.Visible, "Connect failed")
        Return form
    End Function

    Private Shared Function FindRoot(folder As String) As String
        Do Until Directory.Exists(Path.Combine(folder, "stubs"))
            folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return folder
    End Function
End Class
