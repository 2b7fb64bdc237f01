Imports System.Reflection
Imports System.Threading

' One class, so the tests run one after another: each shows a watch at the bottom-right corner.
Public Class MainFormTests

    ' Segments a to g (top, upper right, lower right, bottom, lower left, upper left, middle) lit
    ' for the digits 0 to F.
    Private ReadOnly Segments() As String = {"1111110", "0110000", "1101101", "1111001", "0110011", "1011011", "1011111", "1110000",
                                             "1111111", "1111011", "1110111", "0011111", "1001110", "0111101", "1001111", "1000111"}

    <Fact>
    Public Sub StartOpensAtTheBottomRightAndShowsTheTimeInDecimal()
        RunProgram(
            Sub(program, corner)
                Dim shot = Capture(corner)
                ' The gaps between cells fall on their own column and row, so the watch is 82 by 37 and
                ' ends at the working area's corner.
                Assert.True(shot.GetPixel(13, 0).GetBrightness() > 0.7 AndAlso shot.GetPixel(0, 18).GetBrightness() > 0.7)
            End Sub)
    End Sub

    <Fact>
    Public Sub ExitEndsTheProgram()
        RunProgram(
            Sub(program, corner)
                ' At the screen's corner the menu opens above and left of the pointer, 終了 its last item.
                Dim x = corner.X + 40, y = corner.Y + 20
                Process.Start("xdotool", $"mousemove {x} {y} click 3 sleep 1 mousemove {x - 40} {y - 12} click 1").WaitForExit()
                Assert.True(program.WaitForExit(10000))
            End Sub)
    End Sub

    <Fact>
    Public Sub BinaryShowsSixRowsOfSixBits()
        Using watch = ShowWatch()
            Click(watch, "2進数")
            Assert.Equal(38, watch.Height)
            Assert.Equal("100", Ticks(watch))
            Assert.True(ShowsNow(watch.Location, AddressOf ReadBits, Function(t) Fields(t, Function(v) Convert.ToString(v, 2).PadLeft(6, "0"c))))
        End Using
    End Sub

    <Fact>
    Public Sub HexShowsTwoHexDigitsAField()
        Using watch = ShowWatch()
            Click(watch, "16進数")
            Assert.Equal(37, watch.Height)
            Assert.Equal("001", Ticks(watch))
            Assert.True(ShowsNow(watch.Location, AddressOf ReadDigits, Function(t) Fields(t, Function(v) v.ToString("X2"))))
        End Using
    End Sub

    <Fact>
    Public Sub DecimalReturnsFromAnotherMode()
        Using watch = ShowWatch()
            Click(watch, "2進数")
            Click(watch, "10進数")
            Assert.Equal(37, watch.Height)
            Assert.Equal("010", Ticks(watch))
            Assert.True(ShowsNow(watch.Location, AddressOf ReadDigits, Function(t) Format(t, "yyMMddHHmmss")))
        End Using
    End Sub

    <Fact>
    Public Sub DashItemKeepsTheMode()
        Using watch = ShowWatch()
            Click(watch, "2進数")
            Click(watch, "-")
            Assert.Equal(38, watch.Height)
            Assert.Equal("100", Ticks(watch))
        End Using
    End Sub

    <Fact>
    Public Sub LeftDragMovesTheWatchAndRightDragDoesNot()
        Using watch = ShowWatch()
            Dim start = watch.Location
            Raise(watch, "OnMouseDown", MouseButtons.Left, 35, 25)
            Raise(watch, "OnMouseMove", MouseButtons.Left, 5, 5)
            Assert.Equal(New Point(start.X - 30, start.Y - 20), watch.Location)
            Raise(watch, "OnMouseDown", MouseButtons.Right, 35, 25)
            Raise(watch, "OnMouseMove", MouseButtons.Right, 5, 5)
            Assert.Equal(New Point(start.X - 30, start.Y - 20), watch.Location)
        End Using
    End Sub

    <Fact>
    Public Sub DecToStrPadsEveryBase()
        Using watch As New MainForm()
            Assert.Equal("07", watch.DecToStr(7, 0))
            Assert.Equal("0B", watch.DecToStr(11, 1))
            Assert.Equal("000101", watch.DecToStr(5, 2))
        End Using
    End Sub

    <Fact>
    Public Sub EachDigitGetsItsGlyph()
        Using watch = ShowWatch()
            watch.Timer1.Enabled = False
            For Each text As String In {"0123456789AB", "CDEF01234567"}
                watch.GrafView(text, 1)
                Assert.Equal(text, ReadDigits(Capture(watch.Location)))
            Next
        End Using
    End Sub

    ' Starts the built program as users start it and waits until it shows the time in decimal at the
    ' bottom-right corner of the working area.
    Private Sub RunProgram(test As Action(Of Process, Point))
        Dim area = Screen.PrimaryScreen.WorkingArea
        Dim corner As New Point(area.Right - 82, area.Bottom - 37)
        Using program = Process.Start(New ProcessStartInfo("mono", """" & GetType(MainForm).Assembly.Location & """") With {.UseShellExecute = False})
            Try
                Assert.True(ShowsNow(corner, AddressOf ReadDigits, Function(t) Format(t, "yyMMddHHmmss"), 20))
                test(program, corner)
            Finally
                If Not program.HasExited Then program.Kill()
            End Try
        End Using
    End Sub

    Private Function ShowWatch() As MainForm
        Dim watch As New MainForm()
        watch.Show()
        Application.DoEvents()
        Return watch
    End Function

    ' Raises ItemClicked as a real click does; under Mono PerformClick does not.
    Private Sub Click(watch As MainForm, text As String)
        Dim item = watch.ContextMenuStrip1.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = text)
        GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(watch.ContextMenuStrip1, {New ToolStripItemClickedEventArgs(item)})
    End Sub

    Private Sub Raise(watch As MainForm, name As String, button As MouseButtons, x As Integer, y As Integer)
        GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(watch, {New MouseEventArgs(button, 1, x, y, 0)})
    End Sub

    Private Function Ticks(watch As MainForm) As String
        Return String.Concat({watch.ToolStripMenuItem1, watch.ToolStripMenuItem2, watch.ToolStripMenuItem3}.Select(Function(i) If(i.Checked, "1", "0")))
    End Function

    Private Function Fields(t As Date, digits As Func(Of Integer, String)) As String
        Return String.Concat({t.Year Mod 100, t.Month, t.Day, t.Hour, t.Minute, t.Second}.Select(digits))
    End Function

    ' Reads the screen until it shows the time now or a second before, pumping the watch's timer.
    Private Function ShowsNow(corner As Point, read As Func(Of Bitmap, String), expected As Func(Of Date, String), Optional seconds As Integer = 3) As Boolean
        Dim deadline = Now.AddSeconds(seconds)
        Do
            Application.DoEvents()
            Dim text = read(Capture(corner))
            If text = expected(Now) OrElse text = expected(Now.AddSeconds(-1)) Then Return True
            Thread.Sleep(100)
        Loop While Now < deadline
        Return False
    End Function

    ' Takes the watch's decimal size: in binary it grows a pixel past the screen's bottom.
    Private Function Capture(corner As Point) As Bitmap
        Dim shot As New Bitmap(82, 37)
        Using g = Graphics.FromImage(shot)
            g.CopyFromScreen(corner, Point.Empty, shot.Size)
        End Using
        Return shot
    End Function

    Private Function ReadDigits(shot As Bitmap) As String
        Dim dots = {New Point(2, 1), New Point(4, 2), New Point(4, 5), New Point(2, 7), New Point(1, 5), New Point(1, 2), New Point(2, 4)}
        Dim text = ""
        For cell = 0 To 11
            Dim left = (cell Mod 6) * 14, top = (cell \ 6) * 19
            Dim code = String.Concat(dots.Select(Function(d) Lit(shot.GetPixel(left + d.X * 2, top + d.Y * 2))))
            text &= Hex(Array.IndexOf(Segments, code))
        Next
        Return text
    End Function

    ' Each bit is a bar across the middle of its cell; the time's rows sit 2 pixels lower.
    Private Function ReadBits(shot As Bitmap) As String
        Dim text = ""
        For row = 0 To 5
            For bit = 0 To 5
                text &= Lit(shot.GetPixel(bit * 14 + 4, row * 6 + 2 + If(row >= 3, 2, 0)))
            Next
        Next
        Return text
    End Function

    Private Function Lit(c As Color) As String
        Return If(c.R > 200 AndAlso c.G < 60, "1", "0")
    End Function
End Class
