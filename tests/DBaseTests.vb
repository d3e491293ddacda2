''' <summary>
''' Database jobs D1 to D3 through clsDBaseFunctions. cn is Shared, so each test that opens it
''' closes it again, and the tests that need it closed close it first.
''' </summary>
Public Class DBaseTests
    Implements IDisposable
    ''' <summary>
    ''' Each test object gets its own random folder under the temp path. The database files of
    ''' different tests therefore never meet, and Dispose can delete the whole folder.
    ''' </summary>
    Private ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
    Private ReadOnly Database As String = IO.Path.Combine(Folder, "data.sdf")
    Private ReadOnly DB As New clsDBaseFunctions

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        ' An empty file is enough for connect to open.
        IO.File.WriteAllText(Database, "")
        DB.connect(False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        DB.connect(False)
        IO.Directory.Delete(Folder, True)
    End Sub

    <Fact>
    Public Sub ConnectOpensTheDatabaseFile()
        Assert.Equal("True", DB.connect(True, Database))
        Assert.Equal(ConnectionState.Open, clsDBaseFunctions.cn.State)
        ' A second open while the connection is still open gives Nothing instead of "True".
        Assert.Null(DB.connect(True, Database))
    End Sub

    <Fact>
    Public Sub ConnectFalseClosesAndTheDatabaseOpensAgain()
        DB.connect(True, Database)
        Assert.Equal("False", DB.connect(False))
        Assert.Equal(ConnectionState.Closed, clsDBaseFunctions.cn.State)
        Assert.Equal("True", DB.connect(True, Database))
    End Sub

    <Fact>
    Public Sub ConnectWithoutPathOrWithAFileThatCannotBeOpened()
        ' An empty path returns this fixed message rather than throwing.
        Assert.Equal("Datenbankpfad nicht eingegeben!", DB.connect(True, ""))
        Dim missing = IO.Path.Combine(Folder, "missing.sdf")
        ' A file that can't be opened gives a message containing its path, and the state stays
        ' Closed.
        Assert.Contains(missing, DB.connect(True, missing))
        Assert.Equal(ConnectionState.Closed, clsDBaseFunctions.cn.State)
    End Sub

    <Fact>
    Public Sub ReadSQLFileGivesOneEntryAStatement()
        Dim script = IO.Path.Combine(Folder, "create.sql")
        IO.File.WriteAllLines(script, {
            "# Tables",
            "",
            "CREATE TABLE contacts (",
            vbTab & "id INT,",
            vbTab & vbTab & "name NVARCHAR(50));",
            "   # indented comment",
            "   ",
            "INSERT INTO contacts VALUES (1, 'Anna');",
            "DELETE FROM contacts;  ",
            "DROP TABLE contacts;"})
        ' Leading tabs are dropped, and the lines of one statement are joined with nothing between
        ' them until a line ends it with ";". The two spaces after the ";" of DELETE are kept in
        ' the entry, yet they still end that statement.
        Assert.Equal({"CREATE TABLE contacts (id INT,name NVARCHAR(50));", "INSERT INTO contacts VALUES (1, 'Anna');",
                      "DELETE FROM contacts;  ", "DROP TABLE contacts;"},
                     DB.ReadSQLFile(script).Cast(Of String)())
    End Sub

    <Fact>
    Public Sub ReadSQLFileSkipsTabIndentedBlankAndCommentLines()
        Dim script = IO.Path.Combine(Folder, "notes.sql")
        IO.File.WriteAllLines(script, {
            "CREATE TABLE notes (",
            vbTab & "# the key",
            vbTab & "id INT,",
            vbTab,
            vbTab & "text NTEXT);",
            "SELECT * FROM notes;"})
        ' Inside a statement, a tab-indented # line and a line holding only a tab are skipped. The
        ' other tabbed lines are joined in.
        Assert.Equal({"CREATE TABLE notes (id INT,text NTEXT);", "SELECT * FROM notes;"},
                     DB.ReadSQLFile(script).Cast(Of String)())
    End Sub
End Class
