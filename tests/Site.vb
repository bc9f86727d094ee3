Imports System.IO
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Threading
Imports AngleSharp
Imports AngleSharp.Html.Dom
Imports Microsoft.Data.Sqlite

' The site as start.sh serves it, on a free port of its own and with a database of its own, for all the tests.
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' Each Site gets its own fresh temporary folder; the server receives it as TV_DATA_DIR, and
    ''' both the database and ErrorLog.txt are then read from that folder.
    ''' </summary>
    Public ReadOnly DataDir As String = Directory.CreateTempSubdirectory("tvdisplay-test").FullName
    Public ReadOnly BaseUrl As String
    Private ReadOnly server As Process
    ''' <summary>
    ''' Shared by every Site in the test process and raised with Interlocked, so clinic codes stay
    ''' unique even when tests run in parallel.
    ''' </summary>
    Private Shared clinicCount As Integer

    Public Sub New()
        ' Port 0 makes the OS choose a free port; the listener is stopped at once so the server
        ' started below can bind that port.
        Dim listener As New TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        BaseUrl = "http://127.0.0.1:" & port & "/"
        ' AppContext.BaseDirectory is the test output folder, and going up four levels reaches the
        ' folder that holds start.sh.
        Dim root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../.."))
        Dim start As New ProcessStartInfo("bash", Path.Combine(root, "start.sh"))
        start.Environment("PORT") = port.ToString()
        start.Environment("TV_DATA_DIR") = DataDir
        server = Process.Start(start)
        Using client As New HttpClient()
            ' Polls up to 240 times with a 500 ms pause between tries, which gives about two
            ' minutes for SignIn.axd to answer with a success status.
            For attempt As Integer = 1 To 240
                Try
                    ' While the server is still starting, .Result throws an AggregateException
                    ' wrapping the connection failure; that is ignored, and a non-success status
                    ' also just retries.
                    If client.GetAsync(BaseUrl & "SignIn.axd").Result.IsSuccessStatusCode Then Return
                Catch ex As AggregateException
                End Try
                Thread.Sleep(500)
            Next
        End Using
        ' Stops the started process tree before throwing, so a failed start leaves no server
        ' running.
        Dispose()
        Throw New TimeoutException("start.sh did not serve the site")
    End Sub

    Public ReadOnly Property LogText As String
        Get
            Dim log As String = Path.Combine(DataDir, "ErrorLog.txt")
            ' Gives an empty string while the server has written no log, so tests can check it
            ' without a file check of their own.
            Return If(File.Exists(log), File.ReadAllText(log), "")
        End Get
    End Property

    ' Runs one statement on the site's database, with the values as @p0, @p1, ...
    Public Sub Sql(ByVal statement As String, ByVal ParamArray values As Object())
        ' Pooling=False releases the database file as soon as each call ends.
        Using connection As New SqliteConnection("Data Source=" & Path.Combine(DataDir, "TVDisplay.db") & ";Pooling=False")
            connection.Open()
            Dim command As SqliteCommand = connection.CreateCommand()
            command.CommandText = statement
            ' Values bind by position: Sql("... VALUES (@p0, @p1)", "T1", "Clinic T1") sets @p0 to
            ' "T1" and @p1 to "Clinic T1".
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            command.ExecuteNonQuery()
        End Using
    End Sub

    ' A clinic of the test's own, with two Dr Consulting rooms and a Radiology room; returns its code.
    Public Function NewClinic() As String
        ' The first call returns "T1", the next "T2", and so on.
        Dim code As String = "T" & Interlocked.Increment(clinicCount)
        Sql("INSERT INTO CLINIC (MH_CODE, MHC_DESC) VALUES (@p0, @p1)", code, "Clinic " & code)
        For Each room As String() In {New String() {"Room A", "DRC"}, New String() {"Room B", "DRC"}, New String() {"Scan 1", "RDR"}}
            Sql("INSERT INTO ROOM (MH_CODE, TRC_DISPLAYNAME, TRC_TYPE) VALUES (@p0, @p1, @p2)", code, room(0), room(1))
        Next
        Return code
    End Function

    ' A browser with cookies, signed in through the sign-in stand-in, on the page.
    Public Async Function SignIn(ByVal clinic As String) As Task(Of IHtmlDocument)
        ' Cookies are kept so that the session set by the sign-in submit carries over to later
        ' requests in this context.
        Dim context As IBrowsingContext = BrowsingContext.[New](Configuration.Default.WithDefaultLoader().WithDefaultCookies())
        Dim form As IHtmlDocument = CType(Await context.OpenAsync(BaseUrl & "TV/TVDisplaySystems.aspx"), IHtmlDocument)
        ' If the page lacks #UserCode or #HoCode, the cast gives Nothing and setting Value throws.
        CType(form.QuerySelector("#UserCode"), IHtmlInputElement).Value = "U1"
        CType(form.QuerySelector("#HoCode"), IHtmlInputElement).Value = clinic
        Return CType(Await form.Forms(0).SubmitAsync(), IHtmlDocument)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill(True) ends bash along with every process it started.
        server.Kill(True)
        server.WaitForExit()
    End Sub
End Class
