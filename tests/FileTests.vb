' INI keys, log lines, text files, attributes, copies and comma-delimited data.
Public Class FileTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test gets its own library
    ''' object and its own folder.
    ''' </summary>
    Private ReadOnly Library As New DBP_NETLIB.DBP_NETLIB
    ''' <summary>
    ''' The "N" format gives the GUID's 32 hex digits with no hyphens, so each instance's folder
    ''' name is unique under the temp path.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "dbp_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' Runs before each test, so every test can write into the folder without creating it
        ' first.
        Directory.CreateDirectory(Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deletes the folder recursively after each test, together with whatever the test wrote
        ' into it.
        Directory.Delete(Folder, True)
    End Sub

    <Fact>
    Sub IniKeysAreWrittenInTwoSectionsAndReplaced()
        Dim Ini As String = Path.Combine(Folder, "game.ini")
        ' The file starts with a comment line, a section name padded inside its brackets and a key
        ' with spaces around it and its value. The lookup below uses "game" and "LEVEL", so
        ' section and key are expected to match regardless of case and padding, and the value
        ' comes back trimmed as "3".
        File.WriteAllText(Ini, "; kept" & vbLf & "[ Game ]" & vbLf & " Level = 3 " & vbLf)
        Assert.Equal("3", Library.fil_GetINIKey("game", "LEVEL", Ini))
        ' "Name" goes into the existing Game section, "Sound" is a section that does not exist
        ' yet, and the last call replaces Level's value.
        Library.fil_WriteINIKey("Game", "Name", "Hero", Ini)
        Library.fil_WriteINIKey("Sound", "Volume", "80", Ini)
        Library.fil_WriteINIKey("Game", "Level", "4", Ini)
        Assert.Equal("4", Library.fil_GetINIKey("Game", "Level", Ini))
        Assert.Equal("Hero", Library.fil_GetINIKey("Game", "Name", Ini))
        Assert.Equal("80", Library.fil_GetINIKey("Sound", "Volume", Ini))
        ' The comment line and the original header stay as written. The replaced key is rewritten
        ' as "Level=4" with no spaces, the new key follows inside its section, and the new section
        ' is added at the end as "[Sound]".
        Assert.Equal({"; kept", "[ Game ]", "Level=4", "Name=Hero", "[Sound]", "Volume=80"}, File.ReadAllLines(Ini))
    End Sub

    <Fact>
    Sub IniMissingFileSectionOrKeyGivesError()
        Dim Ini As String = Path.Combine(Folder, "game.ini")
        ' No file exists yet, so the lookup returns "ERROR". The write on the next line creates
        ' the file.
        Assert.Equal("ERROR", Library.fil_GetINIKey("Game", "Level", Ini))
        Library.fil_WriteINIKey("Game", "Level", "3", Ini)
        Assert.Equal("ERROR", Library.fil_GetINIKey("Game", "Nope", Ini))
        Assert.Equal("ERROR", Library.fil_GetINIKey("Nope", "Level", Ini))
    End Sub

    <Fact>
    Sub LogLinesAreAppendedWithATimestamp()
        Dim Log As String = Path.Combine(Folder, "game.log")
        Library.fil_AppendLog(Log, "started")
        Library.fil_AppendLog(Log, "ended")
        Dim Lines() As String = File.ReadAllLines(Log)
        Assert.Equal(2, Lines.Length)
        Assert.EndsWith(": ended", Lines(1))
        ' Split at ": " puts everything before the first separator in element 0, and that part
        ' must parse as a date.
        Assert.True(IsDate(Split(Lines(0), ": ")(0)))
    End Sub

    <Fact>
    Sub TextFileIsWrittenAppendedAndReadAsOneString()
        Dim Text As String = Path.Combine(Folder, "notes.txt")
        Library.fil_OutputFile(Text, "old")
        ' This second output call replaces "old". The append then adds a line, and reading the
        ' file joins its lines with commas.
        Library.fil_OutputFile(Text, "first")
        Library.fil_AppendFile(Text, "second")
        Assert.Equal("first,second", Library.fil_GetFileToString(Text))
    End Sub

    <Fact>
    Sub AttributesAreSetAndRead()
        Dim Text As String = Path.Combine(Folder, "a.txt")
        File.WriteAllText(Text, "a")
        Library.fil_SetAttrib(Text, FileAttributes.ReadOnly)
        Assert.Equal("ReadOnly", Library.fil_GetAttrib(Text))
        Library.fil_SetAttrib(Text, FileAttributes.Normal)
        ' Reading the attribute back gives the enum member's name, "ReadOnly" or "Normal".
        Assert.Equal("Normal", Library.fil_GetAttrib(Text))
    End Sub

    <Fact>
    Sub FilesAndFoldersAreCopiedAndDeleted()
        Dim Source As String = Path.Combine(Folder, "src")
        Directory.CreateDirectory(Path.Combine(Source, "sub"))
        File.WriteAllText(Path.Combine(Source, "a.txt"), "a")
        File.WriteAllText(Path.Combine(Source, "sub", "b.txt"), "b")
        Dim Target As String = Path.Combine(Folder, "dst")
        ' The target does not exist beforehand. The copy must create it and carry the subfolder
        ' and its file across.
        Library.fil_CopyDir(Source, Target)
        Assert.Equal("a", File.ReadAllText(Path.Combine(Target, "a.txt")))
        Assert.Equal("b", File.ReadAllText(Path.Combine(Target, "sub", "b.txt")))
        Dim Copy As String = Path.Combine(Folder, "c.txt")
        Library.fil_CopyFile(Path.Combine(Source, "a.txt"), Copy)
        Assert.Equal("a", File.ReadAllText(Copy))
        Library.fil_DeleteFile(Copy)
        Assert.False(File.Exists(Copy))
    End Sub

    <Fact>
    Sub DataFileItemsAreReadAsTextIntegerAndFloat()
        Dim Data As String = Path.Combine(Folder, "level.dat")
        File.WriteAllLines(Data, {"hero", "3,2.5"})
        ' The items are "hero", 3 and 2.5, numbered 0 to 2 across both lines, and the load returns
        ' the last index, 2. A single item returns 0.
        Assert.Equal(2, Library.fil_LoadFile(Data))
        Assert.Equal("hero", Library.fil_GetLineAsStr(0))
        Assert.Equal(3, Library.fil_GetLineAsInt(1))
        Assert.Equal(2.5F, Library.fil_GetLineAsFlt(2))
    End Sub

    <Fact>
    Sub FailedLoadsAndBadIndexesAreLogged()
        ' The library writes its error log to the current directory. Deleting it first makes the
        ' logged sizes start from nothing.
        Dim ErrorLog As String = Path.Combine(Directory.GetCurrentDirectory(), "DBP_NETLIB_Errors.txt")
        File.Delete(ErrorLog)
        Dim Size As Long = 0
        ' Returns True only if the log grew since the previous check, so each check proves that
        ' the call just before it wrote an entry.
        Dim Logged = Function()
                         Dim Before As Long = Size
                         Size = New FileInfo(ErrorLog).Length
                         Return Size > Before
                     End Function
        Dim Data As String = Path.Combine(Folder, "level.dat")
        File.WriteAllText(Data, "hero")
        Assert.Equal(0, Library.fil_LoadFile(Data))
        ' Index 5 is past the only item, so the text, integer and float readers return "ERROR", 0
        ' and 0, and each one logs an error.
        Assert.Equal("ERROR", Library.fil_GetLineAsStr(5))
        Assert.True(Logged())
        Assert.Equal(0, Library.fil_GetLineAsInt(5))
        Assert.True(Logged())
        Assert.Equal(0F, Library.fil_GetLineAsFlt(5))
        Assert.True(Logged())
        ' A missing file and an empty file both return -1 and are logged. The final check shows
        ' the failed loads left the earlier "hero" data in place.
        Assert.Equal(-1, Library.fil_LoadFile(Path.Combine(Folder, "none.dat")))
        Assert.True(Logged())
        File.WriteAllText(Data, "")
        Assert.Equal(-1, Library.fil_LoadFile(Data))
        Assert.True(Logged())
        Assert.Equal("hero", Library.fil_GetLineAsStr(0))
    End Sub

End Class
