' Form1 as the program starts it, and the chart window behind the USB key check.
Public Class Form1Tests

    ' Runs act while a timer closes each message box that it shows; returns their captions.
    Private Shared Function Messages(ByVal act As Action) As List(Of String)
        Dim seen As New List(Of String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               ' ToArray copies the open forms first, because closing a form while
                               ' looping would change Application.OpenForms under the loop.
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                   ' Form1 and Form23 are left open, so only the other windows are
                                   ' recorded by caption and closed.
                                   If Not TypeOf f Is Form1 And Not TypeOf f Is Form23 Then
                                       seen.Add(f.Text)
                                       f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            act()
        Finally
            ' Disposing in Finally stops the ticks even when act throws, so the timer cannot close
            ' windows in a later test.
            t.Dispose()
        End Try
        Return seen
    End Function

    <Fact> Public Sub UsbKey_IsNotFoundHere()
        Assert.False(Usb_ari())
    End Sub

    <Fact> Public Sub Start_WithoutTheKey_SaysSoAndCloses()
        Dim f As New Form1
        ' Show runs Form1's Load, and the test expects exactly one message, captioned 命式, and the
        ' form left hidden.
        Dim seen = Messages(Sub() f.Show())
        Assert.Equal({"命式"}, seen)
        Assert.False(f.Visible)
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(o) TypeOf o Is Form23)
    End Sub

    ' The chart window, its Load (the key check) not run: the button's own handler reads it.
    Private Shared Function Kantei(ByVal day$, ByVal month$, ByVal year$, ByVal seen$) As String
        Using f As New Form1
            f.TextBox1.Text = day
            f.TextBox2.Text = month
            f.TextBox3.Text = year
            f.TextBox4.Text = seen
            f.ComboBox1.SelectedIndex = 0
            f.NumericUpDown1.Value = 5
            f.NumericUpDown2.Value = 2
            ' Button1_Click is not public, so reflection calls it directly and Load, with its key
            ' check, never runs.
            GetType(Form1).GetMethod("Button1_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance). _
                Invoke(f, {f.Button1, EventArgs.Empty})
            ' The text is read before the Using block disposes the form.
            Return f.TextBox5.Text
        End Using
    End Function

    <Fact> Public Sub Chart_ShowsStarsVoidsListsAndTexts()
        Dim shown As String = Kantei("甲子", "戊辰", "庚申", "丙午")
        Assert.StartsWith("十大主星　頭 車騎星　右手 禄存星　胸 石門星　左手 玉堂星　腹 禄存星" & vbCrLf & _
                          "十二大従星　初年 天馳星　中年 天堂星　晩年 天恍星" & vbCrLf & "天中殺　戌亥（日）　子丑（年）" & vbCrLf & _
                          "【宿命】" & vbCrLf & "生日中殺", shown)
        For Each part In {"申 子 辰　三合会局", "【格局】" & vbCrLf & "水性地支一気格（干0・支3） Ｃ", "【大運・年運】", "【年運】", _
                          "●あなたの本質－甲木", "●左足の星－＜天恍星＞"}
            Assert.Contains(part, shown)
        Next
    End Sub

    <Fact> Public Sub Chart_WithAWrongKanshi_SaysSo()
        Assert.Equal("干支は「甲子」のように二文字で入れてください。", Kantei("甲丑", "戊辰", "庚申", "丙午"))
        ' An empty fourth field fails with the same two-character message as a wrongly paired
        ' kanshi.
        Assert.Equal("干支は「甲子」のように二文字で入れてください。", Kantei("甲子", "戊辰", "庚申", ""))
    End Sub

End Class
