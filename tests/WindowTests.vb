' Message and input boxes, file and folder dialogs, the variable watcher and the console, under
' Xvfb. xunit.runner.json keeps them off parallel threads.
Public Class WindowTests

    ''' <summary>
    ''' A fresh instance for each test, as xUnit creates one per test.
    ''' </summary>
    Private ReadOnly Library As New DBP_NETLIB.DBP_NETLIB

    ' Answers the modal window that the next call opens, from a timer on this thread.
    Private Shared Sub Answer(ByVal Reply As Action(Of Form))
        ' A Windows Forms timer ticks on this thread's message loop, which keeps running inside
        ' the modal window's own loop, so the reply arrives while the library call is still
        ' blocked. It checks every 100 ms and stops at the first modal form it finds, so it
        ' answers once.
        Dim Tick As New Timer With {.Interval = 100}
        AddHandler Tick.Tick, Sub()
                                  For Each Open As Form In Application.OpenForms
                                      If Open.Modal Then
                                          Tick.Stop()
                                          Reply(Open)
                                          Exit For
                                      End If
                                  Next
                              End Sub
        Tick.Start()
    End Sub

    ''' <summary>
    ''' Searches only the direct children of the parent and returns the first one of type T. A Text
    ''' of Nothing matches any text. If nothing matches, the result is Nothing.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal Parent As Control, ByVal Text As String) As T
        For Each Child As Control In Parent.Controls
            If TypeOf Child Is T AndAlso (Text Is Nothing OrElse Child.Text = Text) Then Return Child
        Next
        Return Nothing
    End Function

    <Fact>
    Sub MessageBoxGivesTheButtonAndInputBoxTheText()
        Answer(Sub(Box) Find(Of Button)(Box, "Yes").PerformClick())
        ' The box returns MsgBoxResult.Yes, compared here as an Integer.
        Assert.Equal(Of Integer)(MsgBoxResult.Yes, Library.gen_MsgBox("Quit", "Quit the game?", MsgBoxStyle.YesNo + MsgBoxStyle.Question))
        Answer(Sub(Box)
                   Find(Of TextBox)(Box, Nothing).Text = "Hero"
                   Find(Of Button)(Box, "OK").PerformClick()
               End Sub)
        Assert.Equal("Hero", Library.gen_InputBox("Name", "Your name?"))
    End Sub

    <Fact>
    Sub DialogsGiveThePathChosenOrNothingWhenCancelled()
        ' A folder of its own: Mono's file dialog can hang on closing while it draws thumbnails of images.
        Dim Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim Chosen As String = Path.Combine(Folder, "level.dat")
        File.WriteAllText(Chosen, "")
        Answer(Sub(Dialog)
                   ' The path is typed into the first direct ComboBox with empty text, and then
                   ' the dialog's Open button is clicked.
                   Find(Of ComboBox)(Dialog, "").Text = Chosen
                   Find(Of Button)(Dialog, "Open").PerformClick()
               End Sub)
        Assert.Equal(Chosen, Library.gen_OpenFileDialog(Folder, "Data|*.dat"))
        Answer(Sub(Dialog) Find(Of Button)(Dialog, "Cancel").PerformClick())
        ' Cancelling returns an empty string.
        Assert.Equal("", Library.gen_OpenFileDialog(Folder, ""))
        ' The file is deleted, so the save dialog names a file that does not exist yet.
        File.Delete(Chosen)
        Answer(Sub(Dialog)
                   Find(Of ComboBox)(Dialog, "").Text = Chosen
                   Find(Of Button)(Dialog, "Save").PerformClick()
               End Sub)
        Assert.Equal(Chosen, Library.gen_SaveFileDialog(Folder, ""))
        ' The folder is now empty, so a non-recursive delete is enough.
        Directory.Delete(Folder)
        Answer(Sub(Dialog)
                   Dim Tree As TreeView = Find(Of TreeView)(Dialog, Nothing)
                   ' Selects the "Personal" node under the tree's first root node. The dialog is
                   ' expected to return that special folder's path.
                   Tree.SelectedNode = Tree.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(Node) Node.Text = "Personal")
                   Find(Of Button)(Dialog, "OK").PerformClick()
               End Sub)
        Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.Personal), Library.gen_DirDialog())
    End Sub

    <Fact>
    Sub WatcherShowsARowANameAndStartsEmptyAgain()
        Library.vw_StartWatcher(10, 20)
        Library.vw_SendInt("Score", 5)
        Library.vw_SendStr("Name", "Hero")
        ' "SCORE" updates the row that "Score" made: the match ignores case, and the row keeps its
        ' first name and its place.
        Library.vw_SendFlt("SCORE", 7.5)
        Dim Watch As Form = Application.OpenForms("frmWatch")
        Assert.Equal(New Point(10, 20), Watch.Location)
        Dim Rows As ListView = Find(Of ListView)(Watch, Nothing)
        Assert.Equal({"Score=7.5", "Name=Hero"}, Rows.Items.Cast(Of ListViewItem).Select(Function(Row) Row.Text & "=" & Row.SubItems(1).Text))
        Watch.Close()
        ' Closing the window by hand leaves it open. Only stopping the watcher removes it, and
        ' starting it again shows an empty list.
        Assert.Same(Watch, Application.OpenForms("frmWatch"))
        Library.vw_StopWatcher()
        Assert.Null(Application.OpenForms("frmWatch"))
        Library.vw_StartWatcher(10, 20)
        Assert.Equal(0, Find(Of ListView)(Application.OpenForms("frmWatch"), Nothing).Items.Count)
        Library.vw_StopWatcher()
    End Sub

    <Fact>
    Sub ConsoleShowsItsTitleSizeAndLines()
        ' Left 350, top 10, the title, 0, width 300 and height 150. With these arguments the
        ' window is expected to have no control box.
        Library.con_StartConsole(350, 10, "Game console", 0, 300, 150)
        Dim Console As Form = Application.OpenForms("frmConsole")
        Assert.Equal("Game console", Console.Text)
        Assert.Equal(New Rectangle(350, 10, 300, 150), Console.Bounds)
        Assert.False(Console.ControlBox)
        Library.con_NewMessage("old")
        ' Each new message replaces the text, so the empty one clears "old". Each appended line
        ' ends with a line break.
        Library.con_NewMessage("")
        Library.con_AppendMessage("one")
        Library.con_AppendMessage("two")
        Assert.Equal("one" & vbNewLine & "two" & vbNewLine, Find(Of TextBox)(Console, Nothing).Text)
        Library.con_StopConsole()
        ' Stopping the console removes its window from the open forms.
        Assert.Null(Application.OpenForms("frmConsole"))
    End Sub

End Class
