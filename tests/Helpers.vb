<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives Form1 as a user does. c:\jww is /jww, laid out as run.sh lays it: a link c: -> / in the
''' working folder, and MONO_IOMAP=all from the test command.
''' </summary>
Friend Module Helpers
    Friend ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.."))

    ''' <summary>
    ''' compass.csv for a 50 m square at S = 1/500: six points, the last at the origin, kotei
    ''' 100, -150, 50, 0, 0, 0 and 1 ha. Rows after row 0 carry syuku and point only when asked.
    ''' </summary>
    Friend Function Survey(Optional youshi As String = "Ａ４縦", Optional laterScale As Boolean = True) As String
        Dim xy = {"50,0,100", "50,25,-150", "50,50,50", "0,50,0", "0,25,0", "0,0,0"}
        Dim rows As New List(Of String)
        For i = 0 To 5
            Dim scalePoint = If(i = 0 OrElse laterScale, "500," & (i + 1), ",")
            Dim p = xy(i).Split(","c)
            rows.Add(String.Join(",", "K1", "TITLE", "JIGYO", "FUKU", "1", "12", "ADDR", "NAME", "SITE", "1",
                                 youshi, scalePoint, p(0), p(1), "25", "25", p(2), "R" & i))
        Next
        Return String.Join(vbCrLf, rows) & vbCrLf
    End Function

    ''' <summary>
    ''' Writes c:\jww\compass.csv and shows a new Form1 on it.
    ''' </summary>
    Friend Function Shown(csv As String) As Form1
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Directory.CreateDirectory("/jww")
        Run("ln", "-sfn / c:")
        File.WriteAllText("/jww/compass.csv", csv)
        Dim f As New Form1
        f.Show()
        Return f
    End Function

    Friend Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls(name), T)
    End Function

    ''' <summary>
    ''' Presses 作成開始 and returns the ztemp.txt it writes.
    ''' </summary>
    Friend Function Create(f As Form) As String
        Ctl(Of Button)(f, "Button3").PerformClick()
        Return File.ReadAllText("/jww/ztemp.txt")
    End Function

    ''' <summary>
    ''' Runs act, closes the message box that it shows, and returns the box's text, or Nothing.
    ''' </summary>
    Friend Function BoxText(act As Action) As String
        Dim text As String = Nothing
        Using t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   For Each box In Application.OpenForms.OfType(Of Form)().Where(Function(b) b.Modal).ToList()
                                       text = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                                       box.Close()
                                   Next
                               End Sub
            t.Start()
            act()
        End Using
        Return text
    End Function

    ''' <summary>
    ''' Lets the form's timers run for ms milliseconds.
    ''' </summary>
    Friend Sub Pump(ms As Integer)
        Dim until = DateTime.Now.AddMilliseconds(ms)
        While DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Raises a control's protected event method, as the window system does for a key or a button.
    ''' </summary>
    Friend Sub Raise(c As Control, method As String, e As EventArgs)
        GetType(Control).GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>
    ''' The box around the black outline in the preview.
    ''' </summary>
    Friend Function Outline(f As Form) As Rectangle
        Dim bmp = CType(Ctl(Of PictureBox)(f, "PictureBox1").Image, Bitmap)
        Dim left = bmp.Width, top = bmp.Height, right = -1, bottom = -1
        For y = 0 To bmp.Height - 1
            For x = 0 To bmp.Width - 1
                Dim c = bmp.GetPixel(x, y)
                If c.R < 100 AndAlso c.G < 100 AndAlso c.B < 100 Then
                    left = Math.Min(left, x) : right = Math.Max(right, x)
                    top = Math.Min(top, y) : bottom = Math.Max(bottom, y)
                End If
            Next
        Next
        Return Rectangle.FromLTRB(left, top, right + 1, bottom + 1)
    End Function

    ''' <summary>
    ''' Runs a command and returns its output, pumping this process's messages meanwhile, so
    ''' that xclip can ask it for the clipboard.
    ''' </summary>
    Friend Function Run(file As String, args As String) As String
        Using p = Process.Start(New ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim text = p.StandardOutput.ReadToEndAsync()
            While Not p.HasExited
                Pump(100)
            End While
            Return text.Result
        End Using
    End Function

    ''' <summary>
    ''' Starts the program as the README does, through run.sh, and waits up to 20 s for a new X
    ''' window whose name matches pattern: its id, or Nothing.
    ''' </summary>
    Friend Function StartProgram(pattern As String, ByRef window As String) As Process
        Dim search = "search --name """ & pattern & """"
        Dim before = Run("xdotool", search).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim p = Process.Start(New ProcessStartInfo("sh", Root & "/run.sh") With {.UseShellExecute = False})
        For i = 1 To 100
            window = Run("xdotool", search).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Except(before).FirstOrDefault()
            If window IsNot Nothing Then Exit For
            Threading.Thread.Sleep(200)
        Next
        Return p
    End Function
End Module
