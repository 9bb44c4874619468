Imports System.IO
Imports System.Math
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Net

Public Class DBP_NETLIB

    '
    ' FILE FUNCTIONS
    '

    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, _
    ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Returns "ERROR" when the section or key is missing, so a stored value of "ERROR" cannot be
    ''' told apart from a missing key.
    ''' </summary>
    Function fil_GetINIKey(ByVal Section As String, ByVal KeyName As String, ByVal FileName As String) As String
        ' Retreives data from an INI file.
        Dim AppPath As String
        Dim TmpStr As String
        Dim ReturnStr As String
        Dim SL As Integer

        ' If file name has no path then assume it is in app path.
        If InStr(FileName, "\") = 0 Then
            AppPath = GetAppPath()
            FileName = AppPath & FileName
        End If

        ' The buffer holds 255 characters, so longer values come back cut short.
        ReturnStr = Space(255)
        TmpStr = "ERROR"
        SL = GetPrivateProfileString(Section, KeyName, TmpStr, ReturnStr, Len(ReturnStr), FileName)
        ' SL is the number of characters copied, so this drops the unused space padding.
        fil_GetINIKey = Left(ReturnStr, SL)
    End Function

    Sub fil_WriteINIKey(ByVal Section As String, ByVal KeyName As String, ByVal Data As String, ByVal FileName As String)
        ' Writes data to an INI file.
        Dim AppPath As String
        Dim RC As Integer

        'If file name has no path assume it's in the current app path
        If InStr(FileName, "\") = 0 Then
            AppPath = GetAppPath()
            FileName = AppPath & FileName
        End If

        RC = WritePrivateProfileString(Section, KeyName, Data, FileName)
    End Sub

    Private Function GetAppPath() As String
        ' Returns the application path.
        Dim PathStr As String
        PathStr = System.Reflection.Assembly.GetExecutingAssembly().Location
        ' Keeps the trailing backslash so a file name can be appended directly. For example,
        ' "C:\Game\lib.dll" becomes "C:\Game\".
        GetAppPath = Mid(PathStr, 1, InStrRev(PathStr, "\"))
    End Function

    Sub fil_AppendLog(ByVal FileName As String, ByVal Data As String)
        ' Appends a single line to the usually text log file.
        ' The line is automatically timestamped.
        Dim FileNum As Integer
        ' The file is opened and closed on every call, so no handle stays open between writes.
        ' Append mode creates the file if it is missing.
        FileNum = FreeFile()
        FileOpen(FileNum, FileName, OpenMode.Append)
        PrintLine(FileNum, Now.ToString() & ": " & Data)
        FileClose(FileNum)
    End Sub

    Sub fil_AppendFile(ByVal FileName As String, ByVal Data As String)
        ' Appends a string of data to the end of any text file.
        Dim FileNum As Integer
        FileNum = FreeFile()
        FileOpen(FileNum, FileName, OpenMode.Append)
        PrintLine(FileNum, Data)
        FileClose(FileNum)
    End Sub

    Sub fil_OutputFile(ByVal FileName As String, ByVal Data As String)
        ' Writes a string of data to a text file.
        Dim FileNum As Integer
        FileNum = FreeFile()
        ' Output mode truncates an existing file before writing.
        FileOpen(FileNum, FileName, OpenMode.Output)
        PrintLine(FileNum, Data)
        FileClose(FileNum)
    End Sub

    ''' <summary>
    ''' Lines are joined with commas, so a comma inside a line also acts as a separator later.
    ''' </summary>
    Function fil_GetFileToString(ByVal FileName As String) As String
        ' Reads a file into a string.
        ' String will be delimited by commas.
        Dim FileNum As Integer
        FileNum = FreeFile()
        FileOpen(FileNum, FileName, OpenMode.Input)
        While EOF(FileNum) = False
            fil_GetFileToString = fil_GetFileToString & LineInput(FileNum) & ","
        End While
        FileClose(FileNum)
        ' Drops the last comma added by the loop. For an empty file the length is 0, and Left is
        ' given -1.
        fil_GetFileToString = Left(fil_GetFileToString, Len(fil_GetFileToString) - 1)
    End Function

    Function fil_GetAttrib(ByVal FileName As String) As String
        ' Returns the attribute state of a file.
        fil_GetAttrib = IO.File.GetAttributes(FileName).ToString
    End Function

    Sub fil_SetAttrib(ByVal FileName As String, ByVal Attrib As Integer)
        ' Sets the attribute state of a file.
        ' The integer is taken as FileAttributes bit flags. For example, 3 is ReadOnly plus
        ' Hidden.
        IO.File.SetAttributes(FileName, Attrib)
    End Sub

    Sub fil_CopyFile(ByVal FileName As String, ByVal Destination As String)
        ' Copies a single file to another folder.
        If IO.File.Exists(FileName) = True Then
            ' Destination must be a full file path. An existing file there is overwritten, and a
            ' missing source does nothing.
            IO.File.Copy(FileName, Destination, True)
        End If
    End Sub

    Sub fil_CopyDir(ByVal DirSource As String, ByVal Destination As String)
        ' Copies a whole dir to a new folder, including all files in any sub folders.
        If IO.Directory.Exists(Destination) Then IO.Directory.Delete(Destination, True)
        IO.Directory.CreateDirectory(Destination)
        Dim di As New IO.DirectoryInfo(DirSource)
        Dim dirSub As IO.DirectoryInfo

        Dim fi As IO.FileInfo
        For Each fi In di.GetFiles
            ' No overwrite flag is needed because the target folder has just been recreated empty.
            fi.CopyTo(IO.Path.Combine(Destination, fi.Name))
        Next
        Dim NewDestination As String
        For Each dirSub In di.GetDirectories
            NewDestination = IO.Path.Combine(Destination, dirSub.Name)
            IO.Directory.CreateDirectory(NewDestination)
            fil_CopyDir(dirSub.FullName(), NewDestination)
        Next
    End Sub

    Sub fil_DeleteFile(ByVal FileName As String)
        ' Deletes a file.
        If IO.File.Exists(FileName) = True Then
            IO.File.Delete(FileName)
        End If
    End Sub

    ''' <summary>
    ''' Shared by the fil_GetLine functions until the next successful load. A failed load leaves the
    ''' previous contents in place.
    ''' </summary>
    Dim sa_LoadedFile() As String
    ''' <summary>
    ''' Returns the highest index, not the count. Lines "a" and "b,c" give a, b, c and return 2. Any
    ''' error, including an empty file, returns -1.
    ''' </summary>
    Function fil_LoadFile(ByVal FileName As String) As Integer
        ' Loads a comma dilimited data file into a global array.
        Dim ret As String
        Try
            ret = fil_GetFileToString(FileName)
            sa_LoadedFile = Split(ret, ",")
            fil_LoadFile = sa_LoadedFile.GetUpperBound(0)
        Catch ex As Exception
            fil_LoadFile = -1
            ' The log path is relative, so it uses the current directory and not the library
            ' folder.
            fil_AppendLog("DBP_NETLIB_Errors.txt", ex.ToString)
        End Try
    End Function

    Function fil_GetLineAsStr(ByVal Index As Integer) As String
        ' Returns a line as a string from the string array loaded with fil_LoadFile.
        Try
            ' A bad index, or no file loaded yet, returns "ERROR" and logs the exception.
            fil_GetLineAsStr = sa_LoadedFile(Index)
        Catch ex As Exception
            fil_GetLineAsStr = "ERROR"
            fil_AppendLog("DBP_NETLIB_Errors.txt", ex.ToString)
        End Try
    End Function

    Function fil_GetLineAsInt(ByVal Index As Integer) As Integer
        ' Returns a line as an integer from the string array loaded with fil_LoadFile.
        Try
            ' CInt rounds, so "3.7" gives 4. Text that is not numeric gives 0.
            fil_GetLineAsInt = CInt(sa_LoadedFile(Index))
        Catch ex As Exception
            fil_GetLineAsInt = 0
            fil_AppendLog("DBP_NETLIB_Errors.txt", ex.ToString)
        End Try
    End Function

    Function fil_GetLineAsFlt(ByVal Index As Integer) As Single
        ' Returns a line as a float from the string array loaded with fil_LoadFile.
        Try
            ' Parsing follows the current culture's decimal separator.
            fil_GetLineAsFlt = CSng(sa_LoadedFile(Index))
        Catch ex As Exception
            fil_GetLineAsFlt = 0.0
            fil_AppendLog("DBP_NETLIB_Errors.txt", ex.ToString)
        End Try
    End Function

    '
    ' PROCESS/APPLICATION FUNCTIONS
    '

    Function gen_PrevInst() As Boolean
        ' Determines if a previous instance of the application is already running.
        If UBound(System.Diagnostics.Process.GetProcessesByName _
                (System.Diagnostics.Process.GetCurrentProcess.ProcessName)) > 0 Then
            gen_PrevInst = True
        Else
            gen_PrevInst = False
        End If
    End Function

    Function gen_GetPID(ByVal ExeName As String) As Integer
        ' Searches for the process id of an executable name.
        Dim x As Process
        For Each x In System.Diagnostics.Process.GetProcesses
            ' ExeName must include ".exe". The match ignores case, and the last match wins. If
            ' nothing matches, the result is 0.
            If LCase(x.ProcessName & ".exe") = LCase(ExeName) Then
                gen_GetPID = x.Id
            End If
        Next
    End Function

    Function gen_GetProcessList() As String
        ' Returns a list of current process names, delimited by commas.
        Dim p As Process
        For Each p In System.Diagnostics.Process.GetProcesses
            gen_GetProcessList = gen_GetProcessList & p.ProcessName & ","
        Next
        ' Drops the trailing comma.
        gen_GetProcessList = Left(gen_GetProcessList, Len(gen_GetProcessList) - 1)
    End Function

    '
    ' USER INTERACTION FUNCTIONS
    '

    Function gen_GetLocalIP() As String
        ' Retreives the systems local IP address.
        Dim IPHE As System.Net.IPHostEntry
        Dim IPA As System.Net.IPAddress
        IPHE = System.Net.Dns.GetHostByName(System.Net.Dns.GetHostName())
        ' Only the first address the resolver lists is returned. On machines with several adapters
        ' it may not be the wanted one.
        IPA = IPHE.AddressList(0)
        gen_GetLocalIP = IPA.ToString()
    End Function

    Function gen_GetLocalName() As String
        ' Retreives the systems local host name.
        gen_GetLocalName = System.Net.Dns.GetHostName()
    End Function

    Function gen_MsgBox(ByVal Title As String, ByVal Message As String, ByVal Style As Integer) As Integer
        ' Displays a message box with optional style setting.
        ' Style is a sum of MsgBoxStyle flags, for example 4 + 32 for Yes/No with a question icon.
        ' The result is a MsgBoxResult such as 6 for Yes.
        gen_MsgBox = MsgBox(Message, Style, Title)
    End Function

    Function gen_InputBox(ByVal Title As String, ByVal Message As String) As String
        ' Displays an input box.
        gen_InputBox = InputBox(Message, Title)
    End Function

    Sub gen_RunApp(ByVal ExeName As String, ByVal Args As String)
        ' Executes the specified application.
        ' Arguments are optional.
        System.Diagnostics.Process.Start(ExeName, Args)
    End Sub

    Function gen_OpenFileDialog(ByVal InitialDir As String, ByVal FilterStr As String) As String
        ' Allows the user to select a file via a Windows dialog.
        Dim FileDialog As OpenFileDialog
        If InitialDir = "" Then InitialDir = "C:\"
        ' Filters are "description|pattern" pairs; a malformed string throws.
        If FilterStr = "" Then FilterStr = "*.*|*.*"
        FileDialog = New OpenFileDialog
        FileDialog.Title = "Select a file..."
        FileDialog.InitialDirectory = InitialDir
        FileDialog.Filter = FilterStr
        ' The dialog result is not checked, so a cancelled dialog returns an empty FileName.
        FileDialog.ShowDialog()
        gen_OpenFileDialog = FileDialog.FileName()
        FileDialog = Nothing
    End Function

    Function gen_DirDialog() As String
        ' Allows the user to select a folder via a Windows dialog.
        Dim FolderDialog As FolderBrowserDialog
        FolderDialog = New FolderBrowserDialog
        FolderDialog.Description = "Select a folder..."
        ' Cancel returns the empty default SelectedPath.
        FolderDialog.ShowDialog()
        gen_DirDialog = FolderDialog.SelectedPath()
        FolderDialog = Nothing
    End Function

    Function gen_SaveFileDialog(ByVal InitialDir As String, ByVal FilterStr As String) As String
        ' Allows the user to enter a file name via a Windows dialog.
        Dim FileDialog As SaveFileDialog
        If InitialDir = "" Then InitialDir = "C:\"
        If FilterStr = "" Then FilterStr = "*.*|*.*"
        FileDialog = New SaveFileDialog
        FileDialog.Title = "Select or Enter a File Name..."
        FileDialog.InitialDirectory = InitialDir
        FileDialog.Filter = FilterStr
        FileDialog.ShowDialog()
        gen_SaveFileDialog = FileDialog.FileName()
        FileDialog = Nothing
    End Function

    '
    ' SYSTEM FUNCTIONS
    '

    Function gen_GetSysDir() As String
        ' Returns the Windows sytem directory path name.
        gen_GetSysDir = Environment.SystemDirectory & "\"
    End Function

    Function gen_GetTempDir() As String
        ' Returns the Windows temp directory path name.
        Return System.IO.Path.GetTempPath
    End Function

    Function gen_GetLogicalDrives() As String
        ' Returns a list of the current drives avaiable.
        Return Join(Environment.GetLogicalDrives(), ",")
    End Function

    Function gen_GetVolumeLabel(ByVal DriveLetter As String) As String
        ' Returns the label assigned to volume.
        ' DriveLetter parameter format is "C:\"
        Return Dir(DriveLetter, FileAttribute.Volume)
    End Function

    Function gen_GetNETVer() As String
        ' Returns the current NT.NET version.
        Return Environment.Version.ToString
    End Function

    '
    ' STRING FUNCTIONS
    '

    Function str_InStr(ByVal SearchIn As String, ByVal SearchFor As String) As Integer
        ' Returns the postion of a string within a string (from start).
        Return InStr(SearchIn, SearchFor, CompareMethod.Binary)
    End Function

    Function str_InStrRev(ByVal SearchIn As String, ByVal SearchFor As String) As Integer
        ' Returns the postion of a string within a string (from end).
        Return InStrRev(SearchIn, SearchFor, -1, CompareMethod.Binary)
    End Function

    Function str_Mid(ByVal Str As String, ByVal Start As Integer, ByVal Length As Integer) As String
        ' Returns a piece of str beginning at character Start for Length.
        ' No length returns str from Start to the end.
        If Length <= 0 Then
            Return Mid(Str, Start)
        Else
            Return Mid(Str, Start, Length)
        End If
    End Function

    Function str_Split(ByVal Str As String, ByVal Delimiter As String, ByVal Limit As Integer) As String()
        ' Takes a string and splits it into a string array.
        ' Delimiter is a string and can be more than 1 character
        If Limit < -1 Or Limit = 0 Then Limit = -1
        If Delimiter = "" Then Delimiter = " "
        Return Split(Str, Delimiter, Limit, CompareMethod.Binary)
    End Function

    Function str_Replace(ByVal Str As String, ByVal OldChar As String, ByVal NewChar As String) As String
        ' Replaces all occurences of the specified char with another char.
        Return Str.Replace(OldChar, NewChar)
    End Function

    Function str_ChangeCase(ByVal Str As String, ByVal SetCase As Integer) As String
        ' Changes the case of the string: 0=lowercase / 1=uppercase
        If SetCase = 0 Then
            Return Str.ToLower
        ElseIf SetCase = 1 Then
            Return Str.ToUpper
        Else
            ' Any value other than 0 or 1 leaves the string unchanged.
            Return Str
        End If
    End Function

    Function str_Left(ByVal Str As String, ByVal Length As Integer) As String
        ' Returns the left N chars of a string.
        Return Left(Str, Length)
    End Function

    Function str_Right(ByVal Str As String, ByVal Length As Integer) As String
        ' Returns the right N chars of a string.
        Return Right(Str, Length)
    End Function

    Function str_Remove(ByVal Str As String, ByVal StartIndex As Integer, ByVal Length As Integer) As String
        ' Removes N chars of a string from the string at a specified index.
        Return Str.Remove(StartIndex, Length)
    End Function

    Function str_PadLeft(ByVal Str As String, ByVal PadChar As String, ByVal TotalWidth As Integer) As String
        ' Pads a string on the left with chars to make the entire string as the specified length.
        ' If timestr = "TEST" then str_PadLeft(timestr,"0",7) would return "000TEST" 
        Return Str.PadLeft(TotalWidth, PadChar)
    End Function

    Function str_PadRight(ByVal Str As String, ByVal PadChar As String, ByVal TotalWidth As Integer) As String
        ' Pads a string on the right with chars to make the entire string as the specified length.
        ' If timestr = "TEST" then str_PadRight(timestr,"0",7) would return "TEST000" 
        Return Str.PadRight(TotalWidth, PadChar)
    End Function

    Function str_Insert(ByVal Str As String, ByVal StartIndex As Integer, ByVal InsChar As String) As String
        ' Inserts a char into a string at a specified index.
        Return Str.Insert(StartIndex, InsChar)
    End Function

    '
    ' DATE/TIME FUNCTIONS
    '

    Function dt_GetNow() As String
        ' Returns the current date & time as a string.
        Return Now.ToString
    End Function

    ''' <summary>
    ''' Each dt_ function reads the clock separately. Parts read across a boundary can disagree, for
    ''' example an hour from 10:59:59 and a minute from 11:00:00.
    ''' </summary>
    Function dt_GetMonth() As Integer
        ' Returns the current month.
        Return Month(Now)
    End Function

    Function dt_GetDay() As Integer
        ' Returns the current day.
        Return DateAndTime.Day(Now)
    End Function

    Function dt_GetYear() As Integer
        ' Returns the current year.
        Return Year(Now)
    End Function

    Function dt_GetHour() As Integer
        ' Returns the current hour.
        Return Hour(Now)
    End Function

    Function dt_GetMinute() As Integer
        ' Returns the current minute.
        Return Minute(Now)
    End Function

    Function dt_GetSecond() As Integer
        ' Returns the current second.
        Return Second(Now)
    End Function

    '
    ' TYPE CONVERSION FUNCTIONS
    '

    Function tc_StrToInt(ByVal Str As String) As Integer
        ' Converts the supplied string to an integer.
        Return CInt(Str)
    End Function

    Function tc_IntToStr(ByVal Int As Integer) As String
        ' Converts the supplied integer to a string.
        Return CStr(Int)
    End Function

    Function tc_StrToFlt(ByVal Str As String) As Single
        ' Converts the supplied string to a float.
        Return CSng(Str)
    End Function

    ''' <summary>
    ''' 3.14159 with LDigits 3 and RDigits 2 gives "3.14", then "003.14". Grouping is off so that
    ''' thousands separators do not enter the split.
    ''' </summary>
    Function tc_FormatNum(ByVal Number As Single, ByVal LDigits As Integer, ByVal RDigits As Integer) As String
        ' Returns a string containing a specified number of digits before and after the decimal point.
        Dim NumStr As String
        Dim StrAry() As String
        NumStr = CStr(Number)
        NumStr = FormatNumber(NumStr, RDigits, TriState.UseDefault, TriState.UseDefault, TriState.False)
        ' The split finds the fraction only when the culture's decimal separator is a period. With
        ' RDigits 0, only the integer part is padded.
        StrAry = Split(NumStr, ".")
        StrAry(0) = StrAry(0).PadLeft(LDigits, "0"c)
        Return Join(StrAry, ".")
    End Function

    '
    ' MULTIMEDIA FUNCTIONS
    '

    Function dx_GetVersion() As String
        ' Returns the version of DirectX installed on the current machine.
        ' Returns a message if DX is not installed.
        Dim Reg As RegistryKey
        Reg = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\DirectX")
        If Reg Is Nothing Then
            ' The result is a sentence, not a version, so callers cannot parse it blindly.
            Return "A version of DirectX was not found on this machine."
        End If
        ' A missing "Version" value returns Nothing.
        Return Reg.GetValue("Version")
    End Function

    '
    ' VARIABLE WATCH FUNCTIONS
    '

    Dim vw As frmWatch
    Dim bVWIsRunning As Boolean
    Sub vw_StartWatcher(ByVal PosX As Integer, ByVal PosY As Integer)
        ' Initiates a new form to show current variable values.
        ' Use the Send function as the variables change for the interpreter to update them.
        Dim FormPos As System.Drawing.Point
        ' Only one watcher runs at a time; later calls are ignored while it is open.
        If bVWIsRunning = True Then Exit Sub
        vw = New frmWatch
        FormPos.X = PosX
        FormPos.Y = PosY
        vw.Location = FormPos
        vw.Show()
        bVWIsRunning = True
    End Sub

    Sub vw_StopWatcher()
        ' Ends the current variable watcher session.
        If vw Is Nothing Then Exit Sub
        ' Setting DialogResult lets the form's Closing handler allow the close.
        vw.DialogResult = DialogResult.OK
        vw.Close()
        bVWIsRunning = False
    End Sub

    Sub vw_SendInt(ByVal vName As String, ByVal vVal As Integer)
        ' Used to update a variable in the viewer
        If vw Is Nothing Then Exit Sub
        UpdateVarsList(vName, vVal)
    End Sub

    Sub vw_SendStr(ByVal vName As String, ByVal vVal As String)
        ' Used to update a variable in the viewer
        If vw Is Nothing Then Exit Sub
        UpdateVarsList(vName, vVal)
    End Sub

    Sub vw_SendFlt(ByVal vName As String, ByVal vVal As Single)
        ' Used to update a variable in the viewer
        If vw Is Nothing Then Exit Sub
        UpdateVarsList(vName, vVal)
    End Sub

    ''' <summary>
    ''' Integers and floats arrive boxed and are shown through CStr.
    ''' </summary>
    Private Sub UpdateVarsList(ByVal ItemName As String, ByVal ItemData As Object)
        ' Sends variable updates to the listview in the variable watch form.
        Dim ItemIndex As Integer
        Dim item As ListViewItem
        ItemIndex = FindItem(ItemName)
        ' If item is not currently on list then add it.
        If ItemIndex = -1 Then
            item = New ListViewItem(ItemName)
            vw.lvwVars.Items.Add(item)
            'adds ItemData as a subitem to item
            item.SubItems.Add(CStr(ItemData))
        Else  'Else change it's value in the list.
            ' gives a speed increase by only updating changed variables.
            If CStr(ItemData) = vw.lvwVars.Items(ItemIndex).SubItems(1).Text Then Exit Sub
            vw.lvwVars.Items(ItemIndex).SubItems(1).Text = CStr(ItemData)
        End If
    End Sub

    Private Function FindItem(ByVal CheckItemName As String) As Integer
        ' Checks for the existance of a variable in the watch list.
        ' Returns index of the variable if found.
        ' Returns -1 if not found.
        Dim FindIndex As Integer
        FindIndex = -1
        For z As Integer = 0 To vw.lvwVars.Items.Count - 1
            ' Names are matched without case, so "Score" and "SCORE" share one row. Each update
            ' scans the whole list.
            If UCase(CheckItemName) = UCase(vw.lvwVars.Items(z).SubItems(0).Text) Then
                FindIndex = z
                Exit For
            End If
        Next
        Return FindIndex
    End Function

    '
    ' CONSOLE WINDOW FUNCTIONS
    '

    Dim con As frmConsole
    Dim bConIsRunning As Boolean
    Sub con_StartConsole(ByVal PosX As Integer, ByVal PosY As Integer, ByVal Title As String, ByVal ControlBox As Integer, ByVal Width As Integer, ByVal Height As Integer)
        ' Starts the console window with default values to be overrided by the user if required.
        Dim FormPos As System.Drawing.Point
        ' Only one console runs at a time; later calls are ignored while it is open.
        If bConIsRunning = True Then Exit Sub
        con = New frmConsole
        FormPos.X = PosX
        FormPos.Y = PosY
        con.Location = FormPos
        con.Text = Title
        ' Only 1 shows the control box. Even then, its close button cannot close the window.
        If ControlBox = 1 Then
            con.ControlBox = True
        Else
            con.ControlBox = False
        End If
        con.Show()
        ' Sized after Show, as the form's auto-scaling on load would change the size.
        con.Width = Width
        con.Height = Height
        bConIsRunning = True
    End Sub

    Sub con_StopConsole()
        ' Stops the console window.
        If con Is Nothing Then Exit Sub
        ' Setting DialogResult lets the form's Closing handler allow the close.
        con.DialogResult = DialogResult.OK
        con.Close()
        bConIsRunning = False
    End Sub

    Sub con_NewMessage(ByVal Message As String)
        ' Displays the supplied message on the current console window.
        If con Is Nothing Then Exit Sub
        ' Replaces all existing console text.
        con.txtConsole.Text = Message
    End Sub

    Sub con_AppendMessage(ByVal Message As String)
        If con Is Nothing Then Exit Sub
        ' Adds a line break after each message, so successive calls stack as lines.
        con.txtConsole.AppendText(Message & vbNewLine)
    End Sub

End Class
