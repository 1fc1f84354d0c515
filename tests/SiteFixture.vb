Imports System.Net
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>
''' Starts the site with start.sh on a free loopback port, on a new database; the database that was
''' there is put back after.
''' </summary>
Public Class SiteFixture
    Implements IDisposable

    ''' <summary>
    ''' Root is two directories above the test binaries' base directory, and the database path,
    ''' start.sh and the tests' picture folders are resolved against it.
    ''' </summary>
    Public ReadOnly Root As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../.."))
    Public ReadOnly Address As String
    Private ReadOnly database As String = IO.Path.Combine(Root, "src/App_Data/forum.db")
    Private ReadOnly site As Process

    Public Sub New()
        ' Moving an existing database aside makes the site start on a new one; Dispose deletes
        ' that one and moves the saved file back.
        If IO.File.Exists(database) Then IO.File.Move(database, database & ".saved")
        ' Binding port 0 lets the operating system pick a free loopback port; the listener is
        ' stopped at once so the site can take that port, which is passed to start.sh as its
        ' argument.
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Address = "http://127.0.0.1:" & port
        site = Process.Start(New ProcessStartInfo("bash", IO.Path.Combine(Root, "start.sh") & " " & port) With {.UseShellExecute = False})
        ' Polls once a second, up to 120 attempts, until Success.aspx downloads; a WebException
        ' means the site is not answering yet, and after the last failure the constructor simply
        ' returns without raising.
        For attempt As Integer = 1 To 120
            Try
                Download("/Success.aspx")
                Return
            Catch ex As WebException
                Threading.Thread.Sleep(1000)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Each user is an array of five values in column order: name, posted, comments, answered,
    ''' liked.
    ''' </summary>
    Public Sub SetUsers(ByVal ParamArray users As Object()())
        ' Writes directly to the SQLite file the site reads, replacing every userprofile row;
        ' called with no arguments it leaves the table empty.
        Using connection As New SqliteConnection("Data Source=" & database)
            connection.Open()
            Dim command As SqliteCommand = connection.CreateCommand()
            command.CommandText = "delete from userprofile"
            command.ExecuteNonQuery()
            command.CommandText = "insert into userprofile values (@name, @posted, @comments, @answered, @liked)"
            For Each user As Object() In users
                command.Parameters.Clear()
                For Each name As String In {"@name", "@posted", "@comments", "@answered", "@liked"}
                    ' Parameters.Count is the number already added, so it doubles as the index
                    ' into the user's array: @name takes element 0 and @liked element 4.
                    command.Parameters.AddWithValue(name, user(command.Parameters.Count))
                Next
                command.ExecuteNonQuery()
            Next
        End Using
    End Sub

    Public Function Download(ByVal path As String) As String
        Return New WebClient().DownloadString(Address & path)
    End Function

    ''' <summary>
    ''' Ticks a timer as the page's script does (an async postback) and returns the answer's delta.
    ''' </summary>
    Public Function Tick(ByVal path As String, ByVal panel As String, ByVal timer As String) As String
        Dim client As New WebClient
        Dim form As New Specialized.NameValueCollection
        ' Copies every field whose id begins with two underscores, such as the view state, from a
        ' fresh GET of the page into the postback.
        For Each field As Match In Regex.Matches(Download(path), "id=""(__\w+)"" value=""([^""]*)""")
            form(field.Groups(1).Value) = field.Groups(2).Value
        Next
        ' The script manager value is panel|timer, for example ctl00$up1|ctl00$Timer1; together
        ' with __ASYNCPOST and the X-MicrosoftAjax header it asks for a partial-page delta for
        ' that panel.
        form("ctl00$ScriptManager1") = panel & "|" & timer
        form("__EVENTTARGET") = timer
        form("__ASYNCPOST") = "true"
        client.Headers("X-MicrosoftAjax") = "Delta=true"
        Return Text.Encoding.UTF8.GetString(client.UploadValues(Address & path, form))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs kill on the bash process started for start.sh and waits for kill and then the
        ' process to exit before the database is touched.
        Process.Start("kill", site.Id.ToString()).WaitForExit()
        site.WaitForExit()
        IO.File.Delete(database)
        If IO.File.Exists(database & ".saved") Then IO.File.Move(database & ".saved", database)
    End Sub

End Class
