Partial Module Module4

    ''' <summary>
    ''' Records one result: its code in PtmNo and its text in Ptm, after the last one.
    ''' </summary>
    Public Sub Plus(ByVal code As Integer, ByVal text As String)
        Yakusoku_Count = Yakusoku_Count + 1
        PtmNo(Yakusoku_Count) = code
        Ptm(Yakusoku_Count) = text
    End Sub

    ' The luck readings (■ decade, □ year) of Yakusokuj and Yakusokuj2 go into the same list.
    Public Sub Plus_d(ByVal code As Integer, ByVal text As String)
        Plus(code, text)
    End Sub

    ' Adds the stem and branch strengths that the CHEC calls found to the formation just recorded.
    Public Sub PlusSub(ByVal StemStrength As Integer, ByVal BranchStrength As Integer)
        Ptm(Yakusoku_Count) = Ptm(Yakusoku_Count) & "（干" & StemStrength & "・支" & BranchStrength & "）"
    End Sub

    ' An element number brought into 1 to 5: 6 gives 1, 0 gives 5 and -2 gives 3.
    Private Function Gog5(ByVal e As Integer) As Integer
        Return (e + 9) Mod 5 + 1
    End Function

    ' The day stem's element. With Seiri_type 1 the day stem's 干合 is read first: it forms when
    ' the month or the year stem is its partner and the month branch carries the element that the
    ' union turns into, and the day then counts as that element.
    Private Function DayGog(ByVal Seiri_type As Integer) As Integer
        If Seiri_type <> 1 Then Return GogKan(ko(1))
        KangoYakusoku_Seiritu = (ko(2) = KANGOAITE(ko(1)) Or ko(3) = KANGOAITE(ko(1))) And _
                                GogSi(kp(2)) = GogKan(KANGOGO(ko(1)))
        If KangoYakusoku_Seiritu Then Return GogKan(KANGOGO(ko(1)))
        Return GogKan(ko(1))
    End Function

    ' How many of the three stems are of element e1 or e2, the day stem and its partner taken as
    ' what a formed 干合 made them; 0 as soon as the month or the year stem is of neither.
    Private Function StemHits(ByVal e1 As Integer, ByVal e2 As Integer, ByVal Kango As Boolean) As Integer
        Dim i, g, n As Integer
        For i = 1 To 3
            g = GogKan(ko(i))
            If Kango And (i = 1 Or ko(i) = KANGOAITE(ko(1))) Then g = GogKan(KANGOGO(ko(i)))
            If g = e1 Or g = e2 Then
                n = n + 1
            ElseIf i > 1 Then
                Return 0
            End If
        Next
        Return n
    End Function

    ' How many branches are of element e, a branch whose pillar number stands in JUSH counting as
    ' e. A branch of element other is let pass, and so is one branch of element cliff; any other
    ' branch gives 0.
    Private Function BranchHits(ByVal e As Integer, ByVal other As Integer, ByVal cliff As Integer, ByVal JUSH As String) As Integer
        Dim i, g, n As Integer
        For i = 1 To 3
            g = GogSi(kp(i))
            If InStr(JUSH, CStr(i)) > 0 Then g = e
            If g = e Then
                n = n + 1
            ElseIf g = other Then
            ElseIf g = cliff Then
                cliff = -1
            Else
                Return 0
            End If
        Next
        Return n
    End Function

    ''' <summary>
    ''' The stems' test: StemStrength is the number of stems of the element that offset steps back
    ''' from the day's (offset 0 is the day's own), or 0 when the month or the year stem is of another.
    ''' With Seiri_type 1 the day's 干合 is read first and sets KangoYakusoku_Seiritu.
    ''' </summary>
    Public Sub CHEC1(ByRef StemStrength As Integer, ByVal offset As Integer, ByVal Seiri_type As Integer)
        Dim e As Integer = Gog5(DayGog(Seiri_type) - offset)
        StemStrength = StemHits(e, e, Seiri_type = 1 And KangoYakusoku_Seiritu)
    End Sub

    ''' <summary>
    ''' The branches' test for element code_he: BranchStrength is the number of branches that carry
    ''' it (a 支合 or 半会 that CCo1 put in JUSH1$ or JUSH2$ counts), 0 when a branch carries another
    ''' element than the one he steps back from the day's, except one branch of the one gake steps
    ''' back. The hidden stems in force of code_he add to a StemStrength already found.
    ''' </summary>
    Public Sub CHEC2(ByRef StemStrength As Integer, ByRef BranchStrength As Integer, ByVal hm As Integer, ByVal he As Integer, _
                     ByVal code_he As Integer, ByVal gake As Integer, ByVal JUSH1$, ByVal JUSH2$)
        Dim d As Integer = Gog5(code_he + hm)
        Dim other, cliff, i As Integer
        If he <> 0 Then other = Gog5(d - he)
        If gake <> 0 Then cliff = Gog5(d - gake)
        BranchStrength = BranchHits(code_he, other, cliff, JUSH1$ & JUSH2$)
        If StemStrength > 0 Then
            For i = 1 To 3
                If GogKan(Zoukan(kp(i), ZoukanIchi(i))) = code_he Then StemStrength = StemStrength + 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Two elements at once, the ones hm and he step back from the day's: StemStrength counts the
    ''' stems when the month and year stems carry the two, not one of them alone, and no third, else 0;
    ''' BranchStrength counts the branches of the first while the others carry the second.
    ''' </summary>
    Public Sub CHEC3(ByRef StemStrength As Integer, ByRef BranchStrength As Integer, ByVal hm As Integer, ByVal he As Integer, ByVal Seiri_type As Integer)
        Dim d As Integer = DayGog(Seiri_type)
        Dim Kango As Boolean = Seiri_type = 1 And KangoYakusoku_Seiritu
        Dim e1 As Integer = Gog5(d - hm)
        Dim e2 As Integer = Gog5(d - he)
        StemStrength = 0
        If StemHits(e1, e1, Kango) = 0 And StemHits(e2, e2, Kango) = 0 Then StemStrength = StemHits(e1, e2, Kango)
        BranchStrength = BranchHits(e1, e2, 0, "")
    End Sub

    ''' <summary>
    ''' The pillars whose branches a 支合 (JUSH1$) or a 半会 (JUSH2$) turns into element code_he.
    ''' </summary>
    Public Sub CCo1(ByVal code_he As Integer, ByRef JUSH1$, ByRef JUSH2$)
        '支合で変わる五行（子丑 水、亥寅 木、卯戌・辰酉 土、巳申 金、午未 火）と半会の局
        Dim Sigo() As Integer = {1, 5, 5, 1, 3, 3, 4, 2, 2, 4, 3, 3}
        Dim Kyoku() As Integer = {1, 5, 4, 2, 1, 5, 4, 2, 1, 5, 4, 2}
        Dim i, i2, r As Integer
        JUSH1$ = ""
        JUSH2$ = ""
        For i = 1 To 2
            For i2 = i + 1 To 3
                r = KK(kp(i), kp(i2))
                If mSIGO(r) And Sigo(kp(i)) = code_he Then JUSH1$ = JUSH1$ & i & i2
                If mSANGO(r) And Kyoku(kp(i)) = code_he Then JUSH2$ = JUSH2$ & i & i2
            Next
        Next
    End Sub

    ' Holds when the horizontal line (NK$: centre, east, west) carries the star groups e1 and e2
    ' and the vertical line (NQ$: centre, south, north) carries e3 and e4.
    Public Sub GBZ(ByVal code As Integer, ByVal name As String, ByVal e1 As Integer, ByVal e2 As Integer, _
                   ByVal e3 As Integer, ByVal e4 As Integer, ByVal NK$, ByVal NQ$)
        If InStr(NK$, CStr(e1)) > 0 And InStr(NK$, CStr(e2)) > 0 And _
           InStr(NQ$, CStr(e3)) > 0 And InStr(NQ$, CStr(e4)) > 0 Then Plus(code, name)
    End Sub

    ' Holds when the five stars carry the four star groups e1 to e4 and not the fifth, wherever
    ' they stand.
    Public Sub GBM(ByVal code As Integer, ByVal name As String, ByVal e1 As Integer, ByVal e2 As Integer, _
                   ByVal e3 As Integer, ByVal e4 As Integer, ByVal NK$, ByVal NQ$)
        Dim A$ = NK$ & NQ$
        If InStr(A$, CStr(e1)) > 0 And InStr(A$, CStr(e2)) > 0 And InStr(A$, CStr(e3)) > 0 And _
           InStr(A$, CStr(e4)) > 0 And InStr(A$, CStr(15 - e1 - e2 - e3 - e4)) = 0 Then Plus(code, name)
    End Sub

    ' Holds when the centre star is of group a and a star of group b stands around it; flag 0
    ' reads the pair the other way round, b in the centre and a around it.
    Public Sub KOKSM(ByVal code As Integer, ByVal name As String, ByVal flag As Integer, ByVal a As Integer, ByVal b As Integer)
        Dim i As Integer
        If flag = 0 Then
            i = a : a = b : b = i
        End If
        If GogKan(J(1)) <> a Then Exit Sub
        For i = 2 To 5
            If GogKan(J(i)) = b Then
                Plus(code, name)
                Exit Sub
            End If
        Next
    End Sub

    ' The month branch's element, or 0 when a 支合 or 半会 with the day or the year branch takes it
    ' into a union.
    Public Function mGETSI(ByVal BH0 As Integer, ByVal BS1 As Integer, ByVal BT2 As Integer) As Integer
        If mSIGO(KK(BH0, BS1)) Or mSANGO(KK(BH0, BS1)) Or mSIGO(KK(BS1, BT2)) Or mSANGO(KK(BS1, BT2)) Then Return 0
        Return GogSi(BS1)
    End Function

End Module
