' The calling game's part: reads calls typed on standard input, one a line, such as
' str_Mid "Hello World", 7, 5, calls the library by name and prints what it returns.
' While it waits for a line it keeps the library's windows drawn, as a game loop does.
Module Program

    Private ReadOnly Lines As New BlockingCollection(Of String)

    Sub Main()
        Dim Library As New DBP_NETLIB.DBP_NETLIB
        Dim Reader As New Threading.Thread(AddressOf ReadInput)
        Reader.IsBackground = True
        Reader.Start()
        Dim Line As String = Nothing
        Do Until Lines.IsCompleted
            If Lines.TryTake(Line, 10) Then
                RunCall(Library, Line)
            ElseIf Application.OpenForms.Count > 0 Then
                Application.DoEvents()
            End If
        Loop
    End Sub

    Private Sub ReadInput()
        Dim Line As String = Console.ReadLine()
        Do Until Line Is Nothing
            Lines.Add(Line)
            Line = Console.ReadLine()
        Loop
        Lines.CompleteAdding()
    End Sub

    ' A line is a function name, then its arguments separated by commas, text in quotes.
    Private Sub RunCall(ByVal Library As Object, ByVal Line As String)
        Line = Line.Trim()
        If Line = "" Then Exit Sub
        Dim Gap As Integer = InStr(Line, " ")
        Dim Args() As Object = {}
        Try
            If Gap > 0 Then
                Using Parser As New FileIO.TextFieldParser(New IO.StringReader(Mid(Line, Gap + 1)))
                    Parser.SetDelimiters(",")
                    Parser.HasFieldsEnclosedInQuotes = True
                    Parser.TrimWhiteSpace = True
                    Args = Parser.ReadFields()
                End Using
                Line = Left(Line, Gap - 1)
            End If
            Dim Result As Object = CallByName(Library, Line, CallType.Method, Args)
            If TypeOf Result Is String() Then Result = Join(Result, ",")
            If Result IsNot Nothing Then Console.WriteLine(Result)
        Catch ex As Exception
            Console.WriteLine("error: " & ex.Message)
        End Try
    End Sub

End Module
