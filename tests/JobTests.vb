Imports System.Reflection
Imports System.Xml
Imports ProxyToy

' One test for each job of frmMain, driven through its own controls and handlers.
' setProxy is the stand-in from stubs/, found on PATH; each test points SETPROXY_FILE at a
' temporary record of it.
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' Two proxies, the second without a desc attribute, so the tests can check that such an entry
    ''' is listed under its server name instead.
    ''' </summary>
    Private Const TwoProxies As String = "<AppSettings><Proxy desc=""Office"" server=""proxy-a.example"" port=""8080"" />" &
                                         "<Proxy server=""proxy-b.example"" port=""3128"" /></AppSettings>"
    ''' <summary>
    ''' GetTempFileName creates this file, and the constructor deletes it at once, so Recorded finds
    ''' nothing until setProxy writes the file.
    ''' </summary>
    Private ReadOnly record As String = IO.Path.GetTempFileName()
    Private f As frmMain

    Public Sub New()
        IO.File.Delete(record)
        Environment.SetEnvironmentVariable("SETPROXY_FILE", record)
        ' A WebProxy with no address matches no listed entry, so no item starts bold; the
        ' system-proxy test replaces it before calling Start.
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy() 'no system proxy
    End Sub

    ' Mono's NotifyIcon ignores the form's component container, so the form's Dispose leaves it
    ' to a finalizer that crashes the runner at exit.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit makes a new instance for each test and disposes it afterwards; every test calls
        ' Start, so f is set by then.
        f.objTray.Dispose()
        f.Dispose()
    End Sub

    ' Makes the form as the program does (its Load runs then, against a fresh file beside the
    ' program), then points DataPath at a temporary file holding xml (none for Nothing) and
    ' raises Load again.
    Private Sub Start(ByVal xml As String)
        ' Removing any ProxyData.xml left by an earlier test makes the first Load the same in
        ' every test.
        IO.File.Delete(My.Application.Info.DirectoryPath & "\ProxyData.xml")
        f = New frmMain
        f.DataPath = IO.Path.GetTempFileName()
        ' With Nothing the temporary file is deleted, so the second Load sees no data file at all.
        If xml Is Nothing Then IO.File.Delete(f.DataPath) Else IO.File.WriteAllText(f.DataPath, xml)
        ' OnLoad is protected on Form, so it is reached by reflection; it raises Load, and the
        ' form's handler then reads the new DataPath.
        GetType(Form).GetMethod("OnLoad", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Each saved proxy becomes "desc|server|port"; GetAttribute returns an empty string for an
    ''' absent attribute, so an entry without desc reads "|server|port".
    ''' </summary>
    Private Function Saved() As IEnumerable(Of String)
        Dim doc As New XmlDocument()
        doc.Load(f.DataPath)
        Return doc.SelectNodes("/AppSettings/Proxy").Cast(Of XmlElement).Select(Function(p) p.GetAttribute("desc") & "|" & p.GetAttribute("server") & "|" & p.GetAttribute("port"))
    End Function

    Private Function Listed(ByVal text As Func(Of ToolStripItem, String)) As IEnumerable(Of String)
        Return f.objServerList.Items.Cast(Of ToolStripItem).Select(text)
    End Function

    ''' <summary>
    ''' Calling the protected OnItemClicked runs the menu's click handler, just as a user click
    ''' would, without opening the menu.
    ''' </summary>
    Private Sub Choose(ByVal index As Integer)
        GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(f.objServerList, {New ToolStripItemClickedEventArgs(f.objServerList.Items(index))})
    End Sub

    ' What setProxy was last run with; Shell does not wait for it.
    Private Function Recorded() As String
        ' This polls up to 100 times at 50 ms, about five seconds in all. If nothing appears it
        ' returns Nothing, which then fails the caller's Assert.Equal.
        For i As Integer = 1 To 100
            Dim text As String = If(IO.File.Exists(record), IO.File.ReadAllText(record).Trim(), "")
            If text <> "" Then Return text
            Threading.Thread.Sleep(50)
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub StartWithoutDataFileWritesAnEmptyListAndStaysShown()
        Start(Nothing)
        Assert.Empty(Saved())
        Assert.Empty(f.objServerList.Items)
        Assert.True(f.Visible)
    End Sub

    <Fact>
    Public Sub StartWithDataFileLoadsEveryProxyAndGoesToTheTray()
        Start(TwoProxies)
        Assert.Equal({"Office", "proxy-b.example"}, Listed(Function(i) i.Text))
        Assert.Equal({"proxy-a.example:8080", "proxy-b.example:3128"}, Listed(Function(i) i.ToolTipText))
        ' Column 2 holds the port, and its value is compared as a string.
        Assert.Equal("3128", f.objList.Rows(1).Cells(2).Value)
        Assert.False(f.Visible)
    End Sub

    <Fact>
    Public Sub SaveCleansRowsSkipsIncompleteOnesWritesThemInOrderAndHides()
        Start(Nothing)
        f.objList.Rows.Add("Alpha", "proxy-a.example", "8080")
        ' Traced to the expected save: "Zed: 'x""" loses the colon and quotes and becomes "Zed x".
        ' The server loses its spaces, colon and quotes, giving "proxyz.example". "8a0,80" keeps
        ' only digits, giving "8080".
        f.objList.Rows.Add("Zed: 'x""", " proxy z.ex:am'ple""", "8a0,80")
        ' This row has no server or port, so the save skips it.
        f.objList.Rows.Add("Only a description")
        f.btnSave.PerformClick()
        Assert.Equal({"Alpha|proxy-a.example|8080", "Zed x|proxyz.example|8080"}, Saved())
        Assert.Equal({"Alpha", "Zed x"}, Listed(Function(i) i.Text))
        Assert.False(f.Visible)
    End Sub

    <Fact>
    Public Sub SelectingAProxyRunsSetProxyOnceAndMovesTheBold()
        Start(TwoProxies)
        Choose(1)
        Assert.Equal("proxy-b.example:3128", Recorded())
        ' The record is deleted between choices so each Recorded call sees only the run that
        ' follows.
        IO.File.Delete(record)
        Choose(0)
        Assert.Equal("proxy-a.example:8080", Recorded())
        Assert.Equal({"True", "False"}, Listed(Function(i) i.Font.Bold.ToString))
        IO.File.Delete(record)
        ' Choosing the proxy that is already active must not run setProxy; after a one-second
        ' wait, the record file must still be absent.
        Choose(0)
        Threading.Thread.Sleep(1000)
        Assert.False(IO.File.Exists(record))
    End Sub

    <Fact>
    Public Sub AutoDetectRunsSetProxyAuto()
        Start(TwoProxies)
        ' A proxy is chosen first, and its run is awaited and cleared, so the test can check that
        ' auto-detect takes the bold away from it.
        Choose(0)
        Recorded()
        IO.File.Delete(record)
        f.AutoDetectToolStripMenuItem.PerformClick()
        Assert.Equal("auto", Recorded())
        Assert.True(f.AutoDetectToolStripMenuItem.Font.Bold)
        Assert.False(f.objServerList.Items(0).Font.Bold)
    End Sub

    <Fact>
    Public Sub DisableProxyRunsSetProxyNoneUntilAProxyIsChosen()
        Start(TwoProxies)
        f.DisableProxyToolStripMenuItem.PerformClick()
        Assert.Equal("none", Recorded())
        Assert.True(f.DisableProxyToolStripMenuItem.Font.Bold)
        Assert.Equal("Proxy Disabled", f.DisableProxyToolStripMenuItem.Text)
        Choose(0)
        Assert.False(f.DisableProxyToolStripMenuItem.Font.Bold)
        Assert.Equal("Disable Proxy", f.DisableProxyToolStripMenuItem.Text)
    End Sub

    <Fact>
    Public Sub TheSystemProxyIsBoldAtStartAndTheTrayTooltip()
        ' The system proxy is set to the second entry before Start, so that entry should be bold
        ' when the form loads.
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://proxy-b.example:3128")
        Start(TwoProxies)
        Assert.Equal({"False", "True"}, Listed(Function(i) i.Font.Bold.ToString))
        ' The protected OnMouseMove is invoked through reflection; the test then expects the tray
        ' text to show the active proxy as server:port.
        GetType(NotifyIcon).GetMethod("OnMouseMove", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(f.objTray, {New MouseEventArgs(MouseButtons.None, 0, 0, 0, 0)})
        Assert.Equal("proxy-b.example:3128", f.objTray.Text)
    End Sub

    <Fact>
    Public Sub ShowProxyListShowsTheHiddenWindow()
        Start(TwoProxies)
        f.mnuShow.PerformClick()
        Assert.True(f.Visible)
        Assert.Equal(FormWindowState.Normal, f.WindowState)
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindow()
        Start(Nothing)
        Dim closed As Boolean = False
        AddHandler f.FormClosed, Sub() closed = True
        f.mnuExit.PerformClick()
        Assert.True(closed)
    End Sub
End Class
