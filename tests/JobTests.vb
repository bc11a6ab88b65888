''' <summary>
''' One test for each job of JOBS.md.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' Starts the real program through run.sh and checks that a window whose whole name is "FM2JW
    ''' 2.2" appears and that its process is still running.
    ''' </summary>
    <Fact>
    Public Sub Start_opens_Form1_through_the_program_start()
        Dim window As String = Nothing
        Using p = StartProgram("^FM2JW 2.2$", window)
            Try
                Assert.NotNull(window)
                Assert.False(p.HasExited)
            Finally
                ' Kill sits in Finally so that a failed assertion still ends the started process
                ' before the next test runs.
                p.Kill()
            End Try
        End Using
        ' Then checks the same form in this process: the fixed border, and a preview image of 239
        ' by 166 pixels.
        Using f = Shown(Survey())
            Assert.Equal(FormBorderStyle.FixedSingle, f.FormBorderStyle)
            Assert.Equal(New Size(239, 166), Ctl(Of PictureBox)(f, "PictureBox1").Image.Size)
        End Using
    End Sub

    <Fact>
    Public Sub Second_copy_is_refused_and_the_first_keeps_running()
        Dim window As String = Nothing, box As String = Nothing
        Using first = StartProgram("^FM2JW 2.2$", window)
            Try
                Assert.NotNull(window)
                ' The second copy is looked for by a window named exactly "FM2JW". Return is sent
                ' to that window, and the second process must then exit within 20 s.
                Using second = StartProgram("^FM2JW$", box)
                    Assert.NotNull(box)
                    Run("xdotool", "windowfocus --sync " & box & " key Return")
                    Assert.True(second.WaitForExit(20000))
                End Using
                ' Refusing the second copy must not end the first one.
                Assert.False(first.HasExited)
            Finally
                first.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Create_writes_both_files_draws_the_preview_and_resets()
        ' Deleting ztemp.txt first makes sure that Create reads a file written by this press, not
        ' one left over from an earlier test.
        File.Delete("/jww/ztemp.txt")
        Using f = Shown(Survey())
            ' Clearing the clipboard makes the PIXMAP target checked below come only from this
            ' press.
            Clipboard.Clear()
            Dim z = Create(f)
            Assert.StartsWith("lg0" & vbCrLf, z)
            Assert.Contains("70000 25000 70000 50000" & vbCrLf, z)
            Assert.Contains("20000 25000 70000 25000" & vbCrLf, z)
            Assert.Contains("LAYSCALE = 500" & vbCrLf, File.ReadAllText("/jww/jw_win.jwf"))

            Dim preview = CType(Ctl(Of PictureBox)(f, "PictureBox1").Image, Bitmap)
            ' The dark outline of the 50 m square fills 101 by 101 pixels, starting at 70, 33.
            Assert.Equal(New Rectangle(70, 33, 101, 101), Outline(f))
            ' Scans every pixel of the 239 by 166 preview for at least one strongly red pixel.
            Assert.Contains(Enumerable.Range(0, 239).SelectMany(Function(x) Enumerable.Range(0, 166).Select(Function(y) preview.GetPixel(x, y))),
                            Function(c) c.R > 200 AndAlso c.G < 60 AndAlso c.B < 60)
            Assert.Contains("PIXMAP", Run("xclip", "-selection clipboard -t TARGETS -o"))

            Dim button = Ctl(Of Button)(f, "Button3")
            Assert.Equal("作成完了！", button.Text)
            Assert.Equal("４辺をクリックすると図を移動出来ます。", Ctl(Of Label)(f, "Label11").Text)
            ' The form's own timers must run for the button text and the hint label to return to
            ' their idle values.
            Pump(2500)
            Assert.Equal("作成開始", button.Text)
            Assert.Equal("", Ctl(Of Label)(f, "Label11").Text)
        End Using
    End Sub

    <Fact>
    Public Sub Pan_moves_the_preview_only_after_a_creation()
        Using f = Shown(Survey())
            Dim pb = Ctl(Of PictureBox)(f, "PictureBox1")
            ' A key and a held top strip before any creation must not move anything: the outline
            ' after Create is still at 70, 33.
            Raise(f, "OnKeyUp", New KeyEventArgs(Keys.NumPad8))
            Raise(pb, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 120, 10, 0))
            Pump(300)
            Raise(pb, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 120, 10, 0))
            Create(f)
            Assert.Equal(New Point(70, 33), Outline(f).Location)

            ' 2000 thousandths at S = 1/500 are 4 pixels.
            For Each k In {Keys.NumPad8, Keys.NumPad6, Keys.NumPad6, Keys.NumPad2, Keys.NumPad2, Keys.NumPad4}
                Raise(f, "OnKeyUp", New KeyEventArgs(k))
            Next
            ' The keys net to one step down and one step right (8 once against 2 twice, 6 twice
            ' against 4 once), so both coordinates grow by 4.
            Assert.Equal(New Point(74, 37), Outline(f).Location)

            ' Held on the top, left, bottom and right strips, the drawing moves toward that edge.
            For Each edge In {New Point(120, 10), New Point(10, 80), New Point(120, 130), New Point(210, 80)}
                Dim before = Outline(f).Location
                Raise(pb, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, edge.X, edge.Y, 0))
                Pump(450)
                Raise(pb, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, edge.X, edge.Y, 0))
                ' The move is measured at release. After 300 ms more the outline must not have
                ' moved, so movement stops with the button.
                Dim moved = Outline(f).Location - New Size(before)
                Pump(300)
                Assert.Equal(moved + New Size(before), Outline(f).Location)
                ' Signs are taken against the centre 120, 80. For example, the top strip at 120,
                ' 10 gives 0 and −70, so the drawing may only move up.
                Assert.True(Math.Sign(moved.X) = Math.Sign(edge.X - 120) AndAlso Math.Sign(moved.Y) = Math.Sign(edge.Y - 80), edge.ToString() & " moved " & moved.ToString())
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Jw_cad_starts_in_c_jww_or_is_reported_missing()
        ' Removing the log makes its later presence prove that this click started the program.
        File.Delete("/jww/jw_win.log")
        Using f = Shown(Survey())
            Dim button = Ctl(Of Button)(f, "Button4")
            File.Copy(Root & "/stubs/jw_win.exe", "/jww/jw_win.exe", True)
            ' Nothing means no message box appeared while the program was found.
            Assert.Null(BoxText(AddressOf button.PerformClick))
            ' Polls for up to 50 × 200 ms = 10 s for the started program to write its log.
            For i = 1 To 50
                If File.Exists("/jww/jw_win.log") Then Exit For
                Threading.Thread.Sleep(200)
            Next
            Assert.Equal("jw_win.exe stand-in started in /jww" & vbLf, File.ReadAllText("/jww/jw_win.log"))

            File.Delete("/jww/jw_win.exe")
            File.Delete("/jww/jw_win.log")
            ' With the executable removed, the click must show this message instead.
            Assert.Equal("jw_cad.exeが見つかりません。", BoxText(AddressOf button.PerformClick))
            Threading.Thread.Sleep(500)
            ' After half a second, still no log: nothing was started.
            Assert.False(File.Exists("/jww/jw_win.log"))
        End Using
    End Sub

    <Fact>
    Public Sub Close_ends_the_program()
        Dim button5 As Rectangle
        Using f = Shown(Survey())
            ' Button5's bounds come from a form made in this process. They are used as the click
            ' point in the separately started program's window, which takes the same layout for
            ' granted.
            button5 = Ctl(Of Button)(f, "Button5").Bounds
        End Using
        Dim window As String = Nothing
        Using p = StartProgram("^FM2JW 2.2$", window)
            Try
                Assert.NotNull(window)
                Threading.Thread.Sleep(1000)
                ' Clicks the button's centre, using integer halves of its width and height.
                Run("xdotool", $"mousemove --window {window} {button5.X + button5.Width \ 2} {button5.Y + button5.Height \ 2} click 1")
                Assert.True(p.WaitForExit(20000))
            Finally
                ' The process is killed only if the click did not already end it.
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ToRoundDown_truncates_toward_zero()
        Assert.Equal(1.23, Form1.ToRoundDown(1.239, 2))
        ' Truncation goes toward zero, so −1.239 gives −1.23, not −1.24.
        Assert.Equal(-1.23, Form1.ToRoundDown(-1.239, 2))
    End Sub
End Class
