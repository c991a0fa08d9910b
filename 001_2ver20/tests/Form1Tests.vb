Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports NPOI.HSSF.UserModel
Imports _2次元ラーメン構造解析ver2._0

''' <summary>
''' Each job through Form1 as the program joins it: the test opens a workbook with Button7, answering
''' its file dialog, then raises a button's Click, and reads the drawing file of the AutoCAD stand-in
''' and the workbook's cells.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own random temp folder for the drawing, picks and workbook files; xUnit
    ''' builds a new instance per test, and Dispose deletes the folder with everything in it.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly Drawing As String = Path.Combine(Folder, "drawing.txt")
    Private ReadOnly Picks As String = Path.Combine(Folder, "picks.txt")
    Private ReadOnly Book As String = Path.Combine(Folder, "frame.xls")
    ''' <summary>
    ''' Texts of the message boxes closed by CloseMessageBox, in the order they appeared.
    ''' </summary>
    Private ReadOnly Said As New List(Of String)
    ''' <summary>
    ''' Set by AnswerWorkbookDialog, which every test reaches directly or through Open; it is
    ''' Nothing until then, so Dispose checks it.
    ''' </summary>
    Private Form As Form1

    ' A portal frame 6 wide and 4 high: text height 6/40.
    Private Shared ReadOnly PortalNodes As Double()() = {New Double() {1, 0, 0}, New Double() {2, 0, 4}, New Double() {3, 6, 4}, New Double() {4, 6, 0}}
    ''' <summary>
    ''' Element number, node i, node j, then 1, the number of the only row that Open writes to the
    ''' material sheet.
    ''' </summary>
    Private Shared ReadOnly PortalElements As Double()() = {New Double() {1, 1, 2, 1}, New Double() {2, 2, 3, 1}, New Double() {3, 3, 4, 1}}
    ''' <summary>
    ''' Node, then fixity flags for x, y and rotation; node 4 is free to rotate, so Button5 draws it
    ''' as 110 against 111 for node 1.
    ''' </summary>
    Private Shared ReadOnly PortalSupports As Double()() = {New Double() {1, 1, 1, 1}, New Double() {4, 1, 1, 0}}
    ''' <summary>
    ''' Node, Fx, Fy, moment: node 2 gets 10 along x (angle 0, size 10) and node 3 gets 20 downwards
    ''' with moment 5 (angle -90, size 20).
    ''' </summary>
    Private Shared ReadOnly PortalLoads As Double()() = {New Double() {2, 10, 0, 0}, New Double() {3, 0, -20, 5}}
    ' A cantilever of two elements up the y axis, fixed at node 1, P = 1 along x at its tip: EI = 1000, L = 2.
    Private Shared ReadOnly BeamNodes As Double()() = {New Double() {1, 0, 0}, New Double() {2, 0, 1}, New Double() {3, 0, 2}}
    ''' <summary>
    ''' Each element is 1 long, so node 2 sits halfway up the L = 2 beam.
    ''' </summary>
    Private Shared ReadOnly BeamElements As Double()() = {New Double() {1, 1, 2, 1}, New Double() {2, 2, 3, 1}}
    Private Shared ReadOnly BeamSupports As Double()() = {New Double() {1, 1, 1, 1}}
    ''' <summary>
    ''' Fx = 1 at node 3 is perpendicular to the beam, so there is no axial force and the tip keeps
    ''' its y.
    ''' </summary>
    Private Shared ReadOnly BeamLoads As Double()() = {New Double() {3, 1, 0, 0}}
    ' E, A, I, DZ
    Private Shared ReadOnly Material As Double() = {1000, 1, 1, 0.5}

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Environment.SetEnvironmentVariable("ACAD_DRAWING", Drawing)
        Environment.SetEnvironmentVariable("ACAD_PICKS", Picks)
        File.WriteAllText(Picks, "")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Form IsNot Nothing Then Form.Dispose()
        ' Recursive, so the drawing, picks and workbook files go with the folder.
        Directory.Delete(Folder, True)
    End Sub

    '--- the jobs ---

    <Fact>
    Public Sub NodeDisplay_writes_each_node_number_at_the_node()
        Open(PortalNodes, PortalElements, PortalSupports, PortalLoads)
        Press("Button3")
        ' Label8 shows the node count read from the sheet: four rows under the header.
        Assert.Equal("4", Control("Label8").Text)
        ' A layer and an elevation line, then one text per node at its coordinates with z = 0, in
        ' sheet order.
        Assert.Equal({"_-LAYER|M|節点||", "_ELEV|0|0.0|", "_TEXT|BL|0,0,0|0.15|0|1||", "_TEXT|BL|0,4,0|0.15|0|2||",
                      "_TEXT|BL|6,4,0|0.15|0|3||", "_TEXT|BL|6,0,0|0.15|0|4||"}, DrawingLines())
    End Sub

    <Fact>
    Public Sub ElementDisplay_draws_each_element_and_its_number_at_the_midpoint()
        Open(PortalNodes, PortalElements, PortalSupports, PortalLoads)
        Press("Button4")
        ' Each element's line runs from node i to node j and its number sits at the midpoint, so
        ' (0,4) to (6,4) puts it at 3,4.
        Assert.Equal({"_-LAYER|M|要素||", "_ELEV|0|0.0|",
                      "_LINE|0,0|0,4||", "_TEXT|MC|0,2,0|0.15|0|1||",
                      "_LINE|0,4|6,4||", "_TEXT|MC|3,4,0|0.15|0|2||",
                      "_LINE|6,4|6,0||", "_TEXT|MC|6,2,0|0.15|0|3||"}, DrawingLines())
    End Sub

    <Fact>
    Public Sub SupportDisplay_inserts_a_mark_with_the_node_and_its_flags_in_x_y_rotation_order()
        Open(PortalNodes, PortalElements, PortalSupports, PortalLoads)
        Press("Button5")
        ' The flag digits come from columns 2 to 4 of each support row: {1,1,1} gives 111 and
        ' {1,1,0} gives 110.
        Assert.Equal({"_-LAYER|M|境界||", "_ELEV|0|0.0|", "_-INSERT|", "固定|S|0.15|0,0,0|0|1|111|",
                      "_-INSERT|", "固定|S|0.15|6,0,0|0|4|110|"}, DrawingLines())
    End Sub

    <Fact>
    Public Sub LoadDisplay_inserts_a_mark_along_the_force_with_its_size_and_moment()
        Open(PortalNodes, PortalElements, PortalSupports, PortalLoads)
        Press("Button9")
        ' The angle is that of the force vector and the size is its length: (10, 0) gives 0 and
        ' 10, (0, -20) gives -90 and 20, with the moment last.
        Assert.Equal({"_-LAYER|M|荷重||", "_ELEV|0|0.0|", "_-INSERT|", "荷重|S|0.15|0,4,0|0|10|0|",
                      "_-INSERT|", "荷重|S|0.15|6,4,0|-90|20|5|"}, DrawingLines())
    End Sub

    <Fact>
    Public Sub Calculation_of_a_cantilever_transfers_the_hand_results_to_the_workbook()
        Open(BeamNodes, BeamElements, BeamSupports, BeamLoads)
        ' Button10 stays disabled until a calculation has run.
        Assert.False(Control("Button10").Enabled)
        Press("Button6")
        Assert.True(Control("Button1").Enabled)
        Assert.True(Control("Button10").Enabled)
        ' Button8 writes the results into the workbook; the Excel stub saves on every cell set, so
        ' ReadBook sees them at once.
        Press("Button8")
        Dim wb = ReadBook()
        Dim nodes = wb.GetSheetAt(0)
        ' GetRow(10) holds the result headings, beside the node inputs in columns E to G, so node
        ' n's results are on GetRow(10 + n).
        Assert.Equal({"変位X", "変位Y", "回転角"}, {4, 5, 6}.Select(Function(c) nodes.GetRow(10).GetCell(c).StringCellValue))
        ' Tip deflection PL³/3EI along the load and rotation PL²/2EI, clockwise.
        Assert.Equal(8 / 3000, nodes.GetRow(13).GetCell(4).NumericCellValue, 6)
        ' No axial force acts, so the tip does not move along the beam's y axis.
        Assert.Equal(0, nodes.GetRow(13).GetCell(5).NumericCellValue, 6)
        Assert.Equal(-4 / 2000, nodes.GetRow(13).GetCell(6).NumericCellValue, 6)
        ' Node 1 is fixed in x, y and rotation, so its results are zero.
        Assert.Equal(0, nodes.GetRow(11).GetCell(4).NumericCellValue, 9)
        Dim elements = wb.GetSheetAt(2)
        ' Element result headings sit in GetRow(8) from column E; element n's results are on
        ' GetRow(8 + n).
        Assert.Equal({"N1", "Q1", "M1", "N2", "Q2", "M2", "応力I", "応力J"}, Enumerable.Range(4, 8).Select(Function(c) elements.GetRow(8).GetCell(c).StringCellValue))
        ' Element 1 at the fixed end: shear P, moment PL; its stress |M|/DZ; element 2 ends at the free tip.
        Dim expected = {0, 1, 2, 0, -1, -1, 4, 2}
        ' Worked: M1 = PL = 1·2 = 2 and M2 = -P·1 = -1 at node 2, so stress I = 2/0.5 = 4 and
        ' stress J = 1/0.5 = 2; N is 0 because the load is perpendicular.
        For c = 0 To 7
            Assert.Equal(expected(c), elements.GetRow(9).GetCell(c + 4).NumericCellValue, 3)
        Next
        ' Column 9 is M2 and column 11 is stress J of element 2.
        Assert.Equal(0, elements.GetRow(10).GetCell(9).NumericCellValue, 3)
        Assert.Equal(0, elements.GetRow(10).GetCell(11).NumericCellValue, 3)
    End Sub

    <Fact>
    Public Sub HighStress_shows_the_range_and_redraws_the_n_most_stressed_elements()
        Open(BeamNodes, BeamElements, BeamSupports, BeamLoads)
        Press("Button6")
        ' TextBox2 holds n, the number of elements to redraw.
        Control("TextBox2").Text = "1"
        Press("Button1")
        ' Label17 reads max～min over all end stresses: 4 at element 1's fixed end and 0 at element
        ' 2's tip.
        Dim range = Control("Label17").Text.Split("～"c).Select(Function(v) CDbl(v)).ToArray()
        Assert.Equal(4, range(0), 3)
        Assert.Equal(0, range(1), 3)
        Dim lines = DrawingLines()
        Assert.Equal({"_-LAYER|M|高応力||", "_ELEV|0|0.0|", "_LINE|0,0|0,1||"}, lines.Take(3))
        ' Text height 0.05 is 2/40 for this frame, which is 2 high, as 0.15 is 6/40 for the
        ' portal; field 5 is the element's stress.
        Assert.StartsWith("_TEXT|MC|0,0.5,0|0.05|0|", lines(3))
        Assert.Equal(4, CDbl(lines(3).Split("|"c)(5)), 3)
        ' Only element 1 is drawn, because n = 1 leaves element 2 out.
        Assert.Equal(4, lines.Length)
    End Sub

    <Fact>
    Public Sub DisplacementDiagram_draws_the_frame_displaced_by_the_factor()
        Open(BeamNodes, BeamElements, BeamSupports, BeamLoads)
        Press("Button6")
        Control("TextBox1").Text = "300"
        Press("Button10")
        Dim lines = DrawingLines()
        Assert.Equal({"_-LAYER|M|変位||", "_ELEV|0|0.0|"}, lines.Take(2))
        ' The tip moves 300·PL³/3EI = 0.8 along x, node 2 300·Px²(3L-x)/6EI = 0.25 at x = 1.
        Dim tip = lines(3).Split("|"c)(2).Split(","c).Select(Function(v) CDbl(v)).ToArray()
        Assert.Equal(0.8, tip(0), 3)
        Assert.Equal(2, tip(1), 3)
        ' Node 2: 300·1·1²·(3·2 − 1)/(6·1000) = 300·5/6000 = 0.25.
        Dim mid = lines(2).Split("|"c)(2).Split(","c).Select(Function(v) CDbl(v)).ToArray()
        Assert.Equal(0.25, mid(0), 3)
        ' Element 1 still starts at the fixed node's own position.
        Assert.Equal("_LINE|0,0", lines(2).Substring(0, 9))
    End Sub

    <Fact>
    Public Sub NodeInput_writes_the_picked_points_from_the_active_cell_down_until_stopped()
        File.WriteAllText(Picks, "1.5,2.25,0" & vbLf & "-3,4.125,7" & vbLf)
        ' Active cell B21 (index 20): node input writes from this row down, in columns B to D.
        Open(PortalNodes, PortalElements, PortalSupports, PortalLoads, activeRow:=20)
        Dim stopper As Form2 = Member("frmForm2")
        ' Timer ticks run only on this thread's message loop, so this is queued before Press.
        ' Three _id commands in the drawing mean both points have been taken and a third is
        ' waiting, so the stop comes after two rows.
        WhileModal(Function()
                       If DrawingLines().Count(Function(l) l.Contains("_id")) < 3 Then Return False
                       DirectCast(Member(stopper, GetType(Form2), "Button1"), Button).PerformClick()
                       Return True
                   End Function)
        Press("Button2")
        ' Joining the input thread lets its cell writes finish before the workbook is read.
        DirectCast(Member("myThread"), Threading.Thread).Join()
        Dim sheet = ReadBook().GetSheetAt(0)
        Assert.Equal({1.5, 2.25, 0}, {1, 2, 3}.Select(Function(c) sheet.GetRow(20).GetCell(c).NumericCellValue))
        Assert.Equal({-3, 4.125, 7}, {1, 2, 3}.Select(Function(c) sheet.GetRow(21).GetCell(c).NumericCellValue))
        ' No third row: the point request still waiting when input stopped writes nothing.
        Assert.Null(sheet.GetRow(22))
    End Sub

    '--- the rules the jobs rest on ---

    <Fact>
    Public Sub Cancelling_the_workbook_dialog_leaves_the_jobs_disabled()
        ' With the dialog cancelled, no workbook is loaded.
        AnswerWorkbookDialog("cancelButton")
        Assert.All({"Button2", "Button3", "Button4", "Button5", "Button6", "Button8", "Button9"}, Sub(b) Assert.False(Control(b).Enabled))
    End Sub

    <Fact>
    Public Sub Without_AutoCAD_a_display_button_says_so_and_sends_nothing()
        ' Clearing ACAD_DRAWING stands for AutoCAD not running.
        Environment.SetEnvironmentVariable("ACAD_DRAWING", Nothing)
        Open(PortalNodes, PortalElements, PortalSupports, PortalLoads)
        ' Closes the warning and keeps its text in Said.
        WhileModal(AddressOf CloseMessageBox)
        Press("Button3")
        Assert.Contains("AUTOCADを取得できません", Said.Single())
        Assert.False(File.Exists(Drawing))
    End Sub

    <Fact>
    Public Sub A_busy_command_line_stops_a_display_before_any_command()
        ' Node input with no click left leaves AutoCAD's _id waiting for a point.
        Open(PortalNodes, PortalElements, PortalSupports, PortalLoads)
        WhileModal(Function()
                       ' Stops at the first tick; the picks file is empty, so the first _id is
                       ' left waiting.
                       DirectCast(Member(Member("frmForm2"), GetType(Form2), "Button1"), Button).PerformClick()
                       Return True
                   End Function)
        Press("Button2")
        DirectCast(Member("myThread"), Threading.Thread).Join()
        ' Lines already written by node input, so the assertion below counts only Button4's
        ' output.
        Dim before = DrawingLines().Length
        WhileModal(AddressOf CloseMessageBox)
        Press("Button4")
        Assert.Equal("AUTOCADのｺﾏﾝﾄが終了していません。", Said.Single())
        Assert.Equal(before, DrawingLines().Length)
    End Sub

    <Fact>
    Public Sub A_sheet_with_no_rows_under_its_header_counts_zero()
        ' An empty loads array leaves the 荷重 sheet with only its header row.
        Open(PortalNodes, PortalElements, PortalSupports, New Double()() {})
        Press("Button9")
        Assert.Equal("0", Control("Label12").Text)
        ' Label11 shows 2, matching the two support rows.
        Assert.Equal("2", Control("Label11").Text)
        ' Only the layer and elevation lines appear, because there is no load to insert.
        Assert.Equal({"_-LAYER|M|荷重||", "_ELEV|0|0.0|"}, DrawingLines())
    End Sub

    '--- helpers ---

    Private Sub Open(ByVal nodes As Double()(), ByVal elements As Double()(), ByVal supports As Double()(), ByVal loads As Double()(), Optional ByVal activeRow As Integer = 0)
        Dim wb As New HSSFWorkbook()
        ' Sheet order matters: the tests read results by index, 0 for nodes and 2 for elements.
        Dim sheets = {wb.CreateSheet("節点"), wb.CreateSheet("材料"), wb.CreateSheet("要素"), wb.CreateSheet("境界"), wb.CreateSheet("荷重")}
        ' Header rows are 10 for nodes, 2 for materials and 8 for the rest; data starts on the row
        ' below.
        Fill(sheets(0), 10, "節点", nodes)
        Fill(sheets(1), 2, "材料", {New Double() {1, 0, Material(0), Material(1), Material(2), Material(3)}})
        ' Replaces the 0 that Fill put in column B of the material row with the material name.
        sheets(1).GetRow(3).GetCell(1).SetCellValue("鋼")
        Fill(sheets(2), 8, "要素", elements)
        Fill(sheets(3), 8, "節点", supports)
        Fill(sheets(4), 8, "節点", loads)
        ' Saved in the file; the Excel stub's ActiveCell reads it back, so node input starts from
        ' this row.
        sheets(0).SetActiveCell(activeRow, 1)
        Using stream As New FileStream(Book, FileMode.Create)
            wb.Write(stream)
        End Using
        AnswerWorkbookDialog("openSaveButton")
    End Sub

    ' Presses Excelを開く on a new Form1 and answers its file dialog with Book and the named button.
    Private Sub AnswerWorkbookDialog(ByVal button As String)
        ' Form1 is created here, so each test works on a fresh form.
        Form = New Form1()
        Dim dialog As FileDialog = Member("OpenFileDialog1")
        ' Queued before Press("Button7") because the file dialog blocks it; the path goes into the
        ' combo box, then the named button answers.
        WhileModal(Function()
                       DirectCast(Member(dialog, GetType(FileDialog), "fileNameComboBox"), ComboBox).Text = Book
                       DirectCast(Member(dialog, GetType(FileDialog), button), Button).PerformClick()
                       Return True
                   End Function)
        Press("Button7")
    End Sub

    Private Shared Sub Fill(ByVal sheet As NPOI.SS.UserModel.ISheet, ByVal header As Integer, ByVal title As String, ByVal rows As Double()())
        ' The title goes in column A of the header row; with no rows, only the header exists.
        sheet.CreateRow(header).CreateCell(0).SetCellValue(title)
        For r = 0 To rows.Length - 1
            Dim row = sheet.CreateRow(header + 1 + r)
            For c = 0 To rows(r).Length - 1
                row.CreateCell(c).SetCellValue(rows(r)(c))
            Next
        Next
    End Sub

    Private Function ReadBook() As HSSFWorkbook
        ' The workbook is read whole into memory before the stream closes.
        Using stream As New FileStream(Book, FileMode.Open, FileAccess.Read)
            Return New HSSFWorkbook(stream)
        End Using
    End Function

    Private Function DrawingLines() As String()
        ' No file means nothing was sent; the empty array gives Length and Count of 0.
        If Not File.Exists(Drawing) Then Return New String() {}
        Return File.ReadAllLines(Drawing)
    End Function

    ' Raises the button's Click as a user's click does, so the constructor's AddHandler wiring runs.
    Private Sub Press(ByVal name As String)
        ' OnClick is protected, hence the reflection; it fires regardless of Enabled or Visible,
        ' whereas Button.PerformClick checks CanSelect first, and this form is never shown.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Control(name), {EventArgs.Empty})
    End Sub

    Private Function Control(ByVal name As String) As Control
        Return Member(name)
    End Function

    Private Function Member(ByVal name As String) As Object
        Return Member(Form, GetType(Form1), name)
    End Function

    Private Shared Function Member(ByVal owner As Object, ByVal type As Type, ByVal name As String) As Object
        ' The property is tried first, then the field. Non-public members are found only on the
        ' exact type given, hence explicit types such as GetType(FileDialog). For an unknown name,
        ' GetField returns Nothing and GetValue then throws.
        Const Flags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
        Dim p = type.GetProperty(name, Flags)
        If p IsNot Nothing Then Return p.GetValue(owner)
        Return type.GetField(name, Flags).GetValue(owner)
    End Function

    ' Answers a modal dialog: runs answer on this thread's message loop until it returns True.
    Private Shared Sub WhileModal(ByVal answer As Func(Of Boolean))
        ' A Windows Forms timer ticks on the thread running the message loop; it keeps ticking
        ' every 100 ms until answer returns True, and is then disposed.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   If answer() Then timer.Dispose()
                               End Sub
        timer.Start()
    End Sub

    Private Function CloseMessageBox() As Boolean
        ' ToArray takes a snapshot before Close changes OpenForms; only the first box is handled
        ' per tick, and False keeps WhileModal polling until one opens.
        For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToArray()
            Said.Add(Member(box, box.GetType(), "msgbox_text"))
            box.Close()
            Return True
        Next
        Return False
    End Function
End Class
