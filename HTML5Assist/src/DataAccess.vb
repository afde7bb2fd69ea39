Imports Mono.Data.Sqlite

Namespace Db

''' <summary>
''' The settings store: an SQLite file under settingsDirectory holding the devices, the projects
''' and the project and global preferences. schema.sql, embedded in the program, creates it.
''' </summary>
Public Class DataAccess

    ''' <summary>
    ''' Built once in New; every query opens and closes its own connection from it.
    ''' </summary>
    Private _connectionString As String

    Public Sub New()
        ' settingsDirectory must already be set, as MyApplication's startup does, and the folder
        ' is created so SQLite can create the file on first run.
        IO.Directory.CreateDirectory(settingsDirectory)
        _connectionString = "Data Source=" & IO.Path.Combine(settingsDirectory, "HTML5Assist.db") & ";Version=3"
        ' schema.sql runs on every construction, so its statements must tolerate a database that
        ' already holds the tables.
        Using cn As SqliteConnection = open(), cmd As New SqliteCommand(readTextResource("schema.sql"), cn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function open() As SqliteConnection
        Dim cn As New SqliteConnection(_connectionString)
        cn.Open()
        ' Each new connection waits up to 5000 ms for a lock held by another connection or process
        ' instead of failing at once.
        Using cmd As New SqliteCommand("PRAGMA busy_timeout = 5000", cn)
            cmd.ExecuteNonQuery()
        End Using
        Return cn
    End Function

    Private Function query(ByVal sql As String, ParamArray values() As Object) As DataTable
        Using cn As SqliteConnection = open(), cmd As New SqliteCommand(sql, cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim t As New DataTable
            Using r As SqliteDataReader = cmd.ExecuteReader()
                t.Load(r)
            End Using
            Return t
        End Using
    End Function

    ''' <summary>
    ''' Every device by id; id 0 is the resizable desktop browser.
    ''' </summary>
    Public Function getAllDevices() As Dictionary(Of Integer, Device)
        Dim d As New Dictionary(Of Integer, Device)
        ' Only these columns are read; the other Device fields keep their defaults. Add throws if
        ' two rows share an id.
        For Each r As DataRow In query("SELECT * FROM devices ORDER BY id").Rows
            Dim dev As New Device
            dev.id = CInt(r("id"))
            dev.desc = CStr(r("desc"))
            dev.width = CInt(r("width"))
            dev.height = CInt(r("height"))
            dev.ua = CStr(r("ua"))
            dev.topChromeHeight = CInt(r("topChromeHeight"))
            dev.topChromeHeightOnScroll = CInt(r("topChromeHeightOnScroll"))
            dev.topStatusBarOnlyHeight = CInt(r("topStatusBarOnlyHeight"))
            dev.bottomChromeHt = CInt(r("bottomChromeHt"))
            d.Add(dev.id, dev)
        Next
        Return d
    End Function

    Public Function getProjectPref(ByVal guid As String, ByVal name As String, ByVal defaultValue As String) As String
        ' The guid is upper-cased here and in setProjectPref, so reads and writes agree whatever
        ' case the caller passes.
        Dim t As DataTable = query("SELECT value FROM projectPrefs WHERE guid = @p0 AND name = @p1", guid.ToUpper, name)
        ' A missing row yields the default without storing it, so the next read returns the
        ' default again.
        If t.Rows.Count = 0 Then Return defaultValue
        Return CStr(t.Rows(0)("value"))
    End Function

    Public Sub setProjectPref(ByVal guid As String, ByVal name As String, ByVal value As String)
        query("INSERT OR REPLACE INTO projectPrefs (guid, name, value) VALUES (@p0, @p1, @p2)", guid.ToUpper, name, value)
    End Sub

    Public Function getGlobalPref(ByVal name As String, ByVal defaultValue As String) As String
        Dim t As DataTable = query("SELECT value FROM globalPrefs WHERE name = @p0", name)
        If t.Rows.Count = 0 Then Return defaultValue
        Return CStr(t.Rows(0)("value"))
    End Function

    Public Sub setGlobalPref(ByVal name As String, ByVal value As String)
        query("INSERT OR REPLACE INTO globalPrefs (name, value) VALUES (@p0, @p1)", name, value)
    End Sub

    ''' <summary>
    ''' CStr throws InvalidCastException on a database NULL, so every one of these columns needs a
    ''' value.
    ''' </summary>
    Private Function toProject(ByVal r As DataRow) As HTMLAssistProject
        Dim p As New HTMLAssistProject
        p.guid = CStr(r("guid"))
        p.name = CStr(r("name"))
        p.folder = CStr(r("folder"))
        p.startPage = CStr(r("startPage"))
        Return p
    End Function

    ''' <summary>
    ''' The project with this guid, or Nothing.
    ''' </summary>
    Public Function loadProjectByProjectGUID(ByVal guid As String) As HTMLAssistProject
        Dim t As DataTable = query("SELECT * FROM projects WHERE guid = @p0", guid.ToUpper)
        ' When several rows match, only the first is used.
        If t.Rows.Count = 0 Then Return Nothing
        Return toProject(t.Rows(0))
    End Function

    Public Function getAllProjects() As List(Of HTMLAssistProject)
        Dim l As New List(Of HTMLAssistProject)
        For Each r As DataRow In query("SELECT * FROM projects ORDER BY name").Rows
            l.Add(toProject(r))
        Next
        Return l
    End Function

End Class

End Namespace
