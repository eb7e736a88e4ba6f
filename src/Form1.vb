' Converts three tab-delimited exports (departments, rooms and events) into four tab-delimited
' output files named after a dataset. Buttons 1 to 3 pick the input files in that order. Each
' stores its path in a text box and its folder in TextBox4, and picking an earlier file resets the
' later ones to prompt text. TextBox4 is both where the next dialog opens and the output folder,
' which Button 6 can also set. Button 4 checks the selections, loads each file into a DataTable,
' normalises room values and event times, keeps one event per room slot, and writes the org
' structure, rooms, targets and events files.
Imports System
Imports System.IO
Imports System.Collections
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Data
Imports System.Data.DataTable

Public Class Form1

    ''' <summary>
    ''' Lets the user pick the departments file, starting in the folder of the running executable.
    ''' Its path goes to TextBox1 and its folder to TextBox4. Choosing it puts the prompt text back
    ''' into TextBox2 and TextBox3, so the rooms and events files must be picked again;
    ''' Button4_Click refuses to run while those prompts remain.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim P1 As Integer
        Dim OpenFileDialog1 As New OpenFileDialog
        Dim Path As String
        Dim strName As String
        Dim strName_Length As Integer
        Dim FolderName As String
        Dim Ctr As Integer

        ' The local variable named Path holds the executable's folder. Because it hides
        ' System.IO.Path inside this method, the separator test below names the class in full.
        Path = New System.IO.FileInfo(Application.ExecutablePath).DirectoryName
        'Title
        OpenFileDialog1.Title = "Please Select A CELCAT Departments File"
        'Initial path
        OpenFileDialog1.InitialDirectory = Path
        ' The dialog's result is not checked. Clearing FileName first means a cancelled dialog
        ' leaves it empty, which the length test then treats as "no file chosen", leaving all text
        ' boxes as they were.
        OpenFileDialog1.FileName = ""
        'File filters
        OpenFileDialog1.Filter = "Text Files(*.txt)|*.txt|All Files (*.*)|*.*"

        OpenFileDialog1.ShowDialog()

        strName = OpenFileDialog1.FileName
        strName_Length = Len(strName)

        If strName_Length = 0 Then
            Exit Sub
        End If

        ' P1 ends as the position of the last directory separator ("\" on Windows, "/" on Unix). For
        ' "C:\Data\Depts.txt", P1 is 8 and FolderName is "C:\Data".
        For Ctr = 1 To strName_Length
            If Mid$(strName, Ctr, 1) = System.IO.Path.DirectorySeparatorChar Then
                P1 = Ctr
            End If
        Next

        FolderName = Mid$(strName, 1, P1 - 1)
        TextBox1.Text = strName
        TextBox2.Text = "Please Select A CELCAT Rooms File...."
        TextBox3.Text = "Please Select A CELCAT Events File...."
        TextBox4.Text = FolderName

        'Default path
        OpenFileDialog1.InitialDirectory = FolderName

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Picks the rooms file, starting in the folder held in TextBox4. On success it stores the path
    ''' in TextBox2, resets TextBox3 to its prompt so the events file has to be picked afterwards,
    ''' and moves TextBox4 to the rooms file's folder. Cancelling leaves everything unchanged.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim P1 As Integer
        Dim OpenFileDialog1 As New OpenFileDialog
        Dim strName As String
        Dim strName_Length As Integer
        Dim FolderName As String
        Dim Ctr As Integer

        'Title
        OpenFileDialog1.Title = "Please Select A CELCAT Rooms File"
        'Initial path
        OpenFileDialog1.InitialDirectory = TextBox4.Text
        OpenFileDialog1.FileName = ""
        'File filters
        OpenFileDialog1.Filter = "Text Files(*.txt)|*.txt|All Files (*.*)|*.*"
        OpenFileDialog1.ShowDialog()

        strName = OpenFileDialog1.FileName
        strName_Length = Len(strName)

        If strName_Length = 0 Then
            Exit Sub
        End If

        For Ctr = 1 To strName_Length
            ' No local variable hides it here, so Path is System.IO.Path; the loop leaves P1 at
            ' the last separator, as in Button1_Click_1.
            If Mid$(strName, Ctr, 1) = Path.DirectorySeparatorChar Then
                P1 = Ctr
            End If
        Next

        FolderName = Mid$(strName, 1, P1 - 1)
        TextBox2.Text = strName
        TextBox3.Text = "Please Select A CELCAT Events File...."
        TextBox4.Text = FolderName

        OpenFileDialog1.InitialDirectory = FolderName
        Me.Refresh()


    End Sub

    ''' <summary>
    ''' Picks the events file the same way, but it only writes TextBox3 and TextBox4, so no earlier
    ''' selection is reset.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click

        Dim P1 As Integer
        Dim OpenFileDialog1 As New OpenFileDialog
        Dim strName As String
        Dim strName_Length As Integer
        Dim FolderName As String
        Dim Ctr As Integer

        'Title
        OpenFileDialog1.Title = "Please Select A CELCAT Events File"
        'Initial path
        OpenFileDialog1.InitialDirectory = TextBox4.Text
        OpenFileDialog1.FileName = ""
        'File filters
        OpenFileDialog1.Filter = "Text Files(*.txt)|*.txt|All Files (*.*)|*.*"
        OpenFileDialog1.ShowDialog()

        strName = OpenFileDialog1.FileName
        strName_Length = Len(strName)

        If strName_Length = 0 Then
            Exit Sub
        End If

        For Ctr = 1 To strName_Length
            If Mid$(strName, Ctr, 1) = Path.DirectorySeparatorChar Then
                P1 = Ctr
            End If
        Next

        FolderName = Mid$(strName, 1, P1 - 1)
        TextBox3.Text = strName
        TextBox4.Text = FolderName
        OpenFileDialog1.InitialDirectory = FolderName
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Lets the output folder be chosen directly, starting from whatever TextBox4 holds. If setting
    ''' SelectedPath throws, the dialog opens at the desktop instead. TextBox4 changes only when the
    ''' user confirms with OK, and it also steers where the next file dialog opens.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        Dim folderDialog1 As New FolderBrowserDialog

        folderDialog1.Description = "Please Select A Folder For The RUIS Files Output"

        Try
            folderDialog1.SelectedPath = TextBox4.Text
        Catch
            folderDialog1.RootFolder = System.Environment.SpecialFolder.Desktop
        End Try

        If (folderDialog1.ShowDialog() = DialogResult.OK) Then
            TextBox4.Text = folderDialog1.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole conversion in one pass: checks, then departments, rooms and events loaded
    ''' into three DataTables, then events sorted and reduced to one per slot, then four files
    ''' written into TextBox4's folder. Every early exit jumps to EndProc1. The departments and
    ''' rooms header lines are stored as data rows and filtered out at write time, while the events
    ''' header is never stored.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Dim strName As String
        Dim FolderName As String
        Dim i As Long
        Dim i2 As Long
        Dim i3 As Long
        Dim dt As DataTable
        Dim hdr As String
        Dim col As DataColumn
        Dim dv As DataView
        Dim DeptKey As String
        Dim DeptName As String
        Dim BenchmarkType As String
        Dim entry, fileentry As String
        Dim filename2 As String
        Dim filename3 As String
        Dim DATASETNAME As String
        Dim Index As Integer
        Dim k As Integer
        Dim RoomType As String
        Dim RowAdv As Integer
        Dim CSVHDR2 As String
        Dim UnknownFlag As Long
        Dim X As Integer
        Dim BookingA As String
        Dim BookingB As String


        Dim CSVHDR3 As String
        Dim RoomArea As Integer
        Dim Capacity As Integer

        ' The wait cursor and status text are set first, and DoEvents lets them paint before the
        ' long, blocking work runs on the UI thread.
        Label6.Text = "Loading Files......."
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        DATASETNAME = TextBox5.Text
        If DATASETNAME = "" Then
            MsgBox("Please enter a Dataset", MsgBoxStyle.Critical, "CELCAT RUIS Interface")
            GoTo EndProc1
        End If

        Index = Len(DATASETNAME)
        ' The dataset name becomes part of each output file name below, so characters Windows
        ' rejects in file names are refused here, reporting the first one found.
        For k = 1 To Index
            If Mid$(DATASETNAME, k, 1) = "/" Or Mid$(DATASETNAME, k, 1) = "\" Or _
                  Mid$(DATASETNAME, k, 1) = ":" Or Mid$(DATASETNAME, k, 1) = "*" Or _
                  Mid$(DATASETNAME, k, 1) = "?" Or Mid$(DATASETNAME, k, 1) = "<" Or _
                  Mid$(DATASETNAME, k, 1) = ">" Or Mid$(DATASETNAME, k, 1) = "|" Or _
                  Mid$(DATASETNAME, k, 1) = ControlChars.Quote Then
                MsgBox("The character " & Mid$(DATASETNAME, k, 1) & _
                      " is not allowed." & vbLf & vbLf & _
                      "Please enter another Dataset name.", MsgBoxStyle.Critical, "CMIS RUIS Interface")
                GoTo EndProc1
            End If
        Next

        strName = TextBox1.Text
        If strName = "" Then
            MsgBox("Please select a Departments file", MsgBoxStyle.Critical, "CELCAT RUIS Interface")
            GoTo EndProc1
        End If

        ' These prompt strings are what the picker buttons write into TextBox2 and TextBox3, so
        ' finding one means that file was never chosen or was reset by picking an earlier file.
        If TextBox2.Text = "Please Select A CELCAT Rooms File...." Then
            MsgBox("Rooms File Not Selected! Please try again.", MsgBoxStyle.Critical, "CELCAT RUIS Interface")
            GoTo EndProc1
        End If

        filename2 = TextBox2.Text
        If filename2 = "" Then
            MsgBox("Please select a Rooms file", MsgBoxStyle.Critical, "CELCAT RUIS Interface")
            GoTo EndProc1
        End If

        If TextBox3.Text = "Please Select A CELCAT Events File...." Then
            MsgBox("Events File Not Selected! Please try again.", MsgBoxStyle.Critical, "CELCAT RUIS Interface")
            GoTo EndProc1
        End If

        filename3 = TextBox3.Text
        If filename3 = "" Then
            MsgBox("Please select an Events file", MsgBoxStyle.Critical, "CELCAT RUIS Interface")
            GoTo EndProc1
        End If

        FolderName = TextBox4.Text
        If FolderName = "" Then
            MsgBox("Please select an output folder", MsgBoxStyle.Critical, "CELCAT RUIS Interface")
            GoTo EndProc1
        End If

        i = 0
        i2 = 0
        i3 = 0
        hdr = ""
        dt = New DataTable("DEPARTMENTS")

        'Define the table structure

        'Column 1 Key
        col = dt.Columns.Add("RowID", Type.GetType("System.Int32"))
        col.AllowDBNull = False
        col.Unique = True
        col.AutoIncrement = True
        col.AutoIncrementSeed = 1
        col.AutoIncrementStep = 1

        'Column 2
        col = dt.Columns.Add("FacultyKey", Type.GetType("System.String"))

        'Column 3
        col = dt.Columns.Add("FacultyName", Type.GetType("System.String"))

        'Column 4
        col = dt.Columns.Add("SchoolKey", Type.GetType("System.String"))

        'Column 5
        col = dt.Columns.Add("SchoolName", Type.GetType("System.String"))

        'Column 6
        col = dt.Columns.Add("DeptKey", Type.GetType("System.String"))

        'Column 7
        col = dt.Columns.Add("DeptName", Type.GetType("System.String"))

        ' Each line is split on tabs; i counts lines read, header included, starting at 1.
        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(strName)
            MyReader.TextFieldType = FieldType.Delimited
            MyReader.SetDelimiters(vbTab)

            While Not MyReader.EndOfData
                Try

                    'Process row
                    i = i + 1

                    Dim fields As String()
                    fields = MyReader.ReadFields

                    Dim docs As Object
                    docs = fields.ToArray

                    'Loop through the fields for validation
                    If i = 1 Then
                        ' The first six fields of the header line, joined without separators, must
                        ' spell the expected column names; any further fields are ignored.
                        Dim qt As String() = New String(5) {}

                        qt(0) = docs(0).ToString
                        qt(1) = docs(1).ToString
                        qt(2) = docs(2).ToString
                        qt(3) = docs(3).ToString
                        qt(4) = docs(4).ToString
                        qt(5) = docs(5).ToString

                        hdr = String.Concat(qt)

                        If hdr = "FacultyKeyFacultyNameSchoolKeySchoolNameDeptKeyDeptName" Then
                            'OK
                        Else
                            MsgBox("Invalid Departments File. Please Try Again", MsgBoxStyle.Critical, "CELCAT RUIS Interface")
                            ' Jumping out of the Using block still disposes the parser before
                            ' EndProc1 runs.
                            GoTo EndProc1
                        End If
                    Else
                        'Process row
                        'Assign Key and Name

                    End If


                    Dim FacultyKey As String
                    Dim FacultyName As String
                    Dim SchoolKey As String
                    Dim SchoolName As String

                    ' This runs for the header line as well as data lines, so the header is stored
                    ' as a row whose FacultyKey becomes "F_FacultyKey"; the org structure writer
                    ' skips that row by this value.
                    FacultyKey = docs(0).ToString
                    FacultyName = docs(1).ToString
                    SchoolKey = docs(2).ToString
                    SchoolName = docs(3).ToString
                    DeptKey = docs(4).ToString
                    DeptName = docs(5).ToString

                    'Write Data To Table
                    Dim RowA As DataRow

                    RowA = dt.NewRow

                    RowA.Item("RowID") = i
                    ' Keys get a one-letter prefix per level. For example, faculty key "SCI" is
                    ' stored as "F_SCI" and school "BIO" as "S_BIO". The unknown row added after
                    ' the rooms pass uses the same prefixes.
                    RowA.Item("FacultyKey") = "F_" & FacultyKey
                    RowA.Item("FacultyName") = FacultyName
                    RowA.Item("SchoolKey") = "S_" & SchoolKey
                    RowA.Item("SchoolName") = SchoolName
                    RowA.Item("DeptKey") = "D_" & DeptKey
                    RowA.Item("DeptName") = DeptName
                    dt.Rows.Add(RowA)

                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                End Try

            End While
        End Using


        'Now Process Rooms Data

        'Define the table structure
        Dim dtRooms As DataTable
        Dim Appliedhdr As String

        Dim RoomTypeList As Object
        Dim RoomTypeCount As Integer

        Dim RoomTypeFound As Integer

        Dim newrows As DataRow

        dtRooms = New DataTable("ROOMS")
        UnknownFlag = 0
        Appliedhdr = ""

        RoomTypeCount = 0
        RoomTypeFound = 0
        ' RoomTypeList starts with a single placeholder at index 0. The header line is read first,
        ' so its seventh field (or "Unknown" if blank) goes in at index 1, and types from data
        ' lines start at index 2, where the targets loop begins.
        RoomTypeList = New Object(RoomTypeCount) {}
        RoomTypeList(RoomTypeCount) = "Room Type List"

        'Column 1 Key
        col = dtRooms.Columns.Add("RowID", Type.GetType("System.Int32"))
        col.AllowDBNull = False
        col.Unique = True
        col.AutoIncrement = True
        col.AutoIncrementSeed = 1
        col.AutoIncrementStep = 1

        'Column 2
        col = dtRooms.Columns.Add("RoomKey", Type.GetType("System.String"))

        'Column 3
        col = dtRooms.Columns.Add("RoomName", Type.GetType("System.String"))

        'Column 4
        col = dtRooms.Columns.Add("RoomController", Type.GetType("System.String"))

        'Column 5
        col = dtRooms.Columns.Add("Campus", Type.GetType("System.String"))

        'Column 6
        col = dtRooms.Columns.Add("Precinct", Type.GetType("System.String"))

        'Column 7
        col = dtRooms.Columns.Add("Building", Type.GetType("System.String"))

        'Column 8
        col = dtRooms.Columns.Add("RoomType", Type.GetType("System.String"))

        'Column 9
        col = dtRooms.Columns.Add("BenchmarkType", Type.GetType("System.String"))

        'Column 10
        col = dtRooms.Columns.Add("Capacity", Type.GetType("System.Int32"))

        'Column 11
        col = dtRooms.Columns.Add("RoomArea", Type.GetType("System.Int32"))

        'Column 12
        col = dtRooms.Columns.Add("Bookable", Type.GetType("System.String"))

        'End Defining the table Structure

        'Process Rooms Data
        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(filename2)
            ' The rooms file is read the same tab-delimited way; i2 counts rooms lines, header
            ' included.
            MyReader.TextFieldType = FieldType.Delimited
            MyReader.SetDelimiters(vbTab)

            While Not MyReader.EndOfData
                Try
                    'Process row
                    i2 = i2 + 1

                    Dim fields As String()
                    fields = MyReader.ReadFields

                    Dim docs As Object
                    docs = fields.ToArray


                    'Loop through the fields for validation
                    If i2 = 1 Then
                        'Process header
                        Appliedhdr = docs(0) & docs(1) & docs(2) & docs(3) & docs(4)
                        ' Only the first five header fields are checked; columns 5 to 9 are read
                        ' by position with no header check.
                        If Appliedhdr = "RoomKeyNameRoomControllerCampusPrecinct" Then
                            'OK
                        Else
                            MsgBox("Invalid Rooms File. Please try again", MsgBoxStyle.Critical, "CELCAT RUIS Interface")
                            GoTo EndProc1
                        End If
                    Else
                        'Process row
                        'Assign Key and Name
                    End If

                    ' As in the departments pass, this runs for the header line too, so the header
                    ' becomes a row with RoomKey "RoomKey", which is dropped when the rooms file
                    ' is written.
                    Dim RoomKey As String
                    Dim RoomName As String
                    Dim RoomController As String
                    RoomKey = docs(0).ToString
                    RoomName = docs(1).ToString

                    If RoomName = "" Then
                        RoomName = "Unknown"
                    End If

                    ' A controller of "Unknown" or blank is renamed "Unknown Dept" and sets
                    ' UnknownFlag. After the pass, that flag adds one unknown faculty, school and
                    ' department row to the departments table, however many rooms were affected.
                    RoomController = docs(2).ToString
                    If RoomController = "Unknown" Then
                        UnknownFlag = 1
                        RoomController = "Unknown Dept"
                    End If
                    If RoomController = "" Then
                        UnknownFlag = 1
                        RoomController = "Unknown Dept"
                    End If

                    Dim Campus As String
                    Dim Precinct As String
                    Dim Building As String

                    Campus = docs(3).ToString

                    If Campus = "" Then
                        Campus = "Unknown"
                    End If

                    ' A blank precinct takes the campus value, so a room on campus "North" with no
                    ' precinct gets precinct "North". A blank campus has already become "Unknown"
                    ' by this point.
                    Precinct = docs(4).ToString

                    If Precinct = "" Then
                        Precinct = Campus
                    End If

                    Building = docs(5).ToString

                    If Building = "" Then
                        Building = "Unknown"
                    End If

                    RoomType = docs(6).ToString
                    If RoomType = "" Then
                        RoomType = "Unknown"
                    End If

                    ' Field 7 is not read; the benchmark type is always the room type, after its
                    ' blank-to-"Unknown" default.
                    BenchmarkType = RoomType

                    ' The field text is converted to Integer implicitly. A missing field, or text
                    ' that cannot convert (a blank, or the header's column name), throws and falls
                    ' back to 1. A capacity of 0 is also raised to 1, so 0 never reaches the area
                    ' default.
                    Try
                        Capacity = docs(8).ToString
                    Catch
                        Capacity = 1
                    End Try

                    If Capacity = 0 Then
                        Capacity = 1
                    End If

                    ' Area falls back to twice the capacity when field 9 is missing or not
                    ' convertible, and also when it reads 1. For example, capacity 25 with a blank
                    ' area gives an area of 50.
                    Try
                        RoomArea = docs(9).ToString
                    Catch
                        RoomArea = (Capacity * 2)
                    End Try

                    If RoomArea = 1 Then
                        RoomArea = (Capacity * 2)
                    End If

                    'FOR NOW ALL Rooms set to BOOKABLE = TRUE
                    Dim Bookable As String
                    Bookable = "Y"

                    newrows = dtRooms.NewRow

                    newrows("RowID") = i2
                    newrows("RoomKey") = RoomKey
                    newrows("RoomName") = RoomName
                    newrows("RoomController") = RoomController
                    newrows("Campus") = Campus
                    newrows("Precinct") = Precinct
                    newrows("Building") = Building
                    newrows("RoomType") = RoomType
                    newrows("BenchmarkType") = BenchmarkType
                    newrows("Capacity") = Capacity
                    newrows("RoomArea") = RoomArea
                    newrows("Bookable") = Bookable


                    dtRooms.Rows.Add(newrows)

                    'Populate the Room Types List Array
                    Dim loopCtr As Integer

                    ' A linear search keeps RoomTypeList free of duplicates, in order of
                    ' first appearance. RoomTypeFound is reset after each row.
                    For loopCtr = 0 To RoomTypeCount
                        If RoomTypeList(loopCtr) = RoomType Then
                            RoomTypeFound = 1
                        End If
                    Next

                    If RoomTypeFound = 0 Then
                        'Insert New Record
                        RoomTypeCount = RoomTypeCount + 1
                        ' ReDim Preserve grows the array by one slot and keeps earlier entries, so
                        ' RoomTypeCount is always the last used index.
                        ReDim Preserve RoomTypeList(RoomTypeCount)
                        RoomTypeList(RoomTypeCount) = RoomType
                    Else
                        'Is already present in RoomTypeList    
                    End If
                    RoomTypeFound = 0

                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                End Try

            End While
        End Using

        ' This row is added once, after all rooms are read. Its RowID is one past the last
        ' departments line number, so it cannot clash with the unique RowID column.
        If UnknownFlag > 0 Then
            newrows = dt.NewRow
            newrows("RowID") = i + 1
            newrows("FacultyKey") = "F_Unknown Faculty"
            newrows("FacultyName") = "Unknown Faculty"
            newrows("SchoolKey") = "S_Unknown School"
            newrows("SchoolName") = "Unknown School"
            newrows("DeptKey") = "D_Unknown Dept"
            newrows("DeptName") = "Unknown Dept"
            dt.Rows.Add(newrows)
        End If

        Label6.Text = "Processing Data......."
        Me.Refresh()

        'Process Events Data
        Dim dtEvents As DataTable
        ' Unlike the other two tables, this one stores only lines after the header, so no header
        ' filter is needed on output.
        dtEvents = New DataTable("EVENTS")
        i3 = 0
        Dim hdr2 As String
        hdr2 = ""

        'Define Table Structure
        'Column 1
        col = dtEvents.Columns.Add("RowID", Type.GetType("System.Int32"))
        col.AllowDBNull = False
        col.Unique = True
        col.AutoIncrement = True
        col.AutoIncrementSeed = 1
        col.AutoIncrementStep = 1

        'Column 2
        col = dtEvents.Columns.Add("EventKey", Type.GetType("System.String"))

        'Column 3
        col = dtEvents.Columns.Add("EventID", Type.GetType("System.String"))

        'Column 4
        col = dtEvents.Columns.Add("EventType", Type.GetType("System.String"))

        'Column 5
        col = dtEvents.Columns.Add("EventOwner", Type.GetType("System.String"))

        'Column 6
        col = dtEvents.Columns.Add("EventSize", Type.GetType("System.Int32"))

        'Column 7
        col = dtEvents.Columns.Add("RoomKey", Type.GetType("System.String"))

        'Column 8
        col = dtEvents.Columns.Add("Day", Type.GetType("System.String"))

        'Column 9
        col = dtEvents.Columns.Add("Start", Type.GetType("System.String"))


        'Column 10
        col = dtEvents.Columns.Add("Finish", Type.GetType("System.String"))

        'Column 11
        col = dtEvents.Columns.Add("Week", Type.GetType("System.String"))

        'Column 12
        col = dtEvents.Columns.Add("DoubleBooking", Type.GetType("System.String"))

        'Process Events Data
        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(filename3)
            ' i3 counts events lines, header included, and is built into each key, so keys stay
            ' distinct even when source keys repeat.
            MyReader.TextFieldType = FieldType.Delimited
            MyReader.SetDelimiters(vbTab)

            While Not MyReader.EndOfData
                Try
                    'Process row
                    i3 = i3 + 1

                    Dim fields As String()
                    fields = MyReader.ReadFields

                    Dim docs As Object
                    docs = fields.ToArray


                    'Loop through the fields for validation
                    If i3 = 1 Then
                        'Process header
                        hdr2 = docs(0) & docs(1) & docs(2) & docs(3) & docs(4)

                        ' Only the first five header names are checked; fields 5 to 9 are read by
                        ' position.
                        If hdr2 = "EventKeyEventIDEventTypeEventOwnerEventSize" Then
                            'OK
                        Else
                            MsgBox("Invalid Events File. Please try again", MsgBoxStyle.Critical, "CELCAT RUIS Interface")
                            GoTo EndProc1
                        End If
                    Else
                        'Process row
                        Dim EventKey As String
                        Dim EventID As String
                        Dim EventType As String
                        Dim EventOwner As String
                        Dim EventSize As Long
                        Dim RoomKey2 As String
                        Dim Day As String
                        Dim Start As String
                        Dim Finish As String
                        Dim Week As String
                        Dim DoubleBooking As String
                        Dim SizeNotNumeric As Boolean

                        EventKey = "KEY_" & DATASETNAME & "_" & i3 & "_" & docs(0).ToString

                        EventID = "ID_" & i3 & "_" & docs(1).ToString
                        EventType = docs(2).ToString
                        EventOwner = docs(3).ToString
                        ' A blank or non-numeric size is stored as 1.
                        SizeNotNumeric = Not IsNumeric(docs(4).ToString)
                        If SizeNotNumeric = True Then
                            EventSize = 1
                        Else
                            EventSize = docs(4).ToString
                        End If

                        ' A numeric size of 0 is raised to 1 as well, so sizes of 0 never reach
                        ' the table.
                        If EventSize = 0 Then
                            EventSize = 1
                        End If

                        RoomKey2 = docs(5).ToString
                        If RoomKey2 = "" Then
                            ' A row missing a room, day, start, finish or week, or whose start or
                            ' finish is not a time, is dropped by jumping past the row add. The label
                            ' sits inside the Try, so the loop carries on.
                            GoTo NEXTROW
                        End If

                        Day = docs(6).ToString
                        If Day = "" Then
                            GoTo NEXTROW
                        End If

                        Start = docs(7).ToString
                        ' A start that IsDate cannot parse drops the row.
                        If Not IsDate(Start) Then
                            GoTo NEXTROW
                        End If

                        'Round Down To nearest 30 Min Increment

                        Dim TimeResult As DateTime
                        Dim TimeString As String
                        Dim StartMinutes As Integer
                        Dim LeftOver As Integer
                        Dim CorrectMinutes As Integer

                        ' Formatting to "HH:mm" and assigning back to a DateTime keeps only the
                        ' hours and minutes of the source value. FormatDateTime with ShortTime
                        ' then gives a 24-hour "HH:mm" string whose characters 4 and 5 are the
                        ' minutes.
                        TimeResult = Format(CDate(Start), "HH:mm")
                        TimeString = FormatDateTime(TimeResult, DateFormat.ShortTime)

                        StartMinutes = Mid(TimeString, 4, 2)

                        ' Starts round down to the half hour. Minutes 1 to 29 are subtracted to
                        ' reach the hour, so 09:12 becomes 09:00. For minutes 31 to 59 the code
                        ' subtracts 30 minus (60 minus the minutes): 09:47 gives LeftOver 13,
                        ' CorrectMinutes 17 and a start of 09:30.
                        If StartMinutes = 0 Or StartMinutes = 30 Then
                            'Correct Rounding Already
                        Else
                            If StartMinutes < 31 Then
                                'If less that 30 minutes then Round Down
                                TimeResult = DateAdd(DateInterval.Minute, -StartMinutes, TimeResult)
                            Else
                                'If more than 30 minutes then round down
                                LeftOver = 60 - StartMinutes
                                CorrectMinutes = 30 - LeftOver
                                TimeResult = DateAdd(DateInterval.Minute, -CorrectMinutes, TimeResult)
                            End If
                        End If
                        Start = Format(TimeResult, "HH:mm")

                        Finish = docs(8).ToString
                        ' IsDate rejects "24:00", so a midnight finish is rewritten to 23:30
                        ' before the check, and the row is kept rather than dropped.
                        If Finish = "24:00" Or Finish = "24:00:00" Then
                            Finish = "23:30"
                        End If
                        If Not IsDate(Finish) Then
                            GoTo NEXTROW
                        End If

                        Dim TimeResult2 As DateTime
                        Dim TimeString2 As String
                        Dim FinishMinutes As Integer
                        Dim LeftOver1 As Integer

                        TimeResult2 = Format(CDate(Finish), "HH:mm")
                        TimeString2 = FormatDateTime(TimeResult2, DateFormat.ShortTime)

                        FinishMinutes = Mid(TimeString2, 4, 2)

                        ' Finishes round up. Minutes 1 to 29 gain 30 minus the minutes to reach
                        ' the half hour, so 10:10 becomes 10:30. Minutes 31 to 59 gain 60 minus
                        ' the minutes to reach the next hour, so 10:45 becomes 11:00. A finish of
                        ' 23:45 becomes 00:00, since only the time is formatted.
                        If FinishMinutes = 0 Or FinishMinutes = 30 Then
                            'Correct Rounding Already
                        Else
                            If FinishMinutes < 31 Then
                                'If less that 30 minutes then Round Up
                                LeftOver1 = 30 - FinishMinutes
                                TimeResult2 = DateAdd(DateInterval.Minute, LeftOver1, TimeResult2)
                            Else
                                'If more than 30 minutes then Round Up
                                LeftOver1 = 60 - FinishMinutes
                                TimeResult2 = DateAdd(DateInterval.Minute, LeftOver1, TimeResult2)
                            End If
                        End If

                        Finish = Format(TimeResult2, "HH:mm")

                        Week = docs(9).ToString
                        If Week = "" Then
                            GoTo NEXTROW
                        End If

                        ' The slot key joins room, day, rounded start, rounded finish and week,
                        ' e.g. "R101_Mon_09:00_10:30_1-12". Because the times are rounded first,
                        ' events in the same room starting at 09:05 and 09:20 with the same finish
                        ' share one key.
                        DoubleBooking = RoomKey2 & "_" & Day & "_" & Start & "_" & Finish & "_" & Week

                        'Write Data To Table
                        Dim RowB As DataRow

                        RowB = dtEvents.NewRow

                        RowB.Item("RowID") = i3
                        RowB.Item("EventKey") = EventKey
                        RowB.Item("EventID") = EventID
                        RowB.Item("EventType") = EventType
                        RowB.Item("EventOwner") = EventOwner
                        RowB.Item("EventSize") = EventSize
                        RowB.Item("RoomKey") = RoomKey2
                        RowB.Item("Day") = Day
                        RowB.Item("Start") = Start
                        RowB.Item("Finish") = Finish
                        RowB.Item("Week") = Week
                        RowB.Item("DoubleBooking") = DoubleBooking
                        dtEvents.Rows.Add(RowB)
                    End If


NextRow:
                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                End Try

            End While

        End Using

        Label6.Text = "Preparing For Output......."
        Me.Refresh()

        'Sort by Double Booking ID then by Event Size

        dv = dtEvents.DefaultView()
        ' Sorting puts events with the same slot key next to each other, largest size first, so
        ' the pass below can keep the first event of each run.
        dv.Sort = "DoubleBooking ASC, EventSize DESC"

        RowAdv = 0
        Dim NewArr As Object
        ' The array is 13 rows by one column per event, because ReDim Preserve can only resize the
        ' last dimension. Entries 0 to 10 hold table columns 1 to 11, entry 10 being the slot key,
        ' and entry 11 is a keep flag starting at "1". The array always grows one column ahead, so
        ' after the loop RowAdv equals the event count and the last column is empty.
        NewArr = New Object(12, RowAdv) {}
        For Each DocumentRow2 As DataRowView In dv
            Dim EventsRow As DataRow
            EventsRow = DocumentRow2.Row

            NewArr(0, RowAdv) = EventsRow.Item(1).ToString
            NewArr(1, RowAdv) = EventsRow.Item(2).ToString
            NewArr(2, RowAdv) = EventsRow.Item(3).ToString
            NewArr(3, RowAdv) = EventsRow.Item(4).ToString
            NewArr(4, RowAdv) = EventsRow.Item(5).ToString
            NewArr(5, RowAdv) = EventsRow.Item(6).ToString
            NewArr(6, RowAdv) = EventsRow.Item(7).ToString
            NewArr(7, RowAdv) = EventsRow.Item(8).ToString
            NewArr(8, RowAdv) = EventsRow.Item(9).ToString
            NewArr(9, RowAdv) = EventsRow.Item(10).ToString
            NewArr(10, RowAdv) = EventsRow.Item(11).ToString
            NewArr(11, RowAdv) = "1"

            RowAdv = RowAdv + 1
            ReDim Preserve NewArr(12, RowAdv)

        Next

        ' Each event is compared with the next one, and a follower with the same slot key is
        ' flagged "0". For one slot holding sizes 40, 25 and 10, the flags become 1, 0, 0. The
        ' final comparison reaches the empty trailing column, whose key is Nothing and never
        ' matches a real key.
        For X = 0 To RowAdv - 1
            BookingA = NewArr(10, X)
            BookingB = NewArr(10, X + 1)

            If BookingB = BookingA Then
                NewArr(11, X + 1) = "0"
                'Mark Duplicate as zero
            Else
                'Continue - not duplicated
            End If

        Next

        Label6.Text = "Writing RUIS Files......."
        Me.Refresh()

        'Write RUIS File

        'Open text file
        Dim EntryFlag As String
        Dim ExportFile As FileStream
        Dim ExportWriter As StreamWriter
        Dim FullPath As String
        Dim CSVHDR6 As String


        CSVHDR6 = ""

        ' Each output file name is the chosen folder, the dataset name and a fixed suffix.
        ' FileMode.Create overwrites any existing file of that name.
        FullPath = FolderName & "\" & DATASETNAME & " RUIS Org Structure.txt"

        ExportFile = New FileStream(FullPath, FileMode.Create, FileAccess.Write, FileShare.None)
        ExportWriter = New StreamWriter(ExportFile)
        CSVHDR6 = "FacultyKey" & vbTab & "FacultyName" & vbTab & "SchoolKey" & vbTab & "SchoolName" & vbTab & _
                        "DeptKey" & vbTab & "DeptName"
        ExportWriter.WriteLine(CSVHDR6)

        ' The view has no sort set, so departments are written in the order they were read, with
        ' the unknown row last when it exists.
        dv = dt.DefaultView()

        For Each DocumentRow As DataRowView In dv
            'Loop through each record
            Dim DeptsRow As DataRow
            DeptsRow = DocumentRow.Row

            If DeptsRow.Item(1).ToString = "F_FacultyKey" Then
                'Do Not Print Out
            Else

                ' RowID (item 0) is not written; items 1 to 6 follow the header's column order.
                fileentry = DeptsRow.Item(1).ToString & vbTab & DeptsRow.Item(2).ToString & vbTab & DeptsRow.Item(3).ToString & vbTab & _
                    DeptsRow.Item(4).ToString & vbTab & DeptsRow.Item(5).ToString & vbTab & DeptsRow.Item(6).ToString
                ExportWriter.WriteLine(fileentry)

            End If
        Next

        'Close Txt File
        If Not ExportWriter Is Nothing Then
            ' Closing the writer also closes the FileStream beneath it, so ExportFile can be
            ' reused for the next file.
            ExportWriter.Flush()
            ExportWriter.Close()
        End If

        FullPath = FolderName & "\" & DATASETNAME & " RUIS Rooms.txt"

        ExportFile = New FileStream(FullPath, FileMode.Create, FileAccess.Write, FileShare.None)
        ExportWriter = New StreamWriter(ExportFile)

        'Write - RUIS Rooms File

        CSVHDR3 = "RoomKey" & vbTab & "Name" & vbTab & "RoomController" & vbTab & "Campus" & vbTab & "Precinct" & vbTab & _
        "Building" & vbTab & "RoomType" & vbTab & "BenchmarkType" & vbTab & "Capacity" & vbTab & "RoomArea" & vbTab & "Bookable" & vbTab & "NTUsage"
        ' The header names twelve columns, but each room line carries eleven values ending with
        ' Bookable, so the NTUsage column gets no value.
        ExportWriter.WriteLine(CSVHDR3)


        dv = dtRooms.DefaultView()


        For Each DocumentRow As DataRowView In dv
            'Loop through each record
            Dim RoomsRow As DataRow
            RoomsRow = DocumentRow.Row

            If RoomsRow.Item(1).ToString = "RoomKey" Then
                'Do Not Print Out

            Else
                fileentry = RoomsRow.Item(1).ToString & vbTab & RoomsRow.Item(2).ToString & vbTab & RoomsRow.Item(3).ToString & vbTab & _
                RoomsRow.Item(4).ToString & vbTab & RoomsRow.Item(5).ToString & vbTab & RoomsRow.Item(6).ToString & vbTab & _
                RoomsRow.Item(7).ToString & vbTab & RoomsRow.Item(8).ToString & vbTab & RoomsRow.Item(9).ToString & vbTab & _
                RoomsRow.Item(10).ToString & vbTab & RoomsRow.Item(11).ToString
                ExportWriter.WriteLine(fileentry)

            End If
        Next

        'Close Txt File
        If Not ExportWriter Is Nothing Then
            ExportWriter.Flush()
            ExportWriter.Close()
        End If


        'Now The Targets List Output

        FullPath = FolderName & "\" & DATASETNAME & " RUIS Targets.txt"

        ExportFile = New FileStream(FullPath, FileMode.Create, FileAccess.Write, FileShare.None)
        ExportWriter = New StreamWriter(ExportFile)

        'Write - RUIS Target File

        CSVHDR3 = "Name" & vbTab & "Room Type" & vbTab & "RFF" & vbTab & "SOF" & vbTab & "SqMPerSeat" & vbTab & _
        "MaxHrsPW" & vbTab & "MaxLoadPerEvent" & vbTab & "Comment"
        ExportWriter.WriteLine(CSVHDR3)

        ' The loop starts at index 2, skipping the placeholder and the header line's entry. Each
        ' remaining room type gets one line with the same fixed target values and today's date as
        ' dd/MM/yyyy.
        For X = 2 To RoomTypeCount

            entry = DATASETNAME & " Targets" & vbTab & RoomTypeList(X) & vbTab & "70" & vbTab & "80" & vbTab & _
               "2.0" & vbTab & "40" & vbTab & "100" & vbTab & "Created on: " & _
               Format(Date.Now, "dd/MM/yyyy")

            ExportWriter.WriteLine(entry)

        Next

        'Close Txt File
        If Not ExportWriter Is Nothing Then
            ExportWriter.Flush()
            ExportWriter.Close()
        End If

        EntryFlag = "1"

        FullPath = FolderName & "\" & DATASETNAME & " RUIS Events.txt"

        ExportFile = New FileStream(FullPath, FileMode.Create, FileAccess.Write, FileShare.None)
        ExportWriter = New StreamWriter(ExportFile)
        CSVHDR2 = "EventKey" & vbTab & "EventID" & vbTab & "EventType" & vbTab & "EventOwner" & vbTab & "EventSize" & vbTab & _
        "RoomKey" & vbTab & "Day" & vbTab & "Start" & vbTab & "Finish" & vbTab & "Week"

        ExportWriter.WriteLine(CSVHDR2)

        ' The loop runs up to RowAdv, the empty trailing column. Its flag is Nothing rather than
        ' "1", so nothing is written for it. Only events flagged "1" are written, with ten fields
        ' each; the slot key itself is not output.
        For X = 0 To RowAdv
            EntryFlag = NewArr(11, X)
            If EntryFlag = "1" Then
                fileentry = NewArr(0, X) & vbTab & NewArr(1, X) & vbTab & NewArr(2, X) & vbTab & NewArr(3, X) & vbTab & _
                NewArr(4, X) & vbTab & NewArr(5, X) & vbTab & NewArr(6, X) & vbTab & NewArr(7, X) & vbTab & NewArr(8, X) & vbTab & _
                NewArr(9, X)
                ExportWriter.WriteLine(fileentry)
            Else
                'This statement does NOT need to be written as a record as it is an event that overlaps from a preceding timeslot
            End If
        Next

        If Not ExportWriter Is Nothing Then
            ExportWriter.Flush()
            ExportWriter.Close()
        End If

        Label6.Text = "RUIS Files Successfully Written!"

' Reached after the last file is written and also from every GoTo on invalid input, so the cursor
' is always restored. Only the first path reports success.
EndProc1:
        Me.Refresh()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        System.Windows.Forms.Application.DoEvents()
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Ends the application.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Application.Exit()
    End Sub
End Class
