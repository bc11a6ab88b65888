''' <summary>
''' Reads survey records from a comma-separated file into the sd array and turns them into a text
''' command file of segments, points, circles and labels, scaled by the first record's scale
''' denominator. It also writes a companion settings file and draws a small preview in PictureBox1.
''' Button1_Click must run before Button2_Click and PictureBox1_Draw, because both read ngyo and the
''' converted fields that only the reader fills; Button3_Click runs all three in that order. The
''' sakusei counter, raised by Button3_Click, gates the key and mouse handlers that shift the
''' preview through imofst_x and imofst_y, which only the preview uses, so the written files do not
''' follow those moves. Button2_Click and PictureBox1_Draw both overwrite the shared xzahyo_s2 and
''' yzahyo_s2 fields, and each recomputes them before use.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' One record per CSV row: the string fields hold the 19 columns as read, and the fields ending
    ''' in _s hold numbers converted from them. xzahyo_s2 and yzahyo_s2 hold shifted positions, in
    ''' drawing units after Button2_Click and in preview pixels after PictureBox1_Draw.
    ''' </summary>
    Private Structure CompassDat
        Public code As String
        Public title As String
        Public jigyomei As String
        Public fukujigyomei As String
        Public kubun As String
        Public bango As String
        Public jyusyo As String
        Public simei As String
        Public segyochi As String
        Public menseki As String
        Public youshi As String
        Public syuku As String
        Public point As String
        Public xzahyo As String
        Public yzahyo As String
        Public heikinx As String
        Public heikiny As String
        Public kotei As String
        Public rosen As String

        Public menseki_s As Single
        Public syuku_s As Integer
        Public point_s As Integer
        Public xzahyo_s As Integer
        Public yzahyo_s As Integer
        Public heikinx_s As Integer
        Public heikiny_s As Integer
        Public xzahyo_s2 As Integer
        Public yzahyo_s2 As Integer
        Public kotei_s As Single
    End Structure
    ''' <summary>
    ''' Records from the last read; ngyo is how many were read, while the array can hold one more
    ''' element because the writers resize it to upper bound ngyo.
    ''' </summary>
    Private sd() As CompassDat
    Private ngyo As Integer
    ''' <summary>
    ''' Preview shift in drawing units, changed by 2000 per key press or timer tick and applied only
    ''' in PictureBox1_Draw.
    ''' </summary>
    Private imofst_x As Integer = 0
    Private imofst_y As Integer = 0

    ''' <summary>
    ''' Cuts dValue to iDigits decimals toward zero: 2.3456 with 2 digits gives Floor(234.56)/100 =
    ''' 2.34, and -2.3456 gives Ceiling(-234.56)/100 = -2.34.
    ''' </summary>
    Public Shared Function ToRoundDown(ByVal dValue As Double, ByVal iDigits As Integer) As Double
        Dim dCoef As Double = System.Math.Pow(10, iDigits)
        If dValue > 0 Then
            Return System.Math.Floor(dValue * dCoef) / dCoef
        Else
            Return System.Math.Ceiling(dValue * dCoef) / dCoef
        End If
    End Function

    ''' <summary>
    ''' Writes ztemp.txt: a header, the traverse as segments, optionally the frame and north mark,
    ''' then survey points, labels, optional heights and the title block, and finally calls
    ''' jwf_file. Expects Button1_Click to have filled sd and ngyo.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim a, b, b1 As Integer
        Dim sokuten_r As Integer
        Dim hoi_r As Integer
        Dim jigyo_y, jigyo_h, xx, waku_x, waku_y, moji_y, moji_h As Integer
        Dim xx2, moji_x, jigyo_x As Integer
        Dim xx3, xx4, xx9, yy9 As Integer
        Dim mwx7, mwy7, mwx8, mwy8 As Integer
        Dim mwx9, mwy9, mwx10, mwy10 As Integer
        Dim mx, my_y As Integer
        Dim syuku_rate As Single
        Dim userName_ As String
        userName_ = System.Windows.Forms.SystemInformation.UserName

        Dim fname2 As String = "c:\jww\ztemp.txt"
        Dim kokumin As Integer = FreeFile()

        ' Keeps indices 0 to ngyo usable; with nothing read, sd(0) is a blank record whose syuku_s
        ' is 0, which makes every scaled size 0.
        ReDim Preserve sd(ngyo)

        a = 0
        b = 200000
        waku_x = 180000
        waku_y = 267000
        xx = 380000
        xx2 = 267000
        moji_x = -15000
        moji_y = -10000
        moji_h = 10000
        jigyo_x = 10000
        jigyo_y = 250000
        jigyo_h = 5000
        xx3 = 150000
        xx4 = 237000
        hoi_r = 12000
        mwx7 = 150000 : mwy7 = 249000
        mwx8 = 145000 : mwy8 = 226500
        mwx9 = 150000 : mwy9 = 231500
        mwx10 = 155000 : mwy10 = 226500
        mx = 148800 : my_y = 250000
        xx9 = 141800 : yy9 = 217500
        sokuten_r = 1500

        ' Layout sizes are given for scale 1:1000 and are multiplied by the first record's scale
        ' over 1000: with syuku_s 5000 the rate is 5, and waku_x 180000 becomes 900000. Assigning
        ' the Single product back to Integer rounds to a whole number.
        syuku_rate = sd(a).syuku_s / 1000
        waku_x = waku_x * syuku_rate
        waku_y = waku_y * syuku_rate
        xx = xx * syuku_rate
        xx2 = xx2 * syuku_rate
        jigyo_x = jigyo_x * syuku_rate
        jigyo_y = jigyo_y * syuku_rate
        jigyo_h = jigyo_h * syuku_rate
        sokuten_r = sokuten_r * syuku_rate

        moji_x = moji_x * syuku_rate
        moji_y = moji_y * syuku_rate
        moji_h = moji_h * syuku_rate
        xx3 = xx3 * syuku_rate
        xx4 = xx4 * syuku_rate
        hoi_r = hoi_r * syuku_rate
        mwx7 = mwx7 * syuku_rate
        mwy7 = mwy7 * syuku_rate
        mwx8 = mwx8 * syuku_rate
        mwy8 = mwy8 * syuku_rate
        mwx9 = mwx9 * syuku_rate
        mwy9 = mwy9 * syuku_rate
        mwx10 = mwx10 * syuku_rate
        mwy10 = mwy10 * syuku_rate
        mx = mx * syuku_rate
        my_y = my_y * syuku_rate
        xx9 = xx9 * syuku_rate
        yy9 = yy9 * syuku_rate

        Dim y_up As Integer
        Dim x_up As Integer

        Dim cmofst_x As Integer
        Dim cmofst_y As Integer

        ' Shifts the survey so the first record's heikinx_s, heikiny_s lands at (90000, 100000)
        ' scaled when youshi equals "Ａ４縦", and at (180000, 130000) scaled otherwise. The other
        ' branch also moves the north mark, its circle and the scale label right by b scaled,
        ' which is 200000 at rate 1.
        If sd(0).youshi = "Ａ４縦" Then
            cmofst_x = 90000 * syuku_rate - sd(a).heikinx_s
            cmofst_y = 100000 * syuku_rate - sd(a).heikiny_s
        Else
            cmofst_x = 180000 * syuku_rate - sd(a).heikinx_s
            cmofst_y = 130000 * syuku_rate - sd(a).heikiny_s
            xx3 = xx3 + b * syuku_rate
            mwx7 = mwx7 + b * syuku_rate
            mwx8 = mwx8 + b * syuku_rate
            mwx9 = mwx9 + b * syuku_rate
            mwx10 = mwx10 + b * syuku_rate
            mx = mx + b * syuku_rate
            xx9 = xx9 + b * syuku_rate
        End If

        ' Output mode replaces any earlier file; Print adds no line end, so each command carries
        ' its own vbCrLf.
        FileOpen(kokumin, fname2, OpenMode.Output)

        Print(kokumin, "lg0" & vbCrLf)
        Print(kokumin, "ly0" & vbCrLf)
        Print(kokumin, "lc2" & vbCrLf)
        Print(kokumin, "lt1" & vbCrLf)
        Print(kokumin, "lw0" & vbCrLf)
        Print(kokumin, "cn4" & vbCrLf)
        Print(kokumin, "cn" & Chr(34) & "$<ＭＳ 明朝>" & vbCrLf)
        Print(kokumin, "#" & vbCrLf)

        '施業図（図面）の位置をオフセット（シフト）する
        For a = 0 To ngyo - 1
            ' x_up and y_up start at 0, so after the shift they mark where the survey origin
            ' lands.
            sd(a).xzahyo_s2 = sd(a).xzahyo_s + cmofst_x
            sd(a).yzahyo_s2 = sd(a).yzahyo_s + cmofst_y
        Next
        x_up = x_up + cmofst_x
        y_up = y_up + cmofst_y

        ' Each record is joined to the next; the last pass instead draws from the shifted origin
        ' to the first record, so with three records the segments are 0 to 1, 1 to 2 and origin to
        ' 0.
        For a = 0 To ngyo - 1
            If a <> ngyo - 1 Then
                Print(kokumin, sd(a).xzahyo_s2 & " " & sd(a).yzahyo_s2 & " " & sd(a + 1).xzahyo_s2 & " " & sd(a + 1).yzahyo_s2 & vbCrLf)
            Else
                Print(kokumin, x_up & " " & y_up & " " & sd(0).xzahyo_s2 & " " & sd(0).yzahyo_s2 & vbCrLf)
            End If
        Next

        ' With CheckBox1 unchecked, the file gets the outer frame, the north mark and its circle,
        ' two short strokes at (moji_x, moji_y) and the title block below; with it checked, all of
        ' these are left out.
        If CheckBox1.Checked = False Then
            '
            '   外枠
            '
            If sd(0).youshi = "Ａ４縦" Then
                ' Four segments around the rectangle from (0,0) to (waku_x, waku_y), or to (xx,
                ' xx2) for any other youshi value.
                Print(kokumin, "0 0 0 " & waku_y & vbCrLf)
                Print(kokumin, "0 " & waku_y & " " & waku_x & " " & waku_y & vbCrLf)
                Print(kokumin, waku_x & " " & waku_y & " " & waku_x & " 0" & vbCrLf)
                Print(kokumin, waku_x & " 0 0 0" & vbCrLf)
            Else
                Print(kokumin, "0 0 0 " & xx2 & vbCrLf)
                Print(kokumin, "0 " & xx2 & " " & xx & " " & xx2 & vbCrLf)
                Print(kokumin, xx & " " & xx2 & " " & xx & " 0" & vbCrLf)
                Print(kokumin, xx & " 0 0 0" & vbCrLf)
            End If
            '
            '   方位記号
            '
            Print(kokumin, mwx7 & " " & mwy7 & " " & mwx8 & " " & mwy8 & vbCrLf)
            ' With the segment above, these close the four-sided north mark 7-8-9-10-7, whose
            ' corners at rate 1 are (150000, 249000), (145000, 226500), (150000, 231500) and
            ' (155000, 226500).
            Print(kokumin, mwx8 & " " & mwy8 & " " & mwx9 & " " & mwy9 & vbCrLf)
            Print(kokumin, mwx9 & " " & mwy9 & " " & mwx10 & " " & mwy10 & vbCrLf)
            Print(kokumin, mwx10 & " " & mwy10 & " " & mwx7 & " " & mwy7 & vbCrLf)
            '
            '   方位記号の円
            '
            Print(kokumin, "ci " & xx3 & " " & xx4 & " " & hoi_r & vbCrLf)

            Print(kokumin, "lc9" & vbCrLf)
            ' Two strokes from (moji_x, moji_y), one up and one right by moji_h, written between
            ' lc9 and lc2; at rate 1 they start at (-15000, -10000), outside the frame.
            Print(kokumin, moji_x & " " & moji_y & " " & moji_x & " " & moji_y + moji_h & vbCrLf)
            Print(kokumin, moji_x & " " & moji_y & " " & moji_x + moji_h & " " & moji_y & vbCrLf)
            Print(kokumin, "lc2" & vbCrLf)
        End If

        '
        '   測点
        '
        Print(kokumin, "ly1" & vbCrLf)
        ' Every record gets a point; the origin gets one too unless the last record's x equals the
        ' origin's x.
        Print(kokumin, "pn3" & vbCrLf)

        For a = 0 To ngyo - 1
            Print(kokumin, "pt " & sd(a).xzahyo_s2 & " " & sd(a).yzahyo_s2 & vbCrLf)
        Next

        If sd(ngyo - 1).xzahyo_s2 <> x_up Then
            Print(kokumin, "pt " & x_up & " " & y_up & vbCrLf)
        End If
        '
        '   測点番号
        '
        If CheckBox2.Checked = True Then
            ' Numbers every point when checked, otherwise every fifth: the loop below starts at -1
            ' and skips that value, so step 5 labels indices 4, 9 and 14 as 5, 10 and 15.
            b1 = 1
        Else
            b1 = 5
        End If

        Print(kokumin, "ly7" & vbCrLf)
        Print(kokumin, "cc0" & vbCrLf)
        Print(kokumin, "cn3" & vbCrLf)

        ' CheckBox4 labels the origin B.P and the last record E.P, and gives each earlier record
        ' the rosen text of the record after it. Labels sit 1000 right and 500 up, offsets that
        ' are not scaled by syuku_rate.
        If CheckBox4.Checked Then
            Print(kokumin, "ch " & x_up + 1000 & " " & y_up + 500 & " " & Chr(34) & "B.P" & vbCrLf)
            For a = 0 To ngyo - 2
                Print(kokumin, "ch " & sd(a).xzahyo_s2 + 1000 & " " & sd(a).yzahyo_s2 + 500 & " " & Chr(34) & sd(a + 1).rosen & vbCrLf)
            Next
            a = ngyo - 1
            Print(kokumin, "ch " & sd(a).xzahyo_s2 + 1000 & " " & sd(a).yzahyo_s2 + 500 & " " & Chr(34) & "E.P" & vbCrLf)
        Else
            ' The last record gets no label here; the origin gets label 0 and, unless CheckBox3 is
            ' checked, a circle of radius sokuten_r.
            For a = -1 To ngyo - 2 Step b1
                If a > -1 Then
                    Print(kokumin, "ch " & sd(a).xzahyo_s2 + 1000 & " " & sd(a).yzahyo_s2 + 500 & " " & Chr(34) & a + 1 & vbCrLf)
                    If CheckBox3.Checked = False Then
                        Print(kokumin, "ci " & sd(a).xzahyo_s2 & " " & sd(a).yzahyo_s2 & " " & sokuten_r & vbCrLf)
                    End If
                End If
            Next
            Print(kokumin, "ch " & x_up + 1000 & " " & y_up + 500 & " " & Chr(34) & "0" & vbCrLf)
            If CheckBox3.Checked = False Then
                Print(kokumin, "ci " & x_up & " " & y_up & " " & sokuten_r & vbCrLf)
            End If
        End If
        '
        ' 　2.5Dデータを出力する場合は各測点の節に高さを出力する
        '
        If CheckBox3.Checked Then
            ' Heights go out only with CheckBox3 checked: each record up to ngyo - 2 gets its
            ' cumulative kotei text, already set to one decimal by Button1_Click, and the origin
            ' gets 0.
            Print(kokumin, "cn1" & vbCrLf)
            For a = -1 To ngyo - 2
                If a > -1 Then
                    Print(kokumin, "c2 " & sd(a).xzahyo_s2 & " " & sd(a).yzahyo_s2 & " " & Chr(34) & sd(a).kotei & ",0" & vbCrLf)
                End If
            Next
            Print(kokumin, "c2 " & x_up & " " & y_up & " " & Chr(34) & "0,0" & vbCrLf)
        End If
        '
        '   図面外文字
        '
        Print(kokumin, "cn4" & vbCrLf)
        If CheckBox1.Checked = False Then
            '
            '   事業名
            '
            a = 0
            ' Each line steps down from jigyo_y by jigyo_h, so at rate 1 the lines sit at 245000,
            ' 240000 and so on down to 215000.
            Print(kokumin, "ch " & jigyo_x & " " & jigyo_y - jigyo_h * 1 & " " & Chr(34) & "事　業　名：" & sd(a).jigyomei & vbCrLf)
            Print(kokumin, "ch " & jigyo_x & " " & jigyo_y - jigyo_h * 2 & " " & Chr(34) & "　　　　　　" & sd(a).fukujigyomei & vbCrLf)
            '
            '   番号
            '
            Print(kokumin, "ch " & jigyo_x & " " & jigyo_y - jigyo_h * 3 & " " & Chr(34) & "番　　　号：" & sd(a).bango & vbCrLf)
            '
            '   事業者住所
            '
            Print(kokumin, "ch " & jigyo_x & " " & jigyo_y - jigyo_h * 4 & " " & Chr(34) & "事業者住所：" & sd(a).jyusyo & vbCrLf)
            '
            '   氏名
            '
            Print(kokumin, "ch " & jigyo_x & " " & jigyo_y - jigyo_h * 5 & " " & Chr(34) & "　　　氏名：" & sd(a).simei & vbCrLf)
            '
            '   施業地
            '
            Print(kokumin, "ch " & jigyo_x & " " & jigyo_y - jigyo_h * 6 & " " & Chr(34) & "事業施業地：" & sd(a).segyochi & vbCrLf)
            '
            '   面積
            '
            If CheckBox4.Checked = False Then
                ' The area line is dropped in CheckBox4 mode, which also swaps point numbers for
                ' rosen names.
                Print(kokumin, "ch " & jigyo_x & " " & jigyo_y - jigyo_h * 7 & " " & Chr(34) & "面　　　積：" & sd(a).menseki & " ha" & vbCrLf)
            End If

            ' A factor of 51 puts this line at 250000 - 255000 = -5000 at rate 1, below the
            ' frame's bottom edge. It carries the first record's code, the logged-in user name and
            ' kk from the last read.
            Print(kokumin, "ch " & jigyo_x & " " & jigyo_y - jigyo_h * 51 & " " & Chr(34) & sd(a).code & userName_ & "   kk=" & kk & vbCrLf)


            '北マーク
            Print(kokumin, "ch " & mx & " " & my_y & " " & Chr(34) & "Ｎ" & vbCrLf)

            '尺度
            Print(kokumin, "ch " & xx9 & " " & yy9 & " " & Chr(34) & "S = 1/" & sd(a).syuku_s & vbCrLf)

            'タイトル
            Print(kokumin, "cn5" & vbCrLf)
            ' A factor of -1 lifts the title above jigyo_y, to 255000 at rate 1, and it is written
            ' after cn5 instead of cn4.
            Print(kokumin, "ch " & jigyo_x & " " & jigyo_y - jigyo_h * -1 & " " & Chr(34) & sd(a).title & vbCrLf)
        End If
        'ファイルをクローズする
        FileClose(kokumin)
        ' The settings file is written only after the command file is closed, and both take their
        ' scale from sd(0).
        jwf_file()

    End Sub

    ''' <summary>
    ''' Reads every record of compass.csv, 19 comma-separated fields per record, into sd, converting
    ''' numbers by implicit string conversion. A value that does not convert throws: ngyo then
    ''' counts only the records already finished, and the exception goes on to the caller.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim fname As String = "c:\jww\compass.csv"
        Dim kokumin As Integer = FreeFile() ' ファイル番号
        Dim gyo As Integer

        'ファイルを読み込みでオープン
        FileOpen(kokumin, fname, OpenMode.Input)
        Try

            While Not EOF(kokumin)

                ' Each pass grows sd by one element. On the first pass gyo is 0, so sd shrinks to
                ' one element and records left from an earlier, longer read are dropped.
                ReDim Preserve sd(gyo)

                Input(kokumin, sd(gyo).code)
                Input(kokumin, sd(gyo).title)
                Input(kokumin, sd(gyo).jigyomei)
                Input(kokumin, sd(gyo).fukujigyomei)
                Input(kokumin, sd(gyo).kubun)
                Input(kokumin, sd(gyo).bango)
                Input(kokumin, sd(gyo).jyusyo)
                Input(kokumin, sd(gyo).simei)
                Input(kokumin, sd(gyo).segyochi)
                Input(kokumin, sd(gyo).menseki)
                Input(kokumin, sd(gyo).youshi)
                Input(kokumin, sd(gyo).syuku)
                Input(kokumin, sd(gyo).point)
                Input(kokumin, sd(gyo).xzahyo)
                Input(kokumin, sd(gyo).yzahyo)
                Input(kokumin, sd(gyo).heikinx)
                Input(kokumin, sd(gyo).heikiny)
                Input(kokumin, sd(gyo).kotei)
                Input(kokumin, sd(gyo).rosen)

                '数値変換
                sd(gyo).menseki_s = sd(gyo).menseki
                ' Rewrites the area text with two decimals for the title block, so "1.5" becomes
                ' "1.50".
                sd(gyo).menseki = sd(gyo).menseki_s.ToString("##0.00")

                ' An empty scale leaves syuku_s and point_s as they were, which is 0 for a newly
                ' added element; only sd(0).syuku_s is read later.
                If sd(gyo).syuku <> "" Then
                    sd(gyo).syuku_s = sd(gyo).syuku
                    sd(gyo).point_s = sd(gyo).point
                End If
                ' Coordinates are multiplied by 1000 and rounded to Integer, so "12.345" becomes
                ' 12345.
                sd(gyo).xzahyo_s = CSng(sd(gyo).xzahyo) * 1000
                sd(gyo).yzahyo_s = CSng(sd(gyo).yzahyo) * 1000
                sd(gyo).heikinx_s = CSng(sd(gyo).heikinx) * 1000
                sd(gyo).heikiny_s = CSng(sd(gyo).heikiny) * 1000
                sd(gyo).kotei_s = sd(gyo).kotei
                ' The total adds each record's own kotei value before that value is turned into a
                ' running sum.
                kotei_abs_total = kotei_abs_total + Math.Abs(sd(gyo).kotei_s)

                ' kotei_s becomes the running sum of the kotei column, so inputs 1.2, -0.5 and 2.0
                ' give 1.2, 0.7 and 2.7. kotei is then replaced by that sum with one decimal.
                If gyo > 0 Then
                    sd(gyo).kotei_s = sd(gyo).kotei_s + sd(gyo - 1).kotei_s
                End If

                sd(gyo).kotei = sd(gyo).kotei_s.ToString("##0.0")

                gyo = gyo + 1

                ngyo = gyo
            End While

            ' kk is 0.5 plus the total of |kotei| divided by 4 times the radius of a circle whose
            ' area is the first record's hectares times 10000, cut to two decimals. For example, 1
            ' ha gives a radius of sqrt(10000/π) ≈ 56.42 and a divisor of ≈ 225.68, so a total of
            ' 100 gives 0.443, cut to 0.44, and kk is 0.94.
            kk_s = 0.5 + ToRoundDown(kotei_abs_total / (4 * Math.Sqrt((sd(0).menseki_s * 10000 / Math.PI))), 2)
            kk = kk_s.ToString("##0.00")

        Finally
            ' Resets the total and closes the file, also when a field does not convert, so the
            ' next run, which reads the file again, starts from zero.
            kotei_abs_total = 0

            'ファイルをクローズする
            FileClose(kokumin)
        End Try

    End Sub

    ''' <summary>
    ''' Writes jw_win.jwf, replacing any earlier content: fixed settings lines plus LAYSCALE, set to
    ''' the first record's scale denominator.
    ''' </summary>
    Private Sub jwf_file()

        Dim fname3 As String = "c:\jww\jw_win.jwf"
        Dim kokumin As Integer = FreeFile()
        FileOpen(kokumin, fname3, OpenMode.Output)

        Print(kokumin, "S_COMM_0 = 00 35 A3 1 1 100 0 0 0" & vbCrLf)
        Print(kokumin, "LAYSCALE = " & sd(0).syuku_s & vbCrLf)
        Print(kokumin, "MHEN = -1 " & Chr(34) & "$<ＭＳ 明朝>" & vbCrLf)
        Print(kokumin, "PCOLLOR_1 =   0  255  255    2     0.3" & vbCrLf)
        Print(kokumin, "PCOLLOR_2 =   0  255  255    4     0.5" & vbCrLf)
        Print(kokumin, "PCOLLOR_3 =   0  255  255    3     0.4" & vbCrLf)
        Print(kokumin, "PCOLLOR_4 =   0  255  255    3     0.4" & vbCrLf)
        Print(kokumin, "PCOLLOR_5 =   0  255  255    2     0.3" & vbCrLf)
        Print(kokumin, "PCOLLOR_6 =   0  255  255    2     0.3" & vbCrLf)
        Print(kokumin, "PCOLLOR_7 =   0  255  255    1     0.2" & vbCrLf)
        Print(kokumin, "PCOLLOR_8 =   0  255  255    1     0.2" & vbCrLf)

        FileClose(kokumin)
    End Sub

    ''' <summary>
    ''' Runs the read, the write and the preview in that order, so an exception from the read stops
    ''' the rest. It then starts Timer1, whose first tick resets the button and label, and raises
    ''' sakusei, which turns on the key and mouse moves of the preview.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click


        Button1_Click(sender, e)
        Button2_Click(sender, e)

        PictureBox1_Draw()
        Timer1.Enabled = True

        System.Media.SystemSounds.Asterisk.Play()
        Button3.ForeColor = Color.Red
        Button3.Text = "作成完了！"

        Label11.ForeColor = Color.Red
        Label11.Text = "４辺をクリックすると図を移動出来ます。"
        sakusei = sakusei + 1

    End Sub

    ''' <summary>
    ''' Starts the external program from its own folder. A Win32Exception, which Start throws when
    ''' the file cannot be started, shows a message; any other exception is ignored.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Dim myProcess As New System.Diagnostics.Process()

        With myProcess.StartInfo
            .Arguments = ""
            .WorkingDirectory = "c:\jww"
            .FileName = "c:\jww\jw_win.exe"
        End With
        'プロセスを開始する
        Try
            myProcess.Start()

        Catch ex As System.ComponentModel.Win32Exception
            MsgBox("jw_cad.exeが見つかりません。")
        Catch ex As Exception
        End Try

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' After a first build, number-pad keys 8 and 2 move the preview up and down and keys 6 and 4
    ''' move it right and left, 2000 drawing units per press, which is 2 pixels at syuku_s 1000.
    ''' </summary>
    Private Sub Form1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Dim key As System.Windows.Forms.Keys = e.KeyCode
        If sakusei Then
            If key = Keys.NumPad8 Then
                imofst_y = imofst_y + 2000
                PictureBox1_Draw()
            ElseIf key = Keys.NumPad2 Then
                imofst_y = imofst_y - 2000
                PictureBox1_Draw()
            ElseIf key = Keys.NumPad6 Then
                imofst_x = imofst_x + 2000
                PictureBox1_Draw()
            ElseIf key = Keys.NumPad4 Then
                imofst_x = imofst_x - 2000
                PictureBox1_Draw()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Ends the program if another process with the same name is running, then gives PictureBox1 a
    ''' 239 × 166 bitmap, the size that PictureBox1_Draw assumes in pbw and pbh.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1 Then
            MessageBox.Show("多重起動は出来ません。", "FM2JW")
            End
        End If
        Me.FormBorderStyle = FormBorderStyle.FixedSingle

        ' PictureBox に関連付ける為の Bitmap オブジェクト作成
        With PictureBox1
            .Image = New Bitmap(239, 166)
        End With

    End Sub

    ''' <summary>
    ''' Redraws the preview. It places the first record's heikinx_s, heikiny_s at the bitmap centre
    ''' plus the imofst shift, scales by 1/syuku_s, draws the traverse in the same way as
    ''' Button2_Click, prints kk and copies the bitmap to the clipboard.
    ''' </summary>
    Private Sub PictureBox1_Draw()

        Dim b_up As Integer
        Dim shrink As Integer
        Dim auto_fit As Integer
        Dim outside As Integer
        Dim syuku_rate As Single
        Dim scale_rate As Single

        Dim x_up As Integer
        Dim y_up As Integer

        ReDim Preserve sd(ngyo)
        b_up = 0
        shrink = 1

        Dim pbw As Integer = 239
        Dim pbh As Integer = 166

        '描画用 Graphicsクラス作成
        Dim g As Graphics = Graphics.FromImage(PictureBox1.Image)

        '背景
        g.Clear(Color.White)

        ' With syuku_s 5000, the rate is 5 and the scale 1/5000: a point at heikinx_s maps to
        ' 119500 × 5 / 5000 = 119.5, and one at heikiny_s to 83000 × 5 / 5000 = 83, the centre of
        ' the 239 × 166 bitmap.
        syuku_rate = sd(b_up).syuku_s / 1000
        scale_rate = 1 / sd(b_up).syuku_s
        Dim old_xx_s As Integer
        Dim old_yy_s As Integer

        old_xx_s = 119500 * syuku_rate - sd(b_up).heikinx_s
        old_yy_s = -(83000 * syuku_rate + sd(b_up).heikiny_s)

        For b_up = 0 To ngyo - 1
            sd(b_up).xzahyo_s2 = (sd(b_up).xzahyo_s + old_xx_s + imofst_x) * scale_rate
            ' Y is negated so that a larger survey y sits higher in the bitmap. The results round
            ' into Integer fields, so the preview works in whole pixels.
            sd(b_up).yzahyo_s2 = -(sd(b_up).yzahyo_s + old_yy_s + imofst_y) * scale_rate
        Next

        ' x_up and y_up start at 0 and become the pixel of the survey origin.
        x_up = (x_up + old_xx_s + imofst_x) * scale_rate
        y_up = -(y_up + old_yy_s + imofst_y) * scale_rate

        auto_fit = 0

        '図面の位置が範囲外に出る時は縮尺を小さくする

        If auto_fit Then
            While shrink
                outside = 0
                For b_up = 0 To ngyo - 1
                    If sd(b_up).xzahyo_s2 < 0 Or sd(b_up).xzahyo_s2 > pbw Then
                        outside = outside + 1
                    End If

                    If sd(b_up).yzahyo_s2 < 0 Or sd(b_up).yzahyo_s2 > pbh Then
                        outside = outside + 1
                    End If
                Next
                If outside > 0 Then
                    shrink = 1
                Else
                    shrink = 0
                End If
                If shrink = 1 Then
                    scale_rate = scale_rate * 0.9
                    For b_up = 0 To ngyo - 1
                        sd(b_up).xzahyo_s2 = (sd(b_up).xzahyo_s + old_xx_s + imofst_x) * scale_rate
                        sd(b_up).yzahyo_s2 = -(sd(b_up).yzahyo_s + old_yy_s + imofst_y) * scale_rate
                    Next
                    x_up = (x_up + old_xx_s + imofst_x) * scale_rate
                    y_up = -(y_up + old_yy_s + imofst_y) * scale_rate
                End If

            End While
        End If
        ' Same order as the command file: each record to the next, and on the last pass from the
        ' origin to the first record.
        For b_up = 0 To ngyo - 1
            If b_up <> ngyo - 1 Then
                g.DrawLine(System.Drawing.Pens.Black, sd(b_up).xzahyo_s2, sd(b_up).yzahyo_s2, sd(b_up + 1).xzahyo_s2, sd(b_up + 1).yzahyo_s2)
            Else
                g.DrawLine(System.Drawing.Pens.Black, x_up, y_up, sd(0).xzahyo_s2, sd(0).yzahyo_s2)
            End If
        Next
        With PictureBox1
            Dim old_font As Font = .Font
            .Font = New Font("ＭＳ Ｐゴシック", 14) '表示するフォントや大きさ
            ' The first draw finds the form's font here, which stays.
            If old_font IsNot Me.Font Then old_font.Dispose()
            g.DrawString("kk= " & kk, .Font, Brushes.Red, 150, 130)
        End With

        ' Refresh shows the bitmap, which was drawn in place, before the Graphics object is
        ' released.
        PictureBox1.Refresh()
        g.Dispose()

        '****************************************
        'クリップボードに登録
        System.Windows.Forms.Clipboard.SetDataObject(PictureBox1.Image, True)

    End Sub

    ''' <summary>
    ''' Checking CheckBox3 shows usage steps for the height output; unchecking it shows nothing.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        If CheckBox3.Checked Then
            MsgBox("【 Jw_cad 2.5D機能の使い方 】" & vbCrLf & vbCrLf _
                   & "１．2.5Dデータ出力にチェックして施業図を作成すると、各測点に2.5D用高さデータが出力されます。" & vbCrLf & "２．Jw_cadのメニューより［その他］－［2.5D］を選択し、透視図、鳥瞰図、アイソメのどれかを選択すると、立体図が表示されます。" & vbCrLf & "３．見たい角度を決めて、書き込みレイヤを選び、作図を選択すると作図されます。" & vbCrLf & "４．線の伸縮コマンドなどで隠線処理をして完成です。", MsgBoxStyle.Information, "FM2JW")
        End If
    End Sub

    ''' <summary>
    ''' Runs once per build: it restores Button3, clears Label11 and then stops itself until
    ''' Button3_Click starts it again.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Button3.ForeColor = Color.Black
        Button3.Text = "作成開始"

        Label11.Text = ""
        Timer1.Enabled = False

    End Sub

    ''' <summary>
    ''' Edge region of the last press in PictureBox1, set by PictureBox1_MouseDown and read by
    ''' Timer2_Tick: 0 none, 1 top, 2 left, 3 bottom, 4 right.
    ''' </summary>
    Private mouse_po As Integer
    Private mouse_wh As Integer
    ''' <summary>
    ''' Number of builds; any nonzero value counts as True in the key and mouse handlers.
    ''' </summary>
    Private sakusei As Integer = 0
    ''' <summary>
    ''' Sum of |kotei| over the rows read; it builds up across Input passes and is reset when the
    ''' read ends.
    ''' </summary>
    Private kotei_abs_total As Single
    ''' <summary>
    ''' kk as text with two decimals, shown in the preview and in the title block.
    ''' </summary>
    Private kk As String
    Private kk_s As Single


    ''' <summary>
    ''' While the mouse is held on an edge, each tick moves the preview 2000 drawing units toward
    ''' that edge and redraws; region 0 does nothing.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick

        If mouse_po = 1 Then
            imofst_y = imofst_y + 2000
            PictureBox1_Draw()
        ElseIf mouse_po = 2 Then
            imofst_x = imofst_x - 2000
            PictureBox1_Draw()
        ElseIf mouse_po = 3 Then
            imofst_y = imofst_y - 2000
            PictureBox1_Draw()

        ElseIf mouse_po = 4 Then
            imofst_x = imofst_x + 2000
            PictureBox1_Draw()
        End If
    End Sub

    Private Sub PictureBox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseClick
    End Sub
    ''' <summary>
    ''' The edges are bands 40 pixels wide. x strictly between 40 and 200 with y under 40 is the
    ''' top, and with y over 120 the bottom; y strictly between 40 and 120 with x under 40 is the
    ''' left, and with x over 200 the right. Corners, the middle and the exact boundary values give
    ''' 0. The timer starts only once a build has run, and MouseUp stops it.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown

        mouse_po = 0
        If e.X > 40 And e.X < 200 Then
            If e.Y < 40 Then
                mouse_po = 1
            ElseIf e.Y > 120 Then
                mouse_po = 3
            End If
        End If
        If e.Y > 40 And e.Y < 120 Then
            If e.X < 40 Then
                mouse_po = 2
            ElseIf e.X > 200 Then
                mouse_po = 4
            End If
        End If
        If sakusei Then
            Timer2.Enabled = True
        End If
    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Timer2.Enabled = False
    End Sub

    Private Sub Form1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        mouse_wh = mouse_wh + e.Delta

    End Sub
End Class
