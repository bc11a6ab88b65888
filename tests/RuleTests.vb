''' <summary>
''' The rules that 作成開始 rests on, read from the ztemp.txt it writes. Survey is a 50 m square at
''' S = 1/500, so sheet values are halved and the outline starts at 70000 25000 on Ａ４縦.
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub Kk_adds_absolute_kotei_and_each_press_starts_from_zero()
        Using f = Shown(Survey())
            ' 0.5 + ToRoundDown(300 / (4 × √(10000 / π)), 2) = 0.5 + 1.32
            Assert.Contains("   kk=1.82" & vbCrLf, Create(f))
            ' A second press gives the same 1.82, so kk is not carried over from the first press.
            Assert.Contains("   kk=1.82" & vbCrLf, Create(f))

            ' A field that does not convert stops the read; the next press still starts from zero.
            File.WriteAllText("/jww/compass.csv", Survey().Replace("25,25,50,R2", "25,25,x,R2"))
            ' The kotei field of row R2 is replaced by x, and the press fails with
            ' InvalidCastException.
            Assert.Throws(Of InvalidCastException)(Sub() Create(f))
            File.WriteAllText("/jww/compass.csv", Survey())
            Assert.Contains("   kk=1.82" & vbCrLf, Create(f))
        End Using
    End Sub

    <Fact>
    Public Sub Paper_Ａ４縦_is_portrait_and_any_other_is_wide_with_the_arrow_moved_right()
        Using f = Shown(Survey())
            Dim z = Create(f)
            ' On portrait Ａ４縦, the frame line at 133500 reaches across to 90000.
            Assert.Contains("0 133500 90000 133500" & vbCrLf, z)
            Assert.Contains("ci 75000 118500 6000" & vbCrLf, z)
            Assert.Contains("ch 70900 108750 ""S = 1/500" & vbCrLf, z)
        End Using
        Using f = Shown(Survey("Ａ３横"))
            Dim z = Create(f)
            ' On Ａ３横, the whole drawing shifts. The outline corner goes from 70000 25000 to 115000
            ' 40000, and the frame widens to 190000.
            Assert.Contains("115000 40000 115000 65000" & vbCrLf, z)
            Assert.Contains("0 133500 190000 133500" & vbCrLf, z)
            ' The north circle and the scale text both move 100000 to the right: 75000 becomes
            ' 175000 and 70900 becomes 170900.
            Assert.Contains("ci 175000 118500 6000" & vbCrLf, z)
            Assert.Contains("ch 170900 108750 ""S = 1/500" & vbCrLf, z)
        End Using
    End Sub

    <Fact>
    Public Sub CheckBox1_leaves_out_frame_arrow_and_site_text()
        Using f = Shown(Survey())
            Ctl(Of CheckBox)(f, "CheckBox1").Checked = True
            Dim z = Create(f)
            ' The outline is still drawn, while the frame line, the arrow circle and the site
            ' heading are absent.
            Assert.Contains("70000 25000 70000 50000" & vbCrLf, z)
            Assert.DoesNotContain("0 0 0 133500", z)
            Assert.DoesNotContain("ci 75000 118500", z)
            Assert.DoesNotContain("事　業　名", z)
        End Using
    End Sub

    <Fact>
    Public Sub Point_numbers_every_fifth_or_with_CheckBox2_every_point()
        Using f = Shown(Survey())
            Dim z = Create(f)
            ' By default only some points get a number and a 750 circle. Label 5 sits at 20000
            ' 50000, and label 1 does not appear.
            Assert.Contains("ch 21000 50500 ""5" & vbCrLf & "ci 20000 50000 750" & vbCrLf, z)
            Assert.DoesNotContain("""1" & vbCrLf, z)
            Assert.Contains("ch 21000 25500 ""0" & vbCrLf & "ci 20000 25000 750" & vbCrLf, z)

            Ctl(Of CheckBox)(f, "CheckBox2").Checked = True
            z = Create(f)
            ' With CheckBox2, point 1 at 50, 0 lands at 70000 25000 against the origin at 20000
            ' 25000, so each metre adds 1000.
            Assert.Contains("ch 71000 25500 ""1" & vbCrLf & "ci 70000 25000 750" & vbCrLf, z)
            Assert.Contains("ch 21000 75500 ""4" & vbCrLf, z)
        End Using
    End Sub

    <Fact>
    Public Sub CheckBox4_labels_route_points_and_drops_the_area()
        Using f = Shown(Survey())
            Ctl(Of CheckBox)(f, "CheckBox4").Checked = True
            Dim z = Create(f)
            ' Route labels begin with B.P at the origin, followed by R1 at 70000 25000. They end
            ' with R5 and then E.P back at the origin.
            Assert.Contains("ch 21000 25500 ""B.P" & vbCrLf & "ch 71000 25500 ""R1" & vbCrLf, z)
            Assert.Contains("ch 21000 50500 ""R5" & vbCrLf & "ch 21000 25500 ""E.P" & vbCrLf, z)
            ' The name R0 of row 0 is never printed, and the area heading is dropped.
            Assert.DoesNotContain("""R0", z)
            Assert.DoesNotContain("面　　　積", z)
        End Using
    End Sub

    <Fact>
    Public Sub CheckBox3_shows_its_help_and_labels_running_kotei_heights_without_circles()
        Using f = Shown(Survey())
            ' BoxText closes the help box that checking CheckBox3 opens, and returns its text.
            Assert.StartsWith("【 Jw_cad 2.5D機能の使い方 】", BoxText(Sub() Ctl(Of CheckBox)(f, "CheckBox3").Checked = True))
            Dim z = Create(f)
            ' Heights run on from row to row: 100, then 100 − 150 = −50, then −50 + 50 = 0.
            Assert.Contains("c2 70000 25000 ""100.0,0" & vbCrLf & "c2 70000 50000 ""-50.0,0" & vbCrLf & "c2 70000 75000 ""0.0,0" & vbCrLf, z)
            Assert.Contains("c2 20000 25000 ""0,0" & vbCrLf, z)
            ' No point circles of radius 750 are written in this mode.
            Assert.DoesNotContain(" 750" & vbCrLf, z)
        End Using
    End Sub

    <Fact>
    Public Sub Rows_after_row_0_may_leave_scale_and_point_empty()
        Dim full, sparse As String
        Using f = Shown(Survey())
            full = Create(f)
        End Using
        Using f = Shown(Survey(laterScale:=False))
            sparse = Create(f)
        End Using
        ' Leaving scale and point empty after row 0 changes nothing in ztemp.txt.
        Assert.Equal(full, sparse)
        ' The layer scale still comes out as 500, taken from row 0.
        Assert.Contains("LAYSCALE = 500" & vbCrLf, File.ReadAllText("/jww/jw_win.jwf"))
    End Sub
End Class
