Imports System.Net
Imports System.Net.Sockets
Imports OutlookStandIn

''' <summary>
''' Starts the RS server stand-in on a free port with an empty data folder, and the add-in in the
''' Outlook stand-in's host, connected to it.
''' </summary>
Public Class AddInFixture
    Implements IDisposable

    ''' <summary>
    ''' Each fixture gets a new GUID folder, so runs keep their server data apart; Dispose deletes
    ''' it with everything inside.
    ''' </summary>
    Public ReadOnly DataFolder As String = Path.Combine(Path.GetTempPath(), "rsaddin-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Port As Integer
    Public ReadOnly Host As Host
    Private ReadOnly server As Process

    Public Sub New()
        ' Binding to port 0 lets the system pick a free loopback port, and the listener is stopped
        ' at once so the server can take that port.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the test binaries until a folder holding stubs is found.
        Do Until Directory.Exists(Path.Combine(dir, "stubs"))
            dir = Path.GetDirectoryName(dir)
        Loop
        ' The base directory's parent name is taken as the build configuration, and the server is
        ' looked up under that same configuration.
        Dim config As String = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory).Parent.Name
        Dim exe As String = Path.Combine(dir, "stubs", "RSDBService1", "bin", config, "net48", "RSDBService1.exe")
        ' Arguments are the exe, port, the protocol tcp and the data folder, with paths quoted;
        ' output is redirected so the next line can wait on it.
        server = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} tcp ""{2}""", exe, Port, DataFolder)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Blocks until the server writes its first line, so the add-in does not connect before it
        ' is listening.
        server.StandardOutput.ReadLine()
        Host = StartAddIn(Port)
    End Sub

    ''' <summary>Starts the add-in afresh with its settings pointing at this machine's port.</summary>
    Public Shared Function StartAddIn(ByVal channel As Integer) As Host
        ' Settings are set first because the add-in's Startup reads them when the Host loads it.
        PointAt(channel)
        Return New Host(GetType(ThisAddIn).Assembly)
    End Function

    Public Shared Sub PointAt(ByVal channel As Integer)
        Global.RSOutlook2007.My.Settings.Connection = "localhost"
        Global.RSOutlook2007.My.Settings.ChannelNo = channel
        Global.RSOutlook2007.My.Settings.Protocol = "tcp"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Awaiting exit lets the server release its files before the folder is deleted.
        server.Kill()
        server.WaitForExit()
        Directory.Delete(DataFolder, True)
    End Sub
End Class

''' <summary>
''' Every test class in the AddIn collection shares one fixture, so one server and one data folder.
''' </summary>
<CollectionDefinition("AddIn")>
Public Class AddInCollection
    Implements ICollectionFixture(Of AddInFixture)
End Class
