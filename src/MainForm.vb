''' <summary>
''' Shows the current date and time as a small dot-matrix readout in a tool window, redrawn every
''' half second in decimal, hexadecimal or binary. A timer started in MainForm_Load calls GetTime,
''' which reads the clock once and turns six fields into digit text through DecToStr, and GrafView
''' then paints that text with cell patterns from data or data2. ViewStat holds the mode that
''' GetTime, GrafView and ToolStripClick all receive, and the context menu changes it. Dragging with
''' the left button moves the window, with mousePoint carrying the press position from MouseDown to
''' MouseMove.
''' </summary>
Public Class MainForm
    ' Win32 APIから、定数を宣言します。
    Private Const WS_EX_TOOLWINDOW As Integer = 128

    ''' <summary>
    ''' Dot patterns for the decimal and hexadecimal modes, indexed by digit value: each string
    ''' holds 54 cells, read row by row as 9 rows of 6, where "0" paints black, "1" red and "2"
    ''' gray.
    ''' </summary>
    Dim data(16) As String
    ''' <summary>
    ''' Dot patterns for the binary mode, indexed by bit value; the patterns GrafView reads are 18
    ''' cells each, 3 rows of 6, with the same colour codes as data.
    ''' </summary>
    Dim data2(3) As String

    ''' <summary>
    ''' Display mode: 0 decimal, 1 hexadecimal, 2 binary.
    ''' </summary>
    Dim ViewStat As Integer

    ''' <summary>
    ''' Client-area point where the left button went down, kept so MouseMove can shift the form by
    ''' how far the cursor has moved from it.
    ''' </summary>
    Private mousePoint As Point

    Public Sub New()
        InitializeComponent()
        ' MouseDown is wired here rather than with a Handles clause, so this line is what lets a
        ' drag start.
        AddHandler Me.MouseDown, AddressOf MainForm_MouseDown
    End Sub

    ''' <summary>
    ''' Stopping the timer here keeps a later tick from drawing on a form that is gone.
    ''' </summary>
    Private Sub MainForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        'タイマーを停止
        Timer1.Enabled = False

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Filled in before the timer starts, since GrafView reads these tables on every draw.
        data(0) = "000000001100010010010010002200010010010010001100000000"
        data(1) = "000000002200020010020010002200020010020010002200000000"
        data(2) = "000000001100020010020010001100010020010020001100000000"
        data(3) = "000000001100020010020010001100020010020010001100000000"
        data(4) = "000000002200010010010010001100020010020010002200000000"
        data(5) = "000000001100010020010020001100020010020010001100000000"
        data(6) = "000000001100010020010020001100010010010010001100000000"
        data(7) = "000000001100020010020010002200020010020010002200000000"
        data(8) = "000000001100010010010010001100010010010010001100000000"
        data(9) = "000000001100010010010010001100020010020010001100000000"
        data(10) = "000000001100010010010010001100010010010010002200000000"
        data(11) = "000000002200010020010020001100010010010010001100000000"
        data(12) = "000000001100010020010020002200010020010020001100000000"
        data(13) = "000000002200020010020010001100010010010010001100000000"
        data(14) = "000000001100010020010020001100010020010020001100000000"
        data(15) = "000000001100010020010020001100010020010020002200000000"
        data(16) = "000000002200020020020020002200020020020020002200000000"

        data2(0) = "000000022220000000"
        data2(1) = "000000011110000000"


        data2(2) = "1110110101000011100001010000111000010000000100101010000101000010100000010000100000111011010111001110000111000011100001000000010100101010010100000010000100000010000011101101011100111000000100001110000100000"

        ' Starts in decimal mode, which the 37-pixel height below is sized for.
        ViewStat = 0

        ' Sized to the decimal and hex grid. The last dot starts at x = 5*14 + 5*2 = 80 and y = 19
        ' + 8*2 = 35, and a 1x1 DrawRectangle covers 2 pixels, giving 82 by 37.
        Me.Height = 37
        Me.Width = 82

        ' Places the form at the bottom-right corner of the working area, measured from its bottom
        ' and right edges.
        Me.Top = System.Windows.Forms.Screen.GetWorkingArea(Me).Bottom - Me.Height
        Me.Left = System.Windows.Forms.Screen.GetWorkingArea(Me).Right - Me.Width

        'タイマーの間隔指定
        Timer1.Interval = 500


        'タイマー有効
        Timer1.Enabled = True

    End Sub

    ' WindoeDLLのために必要
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' Adding WS_EX_TOOLWINDOW to the extended style makes Windows create a tool window,
            ' which keeps the clock off the taskbar and out of the Alt+Tab list.
            cp.ExStyle = cp.ExStyle Or WS_EX_TOOLWINDOW
            Return cp
        End Get
    End Property

    'タイマーイベントの処理
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        'タイマーを停止
        Timer1.Enabled = False

        ' ViewStat is passed to both calls so the text and its layout always use the same mode;
        ' re-enabling the timer afterwards restarts the 500 ms interval from the end of drawing.
        GrafView(GetTime(ViewStat), ViewStat)

        'タイマーを再開
        Timer1.Enabled = True

    End Sub

    ''' <summary>
    ''' Returns year, month, day, hour, minute and second joined in that order, two characters each
    ''' in decimal or hex and six in binary; GrafView relies on that order to put the date above the
    ''' time. For example hour 14 gives "14" in mode 0, "0E" in mode 1 and "001110" in mode 2.
    ''' </summary>
    Public Function GetTime(ByVal Stat As Integer) As String

        Dim year As String
        Dim month As String
        Dim day As String
        Dim hour As String
        Dim minute As String
        Dim second As String

        ' One reading of the clock for every field, so a tick across midnight shows one moment.
        Dim currentTime As Date = Now

        ' Format with "yy" keeps only the last two digits of the year before conversion.
        year = DecToStr(CInt(Format(currentTime, "yy")), Stat)
        month = DecToStr(currentTime.Month, Stat)
        day = DecToStr(currentTime.Day, Stat)

        hour = DecToStr(currentTime.Hour, Stat)
        minute = DecToStr(currentTime.Minute, Stat)
        second = DecToStr(currentTime.Second, Stat)


        Return year & month & day & hour & minute & second
    End Function

    ''' <summary>
    ''' Draws on a Graphics from CreateGraphics, so nothing is kept for a repaint; the picture lasts
    ''' until the next tick paints every cell again. Each dot is a 1x1 DrawRectangle, which covers a
    ''' 2x2 pixel square, so neighbouring dots touch at a 2-pixel pitch.
    ''' </summary>
    Public Sub GrafView(ByVal ViewText As String, ByVal Stat As Integer)

        Dim g As System.Drawing.Graphics
        g = Me.CreateGraphics()

        Dim x, x2, y, y2, d, i As Integer
        Dim Text As String
        Dim PointText As String


        Select Case Stat
            Case 0, 1
                ' In decimal and hex modes the 12 characters form 2 rows of 6: date on the first,
                ' time on the second.
                For y2 = 0 To 1
                    For x2 = 0 To 5
                        i = 1
                        ' Digits map through Val and the letters A to F to 10 to 15, giving the
                        ' index into data.
                        Text = UCase(Mid(ViewText, x2 + y2 * 6 + 1, 1))
                        If Text >= "0" AndAlso Text <= "9" Then
                            d = CInt(Val(Mid$(ViewText, x2 + y2 * 6 + 1, 1)))
                        ElseIf Text = "A" Then
                            d = 10
                        ElseIf Text = "B" Then
                            d = 11
                        ElseIf Text = "C" Then
                            d = 12
                        ElseIf Text = "D" Then
                            d = 13
                        ElseIf Text = "E" Then
                            d = 14
                        ElseIf Text = "F" Then
                            d = 15
                        End If

                        ' Each character is a 6 by 9 cell block whose cell (x, y) lands at x2*14 +
                        ' x*2, y2*19 + y*2, so characters sit 14 pixels apart (12 of dots plus a
                        ' 2-pixel gap) and rows 19 apart; the third character of the second row
                        ' starts at (28, 19).
                        For y = 0 To 8
                            For x = 0 To 5
                                ' i walks the pattern from 1 to 54 in row-major order, matching
                                ' the y-then-x loop nesting, and restarts at 1 for each character.
                                PointText = Mid$(data(d), i, 1)

                                If PointText = "0" Then
                                    g.DrawRectangle(System.Drawing.Pens.Black, x2 * 14 + x * 2, y2 * 19 + y * 2, 1, 1)


                                ElseIf PointText = "1" Then
                                    g.DrawRectangle(System.Drawing.Pens.Red, x2 * 14 + x * 2, y2 * 19 + y * 2, 1, 1)


                                ElseIf PointText = "2" Then
                                    g.DrawRectangle(System.Drawing.Pens.Gray, x2 * 14 + x * 2, y2 * 19 + y * 2, 1, 1)


                                Else

                                End If
                                i = i + 1
                            Next
                        Next
                    Next
                Next
            Case 2
                ' In binary mode the 36 characters form 6 rows of 6 bits, one field per row with
                ' its highest bit on the left.
                For y2 = 0 To 5
                    For x2 = 0 To 5
                        ' Each character is "0" or "1", so Val gives index 0 or 1 into data2.
                        d = CInt(Val(Mid$(ViewText, x2 + y2 * 6 + 1, 1)))
                        i = 1
                        For y = 0 To 2
                            For x = 0 To 5
                                PointText = Mid$(data2(d), i, 1)

                                If PointText = "0" Then
                                    ' Bit cells are 6 by 3 blocks on a 6-pixel row pitch, and rows
                                    ' 3 to 5 (the time) get 2 extra pixels to set them apart from
                                    ' the date; the lowest dot starts at 5*6 + 2*2 + 2 = 36, which
                                    ' is why binary mode uses height 38.
                                    g.DrawRectangle(System.Drawing.Pens.Black, x2 * 14 + x * 2, y2 * 6 + y * 2 + IIf(y2 >= 3, 2, 0), 1, 1)


                                ElseIf PointText = "1" Then
                                    g.DrawRectangle(System.Drawing.Pens.Red, x2 * 14 + x * 2, y2 * 6 + y * 2 + IIf(y2 >= 3, 2, 0), 1, 1)


                                ElseIf PointText = "2" Then
                                    g.DrawRectangle(System.Drawing.Pens.Gray, x2 * 14 + x * 2, y2 * 6 + y * 2 + IIf(y2 >= 3, 2, 0), 1, 1)


                                Else

                                End If
                                i = i + 1
                            Next
                        Next
                    Next
                Next
        End Select
        g.Dispose()
    End Sub


    ''' <summary>
    ''' Modes 0 and 1 prefix "00" and keep the last two characters, padding to two digits: 5 gives
    ''' "005" then "05", and 45 in hex gives "002D" then "2D". Trim drops the leading space Str puts
    ''' before positive numbers. Any other mode returns an empty string.
    ''' </summary>
    Public Function DecToStr(ByVal Dectext As Integer, ByVal stat As Integer) As String
        Dim Text As String
        Dim NumText As String
        Text = ""
        NumText = ""

        Select Case stat
            Case 0
                Text = "00" & Trim(Str(Dectext))
                NumText = Mid$(Text, Len(Text) - 1, 2)

            Case 1
                Text = "00" & Trim(Hex(Dectext))
                NumText = Mid$(Text, Len(Text) - 1, 2)
            Case 2
                ' Mode 2 writes six bits from weight 32 down to 1, subtracting each weight that
                ' fits, so it spans 0 to 63; 45 takes 32 (13 left), skips 16, takes 8 (5 left) and
                ' 4 (1 left), skips 2 and takes 1, giving "101101".
                If Int(Dectext / 32) >= 1 Then
                    Text = Text & "1"
                    Dectext = Dectext - 32
                Else
                    Text = Text & "0"
                End If
                If Int(Dectext / 16) >= 1 Then
                    Text = Text & "1"
                    Dectext = Dectext - 16
                Else
                    Text = Text & "0"
                End If
                If Int(Dectext / 8) >= 1 Then
                    Text = Text & "1"
                    Dectext = Dectext - 8
                Else
                    Text = Text & "0"
                End If
                If Int(Dectext / 4) >= 1 Then
                    Text = Text & "1"
                    Dectext = Dectext - 4
                Else
                    Text = Text & "0"
                End If
                If Int(Dectext / 2) >= 1 Then
                    Text = Text & "1"
                    Dectext = Dectext - 2
                Else
                    Text = Text & "0"
                End If
                If Int(Dectext / 1) >= 1 Then
                    Text = Text & "1"
                    Dectext = Dectext - 1
                Else
                    Text = Text & "0"
                End If

                NumText = Text

        End Select


        Return NumText
    End Function

    Private Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        ' メニュー項目がクリックされた時イベントハンドラを実行する 
        Select Case e.ClickedItem.ToString
            ' Items are matched by their displayed text, so these strings must stay identical to
            ' the menu labels; the exit item stops the timer and ends the program with End.
            Case "2進数"
                ViewStat = 2
                Me.Height = 38
            Case "10進数"
                ViewStat = 0
                Me.Height = 37
            Case "16進数"
                ViewStat = 1
                Me.Height = 37
            Case "終了"
                Timer1.Enabled = False
                End

        End Select
        ' Runs after every choice, including the mode already shown, so the check marks always
        ' follow ViewStat.
        Call ToolStripClick(ViewStat)
    End Sub

    ''' <summary>
    ''' Clears all three marks, then checks item 2 for decimal, item 3 for hex or item 1 for binary.
    ''' </summary>
    Public Sub ToolStripClick(ByVal stat As Integer)
        ToolStripMenuItem1.Checked = False
        ToolStripMenuItem2.Checked = False
        ToolStripMenuItem3.Checked = False

        Select Case stat

            Case 0
                ToolStripMenuItem2.Checked = True
            Case 1
                ToolStripMenuItem3.Checked = True
            Case 2
                ToolStripMenuItem1.Checked = True
        End Select

    End Sub

    Private Sub MainForm_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick

        ' クリックされたマウスボタンによって処理を分岐する
        Select Case e.Button
            ' The menu position adds client coordinates to the form's outer position, which equals
            ' the click's screen point only when the client area begins at the form's top-left
            ' corner.
            Case MouseButtons.Right

                ' 右クリックメニューを表示するときは、クリックされた
                ' 座標をControlのClientRectangleに変換する必要がある

                ContextMenuStrip1.Show(Me.Left + e.X, Me.Top + e.Y)

            ' Left clicks do nothing here; dragging is handled by MouseDown and MouseMove.
            Case MouseButtons.Left


        End Select


    End Sub

    Private Sub MainForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' 左ボタンが押されていないときは何もしない
        If ((e.Button And MouseButtons.Left) =
            MouseButtons.Left) Then

            ' 押された位置をクライアント座標で記憶する
            mousePoint = New Point(e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' Because the form moves with the cursor, the cursor returns to mousePoint in client
    ''' coordinates after each move, so each event adds only the newest movement: pressed at (10, 5)
    ''' and now at (13, 5), the form shifts 3 pixels right and the cursor is again at (10, 5)
    ''' relative to it.
    ''' </summary>
    Private Sub MainForm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        ' 左ボタンが押されていないときは何もしない
        If ((e.Button And MouseButtons.Left) =
            MouseButtons.Left) Then

            ' フォームの座標を変更する
            Me.Left += (e.X - mousePoint.X)
            Me.Top += e.Y - mousePoint.Y
        End If
    End Sub

    Private Sub MainForm_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp

        ' 左ボタンが離されていないときは何もしない
        If ((e.Button And MouseButtons.Left) =
            MouseButtons.Left) Then

            ' カーソルを元の形状に戻す
            Cursor.Current = Cursors.Default
        End If
    End Sub


End Class
