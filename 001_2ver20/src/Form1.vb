' Reads a plane frame model from an Excel workbook, solves it by the stiffness method and draws
' the model and its results in AutoCAD by typing commands into AutoCAD's window. RData fills the
' shared module-level arrays from worksheets 1 to 5, and Button6_Click uses Matrix,
' ElementEquations and LEQ to fill TU, EF and SE, which Button8, Button1 and Button10 then write
' out or draw. Each drawing action goes through StartDrawing, which finds the AutoCAD windows with
' EnumWindows and checks the command line; SetLine, SetText and SetMark1 then build command
' strings that SendCommand delivers as WM_COPYDATA. Button2_Click instead reads picked points from
' AutoCAD's text history on a worker thread and writes them into Excel. Button7_Click enables the
' input and calculation buttons, and Button6_Click enables the two result-drawing buttons.
Option Explicit On 
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Public Class Form1

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します
        AddHandler Button9.Click, AddressOf Button9_Click
        ' These buttons are wired here, while Button7 and the form events use Handles clauses.
        AddHandler Button10.Click, AddressOf Button10_Click
        AddHandler Button5.Click, AddressOf Button5_Click
        AddHandler Button4.Click, AddressOf Button4_Click
        AddHandler Button1.Click, AddressOf Button1_Click
        AddHandler Button3.Click, AddressOf Button3_Click
        AddHandler Button2.Click, AddressOf Button2_Click
        AddHandler Button8.Click, AddressOf Button8_Click
        AddHandler Button6.Click, AddressOf Button6_Click
    End Sub

    ''' <summary>
    ''' WM_COPYDATA block for the ANSI path (Radb = 1): lpData is a String, which the marshaller
    ''' passes as a pointer to ANSI text, so cbData must be its byte count (see ShiftJISLen).
    ''' </summary>
    Public Structure COPYDATA
        Public dwData As Integer
        ' Specifies 32 bits of data to be passed to the receiving application.
        Public cbData As Int32
        ' Size, in bytes, of the data pointed to by the lpData member.
        Public lpData As String
        ' Pointer to data to be passed to the receiving application.
    End Structure
    ''' <summary>
    ''' WM_COPYDATA block for the Unicode path (Radb = 2): lpData1 receives the raw address of a
    ''' pinned byte array, taken as a 32-bit integer.
    ''' </summary>
    Public Structure COPYDATA1
        Public dwData1 As Integer
        ' Specifies 32 bits of data to be passed to the receiving application.
        Public cbData1 As Integer
        ' Size, in bytes, of the data pointed to by the lpData member.
        Public lpData1 As Integer
        ' Pointer to data to be passed to the receiving application.
    End Structure
    ''' <summary>
    ''' Callback signature for EnumWindows; returning False stops the enumeration, and EnumWindows
    ''' then returns False.
    ''' </summary>
    Public Delegate Function EnumWinProc(ByVal hwnd As Integer, ByVal lparam As Integer) As Boolean
    Public Declare Function EnumWindows Lib "User32" (ByVal proc As EnumWinProc, ByVal lparam As Integer) As Boolean
    Public Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Public Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Public Declare Function GetWindow Lib "user32" (ByVal hwnd As Integer, ByVal uCmd As Integer) As Integer
    Public Declare Function GetWindowTextLength Lib "user32" Alias "GetWindowTextLengthA" (ByVal hWnd As Integer) As Integer
    ''' <summary>
    ''' Three aliases of SendMessageA differ only in how lParam is passed: as a string buffer
    ''' (WM_GETTEXT), as a COPYDATA by reference, or as a raw integer address.
    ''' </summary>
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer
    Public Declare Function SendMessage1 Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As COPYDATA) As Integer
    Public Declare Function SendMessage2 Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Public Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    
    Public Const WM_COPYDATA As Short = &H4AS
    Public Const WM_COMMAND As Short = &H111S
    Public Const WM_GETTEXT = &HD
    Public Const WM_GETTEXTLENGTH = &HE
    Public Const WM_NULL As Short = &H0S
    ''' <summary>
    ''' Module-level state shared by all handlers; the numeric arrays are 1-based, and index 0 is
    ''' never used.
    ''' </summary>
    Dim XLSdir As String
    Dim XLSfullpath As String
    Dim xlApp As excel.Application
    Dim xlBook As excel.Workbook
    Dim xlsheet As excel.Worksheet
    Dim IXY(,) As Byte
    Dim X() As Single        '節点座標
    Dim Y() As Single
    Dim EE() As Single       '断面性能　弾性係数
    Dim AA() As Single       '断面積
    Dim AI() As Single       '断面2次モーメント
    ''' <summary>
    ''' Despite the old label, this is the 6×6 stiffness of one element in member axes, refilled by
    ''' Matrix for each element in turn.
    ''' </summary>
    Dim EK(6, 6) As Single   '**全体の剛性マトリックス***
    ''' <summary>
    ''' Rotation from global to member axes for both ends, also refilled by Matrix.
    ''' </summary>
    Dim T(6, 6) As Single    '座標変換マトリックス
    Dim DZ() As Single       '*材料強度*
    Dim SE(,) As Single       '主応力
    ''' <summary>
    ''' Solved displacements, three per node: entry 3i-2 is x, 3i-1 is y and 3i is the rotation of
    ''' node i.
    ''' </summary>
    Dim TU() As Single        '***全体の仮想荷重ベクトル***
    Dim TTF() As Single       '節点荷重
    Dim TF() As Single        '***全体の外力ベクトル***
    Dim EF(,) As Single
    Dim EL As Single
    Dim NP As Integer    '節点数
    Dim NM As Integer    '材料数
    Dim NE As Integer '要素数
    Dim NB As Integer '固定節点数
    Dim NF As Integer '分布荷重の数
    Dim II() As Integer        '要素頂点の節点番号
    Dim JJ() As Integer
    Dim MM() As Integer          '要素に割り当てられたP.の番号
    Dim IB() As Integer         '*　拘束された節点の行き番号　*
    Dim IIF() As Integer        '***分布荷重の材番***
    ''' <summary>
    ''' Equals 3·NP, one equation per degree of freedom.
    ''' </summary>
    Dim N As Integer '全体剛性方程式の元数
    ''' <summary>
    ''' Indexed like TU; a value of 1 marks a restrained equation, which Button6_Click zeroes out.
    ''' </summary>
    Dim IFIX() As Integer  '拘束条件の基準化に用いる行列番号を収納する1次元配列
    ''' <summary>
    ''' Set by the two radio buttons; 1 selects the ANSI WM_COPYDATA path and the _TEXT form, and 2
    ''' selects the Unicode path and the -TEXT form.
    ''' </summary>
    Dim Radb As Integer
    ''' <summary>
    ''' Starts Excel on the chosen workbook and uses its first sheet; Button1 and Button10 stay
    ''' disabled until a calculation has produced results.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        OpenFileDialog1.Filter = "Excel　file(*.xls)|*.xls"
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            xlApp = CreateObject("Excel.Application")
            xlApp.Workbooks.Open(OpenFileDialog1.FileName)
            xlsheet = xlApp.Worksheets(1)
            xlsheet.Application.Visible = True
            Button2.Enabled = True
            Button3.Enabled = True
            Button4.Enabled = True
            Button5.Enabled = True
            Button6.Enabled = True
            Button8.Enabled = True
            Button9.Enabled = True
        End If
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '節点表示
        If Not StartDrawing("節点", True) Then Exit Sub
        ' Each node number is written at its own coordinates with bottom-left justification.
        Dim i As Integer
        Dim TextH As Single = TextHeight()
        For i = 1 To NP
            If StopFlag = True Then Exit For
            SetText(X(i), Y(i), "BL", TextH, i)
        Next i
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '要素表示
        If Not StartDrawing("要素", True) Then Exit Sub
        ' The element number itself is the label drawn at the element's midpoint.
        Dim L As Integer
        Dim TextH As Single = TextHeight()
        For L = 1 To NE
            If StopFlag = True Then Exit For
            SetElement(L, TextH, L)
        Next L
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '固定条件表示
        If Not StartDrawing("境界", True) Then Exit Sub
        ' IB(i) is the restrained node's number, so its three IFIX flags sit at 3·IB-2, 3·IB-1 and
        ' 3·IB.
        Dim i, k As Integer
        Dim TextH As Single = TextHeight()
        For i = 1 To NB
            If StopFlag = True Then Exit For
            ' The second attribute gives the x, y and rotation flags as digits, e.g. "110".
            k = 3 * IB(i)
            SetMark1(X(IB(i)), Y(IB(i)), "0", "0", TextH, "固定", IB(i), CStr(IFIX(k - 2)) & IFIX(k - 1) & IFIX(k))
        Next i
    End Sub
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '荷重条件表示
        If Not StartDrawing("荷重", True) Then Exit Sub
        Dim i As Integer
        ' Example: Px = 0 and Py = -10 give an angle of Atan2(-10, 0)·180/π = -90 degrees and a
        ' magnitude of 10.
        Dim Px, Py As Single
        Dim TextH As Single = TextHeight()
        For i = 1 To NF
            If StopFlag = True Then Exit For
            ' The mark points along (Px, Py) and carries the force and the moment.
            Px = TTF(3 * i - 2)
            Py = TTF(3 * i - 1)
            SetMark1(X(IIF(i)), Y(IIF(i)), "0", CSng(Math.Atan2(Py, Px) * 180 / Math.PI), TextH, "荷重", CSng(Math.Sqrt(Px * Px + Py * Py)), TTF(3 * i))
        Next i
    End Sub
    ''' <summary>
    ''' Adds Tᵀ·EK·T of each element into the global stiffness matrix, fixes the restrained
    ''' equations and solves for TU. EF then holds the end forces in member axes, N, Q and M at end I
    ''' and at end J, and SE the combined stress |N|/A + |M|/DZ at each end.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '計算
        RData()
        ' GK is sized from N, which RData has just set, so it matches the current model.
        Dim GK(N, N) As Single
        Dim KT(6, 6) As Single
        Dim ID(6) As Integer
        Dim i, j, k, L, m As Integer
        For L = 1 To NE
            Matrix(L)
            ElementEquations(L, ID)
            ' KT = EK·T: the member stiffness applied to the rotated global displacements.
            For i = 1 To 6
                For j = 1 To 6
                    KT(i, j) = 0
                    For k = 1 To 6
                        KT(i, j) = KT(i, j) + EK(i, k) * T(k, j)
                    Next k
                Next j
            Next i
            ' Adds Tᵀ·KT into the rows and columns of the element's six global equations, so
            ' elements that share a node add into the same entries.
            For i = 1 To 6
                For j = 1 To 6
                    For k = 1 To 6
                        GK(ID(i), ID(j)) = GK(ID(i), ID(j)) + T(k, i) * KT(k, j)
                    Next k
                Next j
            Next i
        Next L
        ' Zeroing row and column k and setting the diagonal to 1 with TF(k) = 0 forces TU(k) = 0
        ' while keeping GK symmetric.
        For k = 1 To N
            If IFIX(k) = 1 Then
                For j = 1 To N
                    GK(k, j) = 0
                    GK(j, k) = 0
                Next j
                GK(k, k) = 1
                TF(k) = 0
            End If
        Next k
        ' LEQ overwrites GK and TF in place, since arrays are passed as references even ByVal, so
        ' both are unusable afterwards; the next calculation rebuilds them through RData.
        LEQ(GK, TF, TU)
        ' Matrix must be called again for each element, because EK and T hold only one element at
        ' a time.
        For L = 1 To NE
            Matrix(L)
            ElementEquations(L, ID)
            ' EF = EK·T·u, where u is the element's six global displacements: the end forces in
            ' member axes.
            For i = 1 To 6
                EF(L, i) = 0
                For j = 1 To 6
                    For k = 1 To 6
                        EF(L, i) = EF(L, i) + EK(i, j) * T(j, k) * TU(ID(k))
                    Next k
                Next j
            Next i
            ' Example: with A = 10, DZ = 5, N1 = -20 and M1 = 15, SE(L, 1) = 2 + 3 = 5.
            m = MM(L)
            SE(L, 1) = Math.Abs(EF(L, 1)) / AA(m) + Math.Abs(EF(L, 3)) / DZ(m)
            SE(L, 2) = Math.Abs(EF(L, 4)) / AA(m) + Math.Abs(EF(L, 6)) / DZ(m)
        Next L
        Button1.Enabled = True
        Button10.Enabled = True
    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '転送
        Dim i, L As Integer
        ' Displacements go to sheet 1 columns E to G, on the same rows (i + 11) from which RData
        ' reads the node coordinates.
        xlsheet = xlApp.Worksheets(1)
        xlsheet.Cells(11, 5).Value = "変位X"
        xlsheet.Cells(11, 6).Value = "変位Y"
        xlsheet.Cells(11, 7).Value = "回転角"
        For i = 1 To NP
            xlsheet.Cells(i + 11, 5).Value = TU(3 * i - 2)
            xlsheet.Cells(i + 11, 6).Value = TU(3 * i - 1)
            xlsheet.Cells(i + 11, 7).Value = TU(3 * i)
        Next i
        ' Forces and stresses go to sheet 3 columns E to L, on the element rows (L + 9) that RData
        ' reads.
        xlsheet = xlApp.Worksheets(3)
        Dim Headers() As String = {"N1", "Q1", "M1", "N2", "Q2", "M2", "応力I", "応力J"}
        For i = 0 To 7
            xlsheet.Cells(9, i + 5).Value = Headers(i)
        Next i
        For L = 1 To NE
            For i = 1 To 6
                xlsheet.Cells(L + 9, i + 4).Value = EF(L, i)
            Next i
            xlsheet.Cells(L + 9, 11).Value = SE(L, 1)
            xlsheet.Cells(L + 9, 12).Value = SE(L, 2)
        Next L
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '高応力部表示
        If Not StartDrawing("高応力", False) Then Exit Sub
        ' Val gives 0 for empty or non-numeric text, and then the loop below draws nothing.
        Dim n As Integer = Val(TextBox2.Text)
        Dim L, k As Integer
        Dim SMax(NE - 1) As Single
        Dim Order(NE - 1) As Integer
        Dim SMin As Single = Single.MaxValue
        For L = 1 To NE
            ' Each element is ranked by the larger of its two end stresses, while SMin is the
            ' smallest stress at any end.
            SMax(L - 1) = Math.Max(SE(L, 1), SE(L, 2))
            Order(L - 1) = L
            SMin = Math.Min(SMin, Math.Min(SE(L, 1), SE(L, 2)))
        Next L
        ' Ascending by the larger end stress, so the n highest are at the end.
        Array.Sort(SMax, Order)
        ' Shows the range from the highest end stress to the lowest.
        Label17.Text = SMax(NE - 1) & "～" & SMin
        Dim TextH As Single = TextHeight()
        ' Example: NE = 5 and n = 2 draw Order(4) and Order(3), the two largest, each labelled
        ' with its stress; an n above NE is capped at NE.
        For k = 1 To Math.Min(n, NE)
            If StopFlag = True Then Exit For
            L = Order(NE - k)
            SetElement(L, TextH, SMax(NE - k))
        Next k
    End Sub
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '変位図作図
        If Not StartDrawing("変位", False) Then Exit Sub
        ' Scale factor for the displacements; 0 redraws the undeformed frame.
        Dim f As Single = Val(TextBox1.Text)
        Dim L, NI, NJ As Integer
        For L = 1 To NE
            If StopFlag = True Then Exit For
            NI = II(L)
            NJ = JJ(L)
            ' Each end is moved by f times its x and y displacement; rotations are not drawn.
            SetLine(X(NI) + f * TU(3 * NI - 2), Y(NI) + f * TU(3 * NI - 1), X(NJ) + f * TU(3 * NJ - 2), Y(NJ) + f * TU(3 * NJ - 1))
        Next L
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '節点入力
        StopFlag = False
        ' Requires AutoCAD to be waiting at its command prompt; the ChildHwnd lookup below finds
        ' the text window whose history GetPoint parses.
        AutoOpenchk()
        If AcadHwnd = 0 Or StopFlag = True Then Exit Sub
        EnumWindows(AddressOf GetChildHwnd, 0)
        ' Number of digits after the decimal point that GetPoint keeps from each coordinate.
        Ketasu = 4
        ' A point already in the history is not read again.
        GetHistory()
        ' XP1 records where the last X stood before _id runs, so GetPoint can tell new output from
        ' old.
        XP1 = History.LastIndexOf("X")
        SendCommand("_id" + vbCr + vbNullChar)
        StopFlag1 = False
        myThread = New System.Threading.Thread(AddressOf PickPoints)
        myThread.Start()
        ' Form2 is shown modally on the UI thread while PickPoints runs on myThread.
        ProStop()
    End Sub
    ''' <summary>
    ''' Finds AutoCAD with its command line at rest, reads the model when asked, and makes the layer
    ''' current at elevation 0. False when AutoCAD is missing, busy or refuses.
    ''' </summary>
    Private Function StartDrawing(ByVal LayStr1 As String, ByVal ReadModel As Boolean) As Boolean
        ' Without the Exit Function paths the result is False by default; it is True only when no
        ' step has set StopFlag.
        StopFlag = False
        AutoOpenchk()
        If AcadHwnd = 0 Or StopFlag = True Then Exit Function
        ' With ReadModel False the arrays from the last RData are used, which Button1 and Button10
        ' need so that they match TU, EF and SE.
        If ReadModel Then RData()
        ' Layer option "M" is sent with the layer name given by the caller.
        SetLayer("M", LayStr1)
        SetElev("0")
        StartDrawing = Not StopFlag
    End Function
    ''' <summary>
    ''' Text height and mark scale: one fortieth of the larger side of the nodes' bounding box.
    ''' </summary>
    Private Function TextHeight() As Single
        ' Needs NP >= 1, since X(1) and Y(1) seed the bounds.
        Dim i As Integer
        Dim XMin, XMax, YMin, YMax As Single
        XMin = X(1) : XMax = X(1) : YMin = Y(1) : YMax = Y(1)
        For i = 2 To NP
            XMin = Math.Min(XMin, X(i)) : XMax = Math.Max(XMax, X(i))
            YMin = Math.Min(YMin, Y(i)) : YMax = Math.Max(YMax, Y(i))
        Next i
        ' Example: nodes spanning x from 0 to 20 and y from 0 to 8 give Max(20, 8) / 40 = 0.5.
        TextHeight = Math.Max(XMax - XMin, YMax - YMin) / 40
    End Function
    ''' <summary>
    ''' The six equations of element L: node II's 3·II-2 to 3·II, then node JJ's.
    ''' </summary>
    Private Sub ElementEquations(ByVal L As Integer, ByVal ID() As Integer)
        ' Example: II = 2 and JJ = 5 give ID = 4, 5, 6, 13, 14, 15.
        Dim i As Integer
        For i = 1 To 3
            ID(i) = 3 * II(L) - 3 + i
            ID(i + 3) = 3 * JJ(L) - 3 + i
        Next i
    End Sub
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' TextBox1 holds the numeric scale factor for the displacement plot.
        TextBox1.ImeMode = Windows.Forms.ImeMode.Alpha
        MessageBox.Show("ダイナミック入力機能のあるAutoCADは、これをOFFにしてください。", "確認")
    End Sub
    Private Sub AutoOpenchk()
        ' EnumWindows returns True only when GetTopLevelHwnd never stopped it, that is, when no
        ' AutoCAD window matched.
        If EnumWindows(AddressOf GetTopLevelHwnd, 0) Then
            MsgBox("AUTOCADを取得できません。AUTOCADを開いて再度実行してください。")
            Exit Sub
        End If
        ' HeadlHwnd must be found before Checkcmdline can read the command line.
        EnumWindows(AddressOf GetHeadlHwnd, 0)
        ' StrConv in Checkcmdline turns a full-width prompt into half-width characters, where the
        ' voiced mark becomes its own character, so the word takes five characters.
        Checkcmdline(5)
        If Cmdstr <> "ｺﾏﾝﾄﾞ" Then
            MessageBox.Show("AUTOCADのｺﾏﾝﾄが終了していません。", "メッセージ")
            StopFlag = True
            Exit Sub
        End If
    End Sub
    Private Sub RData()
        '節点座標の読込み
        xlsheet = xlApp.Worksheets(1)
        If xlsheet Is Nothing Then
            MsgBox("Excelが開かれていません.Excelを開いて再度実行してください。")
            Exit Sub
        End If
        'データの入力範囲を判断
        NP = xlsheet.Range("A11").End(excel.XlDirection.xlDown).Row
        NP = NP - 11
        ' More than 3000 rows is treated as no node data.
        If NP > 3000 Then
            NP = 0
        End If
        Label8.Text = NP
        N = 3 * NP       '全体剛性方程式の元数。NP:節点数
        ' ReDim clears IFIX and TF, so restraints and loads from an earlier run never remain.
        ReDim X(NP), Y(NP), TU(N), TF(N), IFIX(N)
        Dim i As Integer
        For i = 1 To NP
            X(i) = xlsheet.Cells(i + 11, 2).Value
            Y(i) = xlsheet.Cells(i + 11, 3).Value
        Next i
        '--------------------------------------------------
        ' 材料の入力
        '--------------------------------------------------
        xlsheet = xlApp.Worksheets(2)
        'データの入力範囲を判断
        NM = xlsheet.Range("A3").End(excel.XlDirection.xlDown).Row
        NM = NM - 3
        If NM > 100 Then
            NM = 0
        End If
        Label9.Text = NM

        ReDim EE(NM), AA(NM), AI(NM), DZ(NM)
        For i = 1 To NM
            EE(i) = xlsheet.Cells(i + 3, 3).Value
            AA(i) = xlsheet.Cells(i + 3, 4).Value
            AI(i) = xlsheet.Cells(i + 3, 5).Value
            DZ(i) = xlsheet.Cells(i + 3, 6).Value
        Next
        '---------------------------------------------------
        '要素のコネクティビティ
        xlsheet = xlApp.Worksheets(3)
        ' Elements start below row 9 on sheet 3, the same layout Button8_Click writes back to.
        NE = xlsheet.Range("A9").End(excel.XlDirection.xlDown).Row
        NE = NE - 9
        If NE > 1000 Then
            NE = 0
        End If
        Label10.Text = NE
        ' EF and SE are sized here, so any result is valid only for the model read most recently.
        ReDim II(NE), JJ(NE), MM(NE), EF(NE, 6), SE(NE, 2)

        For i = 1 To NE
            II(i) = xlsheet.Cells(i + 9, 2).Value
            JJ(i) = xlsheet.Cells(i + 9, 3).Value
            MM(i) = xlsheet.Cells(i + 9, 4).Value
        Next i
        '---------------------------------------------------
        '境界条件
        xlsheet = xlApp.Worksheets(4)
        NB = xlsheet.Range("A9").End(excel.XlDirection.xlDown).Row
        NB = NB - 9
        If NB > 1000 Then
            NB = 0
        End If
        Label11.Text = NB
        Dim J As Integer
        ReDim IB(NB)
        ' If two rows name the same node, the later row's flags replace the earlier ones.
        For i = 1 To NB
            IB(i) = xlsheet.Cells(i + 9, 1).Value
            IFIX(3 * IB(i) - 2) = xlsheet.Cells(i + 9, 2).Value
            IFIX(3 * IB(i) - 1) = xlsheet.Cells(i + 9, 3).Value
            IFIX(3 * IB(i)) = xlsheet.Cells(i + 9, 4).Value
        Next
        '*******節点外力、分布荷重********************
        '荷重
        xlsheet = xlApp.Worksheets(5)
        NF = xlsheet.Range("A9").End(excel.XlDirection.xlDown).Row
        NF = NF - 9
        If NF > 1000 Then
            NF = 0
        End If
        Label12.Text = NF
        ReDim IIF(NF), TTF(3 * NF)
        ' Loads are assigned rather than added, so for a node listed twice only the last row
        ' reaches TF.
        For i = 1 To N
            TF(i) = 0
        Next i
        For i = 1 To NF
            IIF(i) = xlsheet.Cells(i + 9, 1).Value         '*節点荷重*
            TF(3 * IIF(i) - 2) = xlsheet.Cells(i + 9, 2).Value
            TF(3 * IIF(i) - 1) = xlsheet.Cells(i + 9, 3).Value
            TF(3 * IIF(i)) = xlsheet.Cells(i + 9, 4).Value
            TTF(3 * i - 2) = xlsheet.Cells(i + 9, 2).Value
            TTF(3 * i - 1) = xlsheet.Cells(i + 9, 3).Value
            TTF(3 * i) = xlsheet.Cells(i + 9, 4).Value
        Next i
    End Sub
    Private Sub ProStop()
        ' Clears StopFlag before the modal Form2 is shown.
        StopFlag = False
        frmForm2.ShowDialog()
    End Sub
    Private Sub SetLayer(ByVal SorM As String, ByVal LayStr1 As String)
        Dim Command1 As String
        ' Each answer ends with a carriage return; the extra empty return ends the LAYER command,
        ' and the trailing null closes the text for WM_COPYDATA.
        Command1 = "_-LAYER" + vbCr + SorM + vbCr + LayStr1 + vbCr + vbCr + vbNullChar
        SendCommand(Command1)
        Checkcmdline(5)
        ' Only a call with option "S" checks whether the prompt stayed on the object word, which
        ' is the sign of a missing layer; StartDrawing always passes "M".
        If SorM = "S" And Cmdstr = "ｵﾌﾞｼﾞ" Then
            MessageBox.Show("画層 " + LayStr1 + " が存在しません。", "メッセージ")
            StopFlag = True
        End If
    End Sub
    Private Sub SetElev(ByVal PoiZ1 As String)
        Dim Command1 As String
        ' Sets elevation PoiZ1 and thickness 0.0 so that later entities lie flat at that height.
        Command1 = "_ELEV" + vbCr + PoiZ1 + vbCr + "0.0" + vbCr + vbNullChar
        SendCommand(Command1)
    End Sub
    ''' <summary>
    ''' The parameters are Strings, so numeric arguments are converted to text with the current
    ''' culture's formatting as they are passed.
    ''' </summary>
    Private Sub SetLine(ByVal PoiX1 As String, ByVal PoiY1 As String, ByVal PoiX2 As String, ByVal PoiY2 As String)
        Dim Command1 As String
        ' The empty answer after the second point ends LINE.
        Command1 = "_LINE" + vbCr + PoiX1 + "," + PoiY1 + vbCr + PoiX2 + "," + PoiY2 + vbCr + vbCr + vbNullChar
        SendCommand(Command1)
    End Sub
    ''' <summary>
    ''' Element L's line, and STR1 at its midpoint.
    ''' </summary>
    Private Sub SetElement(ByVal L As Integer, ByVal TextH1 As String, ByVal STR1 As String)
        ' Draws from node II to node JJ and labels the middle with centred text.
        SetLine(X(II(L)), Y(II(L)), X(JJ(L)), Y(JJ(L)))
        SetText((X(II(L)) + X(JJ(L))) / 2, (Y(II(L)) + Y(JJ(L))) / 2, "MC", TextH1, STR1)
    End Sub
    Private Sub SetText(ByVal PoiX1 As String, ByVal PoiY1 As String, ByVal TexIti1 As String, ByVal TextH1 As String, ByVal STR1 As String)
        Dim Command1 As String
        ' The two forms differ only in the command name and in one extra trailing return for
        ' _TEXT; any other Radb value leaves Command1 empty.
        Select Case Radb
            Case 1
                Command1 = "_TEXT" + vbCr + TexIti1 + vbCr + PoiX1 + "," + PoiY1 + ",0" + vbCr + TextH1 + vbCr + "0" + vbCr + STR1 + vbCr + vbCr + vbNullChar
            Case 2
                Command1 = "_-TEXT" + vbCr + TexIti1 + vbCr + PoiX1 + "," + PoiY1 + ",0" + vbCr + TextH1 + vbCr + "0" + vbCr + STR1 + vbCr + vbNullChar
        End Select
        SendCommand(Command1)
    End Sub
    Private Sub SetMark1(ByVal PoiX1 As String, ByVal PoiY1 As String, ByVal PoiZ1 As String, ByVal Kakudo1 As String, ByVal TextH1 As String, ByVal STR1 As String, ByVal Zoku11 As String, ByVal Zoku21 As String)
        Dim Command1 As String
        ' The block answers are sent only after the command line shows that INSERT is waiting for
        ' a block name.
        Command1 = "_-INSERT" + vbCr + vbNullChar
        SendCommand(Command1)
        Checkcmdline(2)
        ' If the two-character prompt still reads as the insert prompt, the named block was not
        ' found, so drawing stops.
        If Cmdstr = "挿入" Then
            MessageBox.Show("Blockが存在しません。", "メッセージ")
            StopFlag = True
            Exit Sub
        End If
        ' Answers in order: block name, scale option S with TextH as the scale, insertion point,
        ' rotation angle, then the block's two attribute values.
        Command1 = STR1 + vbCr + "S" + vbCr + TextH1 + vbCr + PoiX1 + "," + PoiY1 + "," + PoiZ1 + vbCr + Kakudo1 + vbCr + Zoku11 + vbCr + Zoku21 + vbCr + vbNullChar
        SendCommand(Command1)
    End Sub
    ''' <summary>
    ''' Byte length in code page 932 (Shift-JIS): "ABC" counts 3 bytes and "節点" counts 4, which is
    ''' what the ANSI WM_COPYDATA path needs in cbData.
    ''' </summary>
    Private Function ShiftJISLen(ByVal str01 As String) As Integer
        Return System.Text.Encoding.GetEncoding(932).GetByteCount(str01)
    End Function
    ''' <summary>
    ''' Picking state shared between the UI thread and myThread.
    ''' </summary>
    Dim Ketasu As Integer
    Dim X1 As Double
    Dim Y1 As Double
    Dim Z1 As Double
    Dim myThread As System.Threading.Thread
    Dim HisLength As Integer
    Dim History As String
    Dim StopFlag1 As Boolean
    Dim frmForm2 As New Form2
    Dim XP1 As Integer
    Dim AcadHwnd As Integer
    Dim ChildHwnd As Integer
    Dim Cmdstr As String
    Public HeadlHwnd As Integer
    Public Function GetHistory() As Boolean
        ' Reads the whole text of AutoCAD's history window; the buffer gets two spare characters
        ' beyond the reported length, and the result is left in History.
        HisLength = SendMessage(ChildHwnd, WM_GETTEXTLENGTH, 0, 0)
        History = Space(HisLength + 2)
        SendMessage(ChildHwnd, WM_GETTEXT, Len(History), History)
    End Function
    ''' <summary>
    ''' Runs on myThread and touches no control: takes points until Form2's 終了 stops GetPoint.
    ''' </summary>
    Private Sub PickPoints()
        Do
            GetPoint(X1, Y1, Z1)
        Loop Until StopFlag1
    End Sub
    Public Function GetPoint(ByRef X1 As Double, ByRef Y1 As Double, ByRef Z1 As Double) As Boolean
        Dim EndCode As Integer
        Dim CmdString As String
        Do
            ' Polls the history ten times a second until a new point appears or StopFlag is set.
            System.Threading.Thread.Sleep(100)
            GetHistory()
            Dim XPos As Integer
            XPos = History.LastIndexOf("X")
            Dim XDot As Integer
            Dim YPos As Integer
            YPos = History.LastIndexOf("Y")
            Dim YDot As Integer
            Dim ZPos As Integer
            ZPos = History.LastIndexOf("Z")
            Dim ZDot As Integer
            If XPos <> -1 And YPos <> -1 And ZPos <> -1 Then
                ' The four characters that start seven places before the last X must be the point
                ' prompt, which tells an _id answer apart from other output.
                CmdString = History.Substring(XPos - 7, 4)
                XDot = History.IndexOf(".", XPos)
                YDot = History.IndexOf(".", YPos)
                ZDot = History.IndexOf(".", ZPos)
                ' The character nine places after Z's decimal point must have code 0, which holds
                ' when the buffer text ends there.
                EndCode = Asc(History.Substring(ZDot + 9, 1))
                If XPos <> XP1 And CmdString = "点を指定" And EndCode = 0 Then
                    ' Each value starts four characters after its letter; for "X = 12.3456" with X
                    ' at p the dot is at p+6, so the length is 6-3+4 = 7, giving "12.3456".
                    X1 = History.Substring(XPos + 4, XDot - XPos - 3 + Ketasu)
                    Y1 = History.Substring(YPos + 4, YDot - YPos - 3 + Ketasu)
                    Z1 = History.Substring(ZPos + 4, ZDot - ZPos - 3 + Ketasu)
                    Try
                        xlsheet = xlApp.Worksheets(1)
                    Catch
                        MsgBox("Excelが開かれていません.Excelを開いて再度実行してください。")
                        Exit Function
                    End Try
                    With xlsheet
                        ' Writes x, y and z into the active cell and the two cells to its right,
                        ' then moves down one row so the next point fills the next row.
                        xlApp.ActiveCell.Value = X1
                        xlApp.ActiveCell.Offset(0, 1).Value = Y1
                        xlApp.ActiveCell.Offset(0, 2).Value = Z1
                        xlApp.ActiveCell.Offset(1, 0).Activate()
                    End With
                    ' Esc cancels anything pending, and _id asks for the next point.
                    SendCommand(Chr(27) + "_id" + vbCr + vbNullChar)
                    GetPoint = True
                End If
            End If
            ' StopFlag1 ends the PickPoints loop once StopFlag is seen.
            If StopFlag = True Then
                StopFlag1 = True
                Exit Do
            End If
        Loop While GetPoint <> True
    End Function
    ''' <summary>
    ''' ReleaseComObject is repeated until the reference count reaches 0; errors are swallowed and
    ''' the caller's variable is set to Nothing through ByRef.
    ''' </summary>
    Private Sub MRComObject(ByRef objCom As Object)
        Try
            If Not objCom Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(objCom) = True Then
                    Dim i As Int32
                    Do
                        i = System.Runtime.InteropServices.Marshal.ReleaseComObject(objCom)
                    Loop While i > 0
                End If
            End If
        Catch
        Finally
            objCom = Nothing
        End Try
    End Sub
    Public Function GetTopLevelHwnd(ByVal hwnd As Integer, ByVal lparam As Integer) As Boolean
        Dim strClass As String
        Dim strClassHead As String
        Dim strWindowText As String = Space(255)
        Dim strClassName As String = Space(255)
        Dim lngPos As Integer
        ' Cleared for each window, so it stays nonzero only if the enumeration was stopped at a
        ' match.
        AcadHwnd = 0
        GetWindowText(hwnd, strWindowText, 255)
        GetClassName(hwnd, strClassName, 255)
        ' A top-level window qualifies when its title starts with "AutoCAD " and its class name,
        ' rebuilt from its first four characters and the eight starting at the first "4", equals
        ' the literal below.
        If strWindowText.Substring(0, 8) = "AutoCAD " Then
            lngPos = strClassName.IndexOf("4")
            If lngPos <> -1 Then
                strClass = strClassName.Substring(lngPos, 8)
                strClassHead = strClassName.Substring(0, 4)
                strClassName = strClassHead & strClass
                If strClassName = "Afx:400000:8" Then
                    AcadHwnd = hwnd
                    ' Leaving with the default False stops EnumWindows at this window.
                    Exit Function
                End If
            End If
        End If
        GetTopLevelHwnd = True
    End Function
    Public Function GetChildHwnd(ByVal hwnd As Integer, ByVal lparam As Integer) As Boolean
        Dim strClass As String
        Dim strClassHead As String
        Dim strWindowText As String = Space(255)
        Dim strClassName As String = Space(255)
        Dim strChildName As String = Space(8)
        Dim lngPos As Integer
        Dim ChildHwnd1 As Integer
        GetWindowText(hwnd, strWindowText, 255)
        GetClassName(hwnd, strClassName, 255)
        If strWindowText.Substring(0, 8) = "AutoCAD " Then
            lngPos = strClassName.IndexOf("4")
            If lngPos <> -1 Then
                strClass = strClassName.Substring(lngPos, 8)
                strClassHead = strClassName.Substring(0, 4)
                strClassName = strClassHead & strClass
                If strClassName = "Afx:400000:b" Then
                    ChildHwnd1 = hwnd
                    ' GetWindow 5 (GW_CHILD) three times goes to the first child three levels
                    ' down; 2 (GW_HWNDNEXT) then moves to its next sibling, whose text must match.
                    ChildHwnd1 = GetWindow(ChildHwnd1, 5)
                    ChildHwnd1 = GetWindow(ChildHwnd1, 5)
                    ChildHwnd1 = GetWindow(ChildHwnd1, 5)
                    ChildHwnd1 = GetWindow(ChildHwnd1, 2)
                    ' The buffer is as long as the expected name, so only that many characters of
                    ' the window text are compared.
                    GetWindowText(ChildHwnd1, strChildName, Len(strChildName) + 1)
                    If strChildName = "MountTam" Then
                        ChildHwnd = ChildHwnd1
                        Exit Function
                    End If
                End If
            End If
        End If
        GetChildHwnd = True
    End Function
    Public Function Checkcmdline(ByVal LineLen As Integer)
        Dim CmdLength As Integer
        CmdLength = SendMessage(HeadlHwnd, WM_GETTEXTLENGTH, 0, 0)
        ' Reads the command-line window's text, converts it to half-width, and keeps the first
        ' LineLen characters for comparison against prompt words.
        Cmdstr = Space(CmdLength + 1)
        SendMessage(HeadlHwnd, WM_GETTEXT, Len(Cmdstr) + 1, Cmdstr)
        Cmdstr = StrConv(Cmdstr, vbNarrow)
        Cmdstr = Cmdstr.Substring(0, LineLen)
    End Function
    Public Function GetHeadlHwnd(ByVal hwnd As Integer, ByVal lparam As Integer) As Boolean
        Dim strClass As String
        Dim strClassHead As String
        Dim strWindowText As String = Space(255)
        Dim strClassName As String = Space(255)
        Dim strChildName As String = Space(9)
        Dim lngPos As Integer
        Dim ChildHwnd1 As Integer
        GetWindowText(hwnd, strWindowText, 255)
        GetClassName(hwnd, strClassName, 255)
        If strWindowText.Substring(0, 8) = "AutoCAD " Then
            lngPos = strClassName.IndexOf("4")
            If lngPos <> -1 Then
                strClass = strClassName.Substring(lngPos, 8)
                strClassHead = strClassName.Substring(0, 4)
                strClassName = strClassHead & strClass
                If strClassName = "Afx:400000:b" Then
                    ChildHwnd1 = hwnd
                    ChildHwnd1 = GetWindow(ChildHwnd1, 5)
                    ChildHwnd1 = GetWindow(ChildHwnd1, 5)
                    ChildHwnd1 = GetWindow(ChildHwnd1, 5)
                    ' The same three-level descent as GetChildHwnd, without the sibling step; it
                    ' finds the command-line window that Checkcmdline reads.
                    GetWindowText(ChildHwnd1, strChildName, Len(strChildName) + 1)
                    If strChildName = "Headlands" Then
                        HeadlHwnd = ChildHwnd1
                        Exit Function
                    End If
                End If
            End If
        End If
        GetHeadlHwnd = True
    End Function
    Sub SendCommand(ByVal strMsg As String)
        Dim MsgBytes() As Byte
        Select Case Radb
            Case 1
                ' ANSI path: the string is marshalled as text and cbData is its Shift-JIS byte
                ' count, including the trailing null.
                Dim objCD As New COPYDATA
                objCD.dwData = 1
                objCD.cbData = ShiftJISLen(strMsg)
                objCD.lpData = strMsg
                SendMessage1(AcadHwnd, WM_COPYDATA, 0, objCD)
                ' WM_NULL is posted after each command.
                PostMessage(AcadHwnd, WM_NULL, 0, 0)
            Case 2
                ' Unicode path: UTF-16 bytes, two per character including the null, are pinned so
                ' that the raw address stays valid during the call.
                MsgBytes = System.Text.Encoding.GetEncoding("unicode").GetBytes(strMsg)
                Dim objCD As New COPYDATA1
                Dim msg As System.Runtime.InteropServices.GCHandle
                msg = System.Runtime.InteropServices.GCHandle.Alloc(MsgBytes, Runtime.InteropServices.GCHandleType.Pinned)
                objCD.dwData1 = 1
                objCD.cbData1 = MsgBytes.Length
                objCD.lpData1 = msg.AddrOfPinnedObject.ToInt32()
                Dim amsg As System.Runtime.InteropServices.GCHandle
                ' The structure is boxed and pinned so that its address can be passed as lParam.
                amsg = System.Runtime.InteropServices.GCHandle.Alloc(objCD, Runtime.InteropServices.GCHandleType.Pinned)
                SendMessage2(AcadHwnd, WM_COPYDATA, 0, amsg.AddrOfPinnedObject.ToInt32())
                PostMessage(AcadHwnd, WM_NULL, 0, 0)
                ' Freeing after SendMessage is sound because SendMessage returns only after the
                ' target window has handled WM_COPYDATA.
                msg.Free()
                amsg.Free()
        End Select
    End Sub
    Private Sub Form1_Closing(ByVal sender As System.Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        ' Releases the Excel sheet, book and application so that no COM references remain.
        MRComObject(xlsheet)
        MRComObject(xlBook)
        MRComObject(xlApp)
    End Sub
    Private Sub LEQ(ByVal A(,) As Single, ByVal B() As Single, ByVal XX() As Single)
        Dim i, j, k As Integer
        ' Forward elimination without row exchanges: row k is divided by its pivot, then removed
        ' from the rows below; only columns beyond k are updated, so entries below the diagonal
        ' keep stale values that are never read.
        For k = 1 To N - 1
            For j = k + 1 To N
                A(k, j) = A(k, j) / A(k, k)
            Next j
            B(k) = B(k) / A(k, k)
            For i = k + 1 To N
                For j = k + 1 To N
                    A(i, j) = A(i, j) - A(i, k) * A(k, j)
                Next j
                B(i) = B(i) - A(i, k) * B(k)
            Next i
        Next k
        ' Row N was never normalised, so its pivot is divided here; the other rows have a unit
        ' diagonal. Example: A = [[2, 1], [1, 3]] and B = [3, 4] reduce to A(1, 2) = 0.5, B(1) =
        ' 1.5, A(2, 2) = 2.5 and B(2) = 2.5, giving XX = 1, 1.
        XX(N) = B(N) / A(N, N)
        For k = 1 To N - 1
            i = N - k
            XX(i) = B(i)
            For j = i + 1 To N
                XX(i) = XX(i) - A(i, j) * XX(j)
            Next j
        Next k
    End Sub
    Private Sub Matrix(ByVal L As Integer)
        ' Also sets the shared EL; a zero-length element (coincident nodes) gives EL = 0.
        Dim CSL, SNL, EAL, EIL, FL, GL, HL As Single
        CSL = X(JJ(L)) - X(II(L))
        SNL = Y(JJ(L)) - Y(II(L))
        EL = Math.Sqrt(Math.Pow(CSL, 2) + Math.Pow(SNL, 2))
        CSL = CSL / EL
        SNL = SNL / EL
        ' Member stiffness terms: EAL = EA/L, HL = 2EI/L, GL = 4EI/L, FL = 6EI/L² and EIL =
        ' 12EI/L³. Example: E = 200, I = 1 and L = 2 give HL = 200, GL = 400, FL = 300 and EIL =
        ' 300.
        EAL = EE(MM(L)) * AA(MM(L)) / EL
        HL = 2 * EE(MM(L)) * AI(MM(L)) / EL
        GL = 2 * HL
        FL = 3 * HL / EL
        EIL = 2 * FL / EL
        ' Each call writes the same entries, so entries never written, such as EK(1, 2), stay 0
        ' from their first allocation.
        EK(1, 1) = EAL
        EK(2, 2) = EIL
        EK(3, 3) = GL
        EK(4, 4) = EAL
        EK(5, 5) = EIL
        EK(6, 6) = GL
        EK(1, 4) = -EAL
        EK(4, 1) = -EAL
        EK(2, 3) = FL
        EK(3, 2) = FL
        EK(2, 5) = -EIL
        EK(5, 2) = -EIL
        EK(2, 6) = FL
        EK(6, 2) = FL
        EK(3, 5) = -FL
        EK(5, 3) = -FL
        EK(3, 6) = HL
        EK(6, 3) = HL
        EK(5, 6) = -FL
        EK(6, 5) = -FL
        '座標変換マトリックス
        T(1, 1) = CSL
        T(1, 2) = SNL
        T(2, 1) = -SNL
        T(2, 2) = CSL
        T(4, 4) = CSL
        T(4, 5) = SNL
        T(5, 4) = -SNL
        T(5, 5) = CSL
        T(3, 3) = 1
        T(6, 6) = 1
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        ' Selects the ANSI command path and the _TEXT form.
        Radb = 1
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        ' Selects the Unicode command path and the -TEXT form.
        Radb = 2
    End Sub
End Class
