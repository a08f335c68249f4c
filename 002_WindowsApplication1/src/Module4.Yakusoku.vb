' Scans one chart's values (ko, kp, kan, J, Kubou, the decade values from DKo and DKp, and the
' year from Nenkansi) and records every pattern it finds by calling Plus with a numeric code and a
' label. Pair tests between the three branch slots come first, then five-element counts of J. Then
' come formation blocks that drive CHEC1, CCo1, CHEC2 and CHEC3, and last a long run of
' independent fixed-condition tests. Module flags Kango_Ari, Sigou_Ari, Hankai_Ari and
' Yakusoku_Count are reset on entry, and Sigou_Ari and Hankai_Ari decide whether the formation
' blocks call CCo1. KangoYakusoku_Seiritu is read after CHEC1 or CHEC3 and cleared once the
' formation blocks end. A final pass splits the recorded entries by code: below 500 goes into the
' InsenYakusoku lists, 500 and above into the Kaku_Kyoku lists with a grade suffix, each list
' capped at ten.
Partial Module Module4

    Public Sub Yakusoku()

        ' Each formation block records its pattern only when both of these are above zero after
        ' its CHEC calls; several blocks reset or overwrite them between tests.
        Dim StemStrength As Integer
        Dim BranchStrength As Integer

        ' r and s are scratch values reused for unrelated results. wx becomes 1 only when a
        ' positive decade index is found, and later decade conditions include wx > 0.
        Dim i, r, s, i2, wx, DaiKo, DaiKp As Integer

        ' Each flag is 0 or -1, and -1 is True when used in an Or test. A _Dai flag is set from
        ' the K10 result against the decade stem, and a _Nen flag from the result against the year
        ' stem.
        Dim Hikou_Dai, Shokushou_Dai, Zai_Dai, Kan_Dai, In_Dai As Integer
        Dim Hikou_Nen, Shokushou_Nen, Zai_Nen, Kan_Nen, In_Nen As Integer

        ' Copies of J(1) to J(5), read in the Select on r1 and in the closing five-value tests.
        Dim r1, s1, t1, u1, v1 As Integer

        ' KK results for the branch pairs 1-2 (hm_r1), 2-3 (he_r1) and 1-3 (hm_s1). Many later
        ' tests check them against the set 4, 7, 16, 18 or pass them to mHAKAI.
        Dim hm_r1, he_r1, hm_s1 As Integer

        ' Reused throughout for unrelated values: the decade index, then a KK pair result, then an
        ' element number from 1 to 5, then a 0/1 flag in the 井蘭 tests.
        Dim Junkai_Yomi As Integer
        Dim Ha_Nenun As Integer

        Dim Step_hm As Integer
        Dim Step_he As Integer
        Dim Code_he As Integer
        Dim Step_gake As Integer
        Dim Seiri_type As Integer

        Dim Kyousei_Ari, Hikou_Ari As Integer
        Dim Shokushou_Ari, Zai_Ari, Kan_Ari, In_Ari As Integer

        Dim NenKo, NenKp As Integer
        Dim HMKO, HEKO, seigokang As Integer
        Dim HMKU, HEKU, seigosi As Integer
        Dim HMKO2 As Integer
        Dim HMKON, HMKUN As Integer

        Dim HM(), HE() As Integer
        ' HM2 and HE2 span indexes 0 to 12. They are cleared by ReDim before each use, so stale
        ' counts from an earlier test never leak into a later one.
        Dim HM2(12), HE2(12) As Integer
        ' Indexes 1 to 4 hold step offsets that depend on HMKO2. Indexes 5 to 8 hold fixed
        ' Step_gake values for the retry loop in the fallback branch.
        Dim LifeTbl(10) As Integer

        ' SE0 to SE3 are branch indexes for one group in the four-group scan. The group number i
        ' shifts each of them by 3i, wrapped mod 12.
        Dim SE0, SE1, SE2, SE3 As Integer
        Dim H42, H211, H212 As Integer
        Dim KOSU2, KOSU4, KOSU5, K1012 As Integer
        Dim KanCount As Integer
        Dim RE1 As Boolean
        Dim TaiunHit, NenunHit As Integer
        Dim KanHit, ZaiHit, SS1 As Integer

        Dim FI2$, FI3$, FI4$
        Dim ST1$, ST2$
        Dim JUSH1$, JUSH2$
        Dim NK$, NQ$

        Dim DCode As String
        Dim Moji As String
        Dim TE1%

        ' Labels indexed by a KK pair result from 0 to 24. They are used only to build the pair
        ' text for branch pairs that no earlier priority test matched.
        Dim AD(24) As String
        AD(0) = "－－"
        AD(1) = "支合"
        AD(2) = "刑"
        AD(3) = "半会"
        AD(4) = "冲"
        AD(5) = "害"
        AD(6) = "破"
        AD(7) = "刑冲"
        AD(8) = "刑害"
        AD(9) = "合破"
        AD(10) = "合刑"

        AD(11) = "刑破"
        AD(12) = "旺刑"
        AD(13) = "自刑"

        AD(14) = "生刑"
        AD(15) = "庫刑"
        AD(16) = "庫冲"
        AD(17) = "貴害"

        AD(18) = "貴冲"
        AD(19) = "貴合"
        AD(20) = "庫破"
        AD(21) = "律音"

        AD(22) = "納音"
        AD(23) = "大会"
        AD(24) = "天剋"

        ' The final loop reads entries 1 through Yakusoku_Count, so zeroing the count here limits
        ' that loop to this call's results.
        Yakusoku_Count = 0

        ' The pair loop only ever sets these to True, so they must be cleared first or a previous
        ' chart's unions would trigger CCo1.
        Kango_Ari = False
        Sigou_Ari = False
        Hankai_Ari = False

        ' Maps Sani_No 1 to 4 to a value compared with HMKO2 when the 一気格 block has no branch
        ' strength. Sani_No 0 reads TT4(0), which stays 0 and so can never match an element from 1
        ' to 5.
        Dim TT4(5) As Integer

        TT4(1) = 5
        TT4(2) = 1
        TT4(3) = 2
        TT4(4) = 4
        TT4(5) = 0

        ' Indexed by kp(2) from 0 to 11. The value is passed with ko(1) to K10, and a result of 7
        ' selects the 殺 label variant over the 官 variant in two formation blocks.
        Dim J6(11) As Integer


        J6(0) = 9
        J6(1) = 0
        J6(2) = 6
        J6(3) = 1
        J6(4) = 2
        J6(5) = 5
        J6(6) = 3
        J6(7) = 4
        J6(8) = 6

        J6(9) = 7
        J6(10) = 8
        J6(11) = 5


        r1 = J(1)
        s1 = J(2)
        t1 = J(3)
        u1 = J(4)
        v1 = J(5)

        ' Pairs are taken in the order 1-2, 2-3, 1-3, matching the names hm, he and the hm-s mix.
        hm_r1 = KK(kp(1), kp(2))
        he_r1 = KK(kp(2), kp(3))
        hm_s1 = KK(kp(1), kp(3))

        FI2$ = Str(hm_r1) & "-"
        FI3$ = Str(he_r1) & "-"
        FI4$ = Str(hm_s1) & "-"

        ' Mem_Start takes precedence when it is not -1, and 1 is added to it. Otherwise DNumbers
        ' is used if positive. With neither, Junkai_Yomi stays 0, so DKo(0) and DKp(0) are still
        ' read but wx stays 0.
        If Mem_Start <> -1 Then
            Junkai_Yomi = Mem_Start + 1
        ElseIf DNumbers > 0 Then
            Junkai_Yomi = DNumbers
        End If

        wx = 0
        If Junkai_Yomi > 0 Then wx = 1

        DaiKo = DKo(Junkai_Yomi)
        DaiKp = DKp(Junkai_Yomi)

        ' Results come in pairs, and each pair sets one flag: 1/2 Hikou, 3/4 Shokushou, 5/6 Zai,
        ' 7/8 Kan, 9/0 In. For example, r = 8 sets only Kan_Dai. A result outside 0 to 9 sets
        ' none.
        r = K10(ko(1), DaiKo)
        If r = 1 Or r = 2 Then Hikou_Dai = -1
        If r = 3 Or r = 4 Then Shokushou_Dai = -1
        If r = 5 Or r = 6 Then Zai_Dai = -1
        If r = 7 Or r = 8 Then Kan_Dai = -1
        If r = 9 Or r = 0 Then In_Dai = -1

        ' One year value gives both the stem and branch indexes. For example, Nenkansi 23 gives
        ' NenKo 3 and NenKp 11.
        NenKo = Nenkansi Mod 10
        NenKp = Nenkansi Mod 12
        r = K10(ko(1), NenKo)
        If r = 1 Or r = 2 Then Hikou_Nen = -1
        If r = 3 Or r = 4 Then Shokushou_Nen = -1
        If r = 5 Or r = 6 Then Zai_Nen = -1
        If r = 7 Or r = 8 Then Kan_Nen = -1
        If r = 9 Or r = 0 Then In_Nen = -1

        ' By(x) is 1 when any of J(1) to J(5) equals x, so repeated values count once. Each of the
        ' ten tests below needs three specific values present together, and several can fire for
        ' the same chart.
        Dim By(10) As Integer
        By(r1) = 1
        By(s1) = 1
        By(t1) = 1
        By(u1) = 1
        By(v1) = 1

        If By(0) = 1 And By(1) = 1 And By(4) = 1 Then Plus(201, "内次元　玉堂・貫索・調舒")
        If By(9) = 1 And By(2) = 1 And By(3) = 1 Then Plus(202, "内次元　龍高・石門・鳳閣")
        If By(2) = 1 And By(3) = 1 And By(6) = 1 Then Plus(203, "内次元　石門・鳳閣・司禄")
        If By(1) = 1 And By(4) = 1 And By(5) = 1 Then Plus(204, "内次元　貫索・調舒・禄存")
        If By(4) = 1 And By(5) = 1 And By(8) = 1 Then Plus(205, "内次元　調舒・禄存・牽牛")
        If By(3) = 1 And By(6) = 1 And By(7) = 1 Then Plus(206, "内次元　鳳閣・司禄・車騎")
        If By(6) = 1 And By(7) = 1 And By(0) = 1 Then Plus(207, "内次元　司禄・車騎・玉堂")
        If By(5) = 1 And By(8) = 1 And By(9) = 1 Then Plus(208, "内次元　禄存・牽牛・龍高")
        If By(8) = 1 And By(9) = 1 And By(2) = 1 Then Plus(209, "内次元　牽牛・龍高・石門")
        If By(7) = 1 And By(0) = 1 And By(1) = 1 Then Plus(210, "内次元　車騎・玉堂・貫索")


        ' The ElseIf chain records at most one group of void patterns, checked in priority order.
        ' The day-void (1) can join only the double-void case or the day-and-month case.
        If (kan(1) = 11 Or kan(1) = 12) And _
            (kp(2) = Kubou(0) Or kp(2) = Kubou(1)) And _
            (kp(3) = Kubou(0) Or kp(3) = Kubou(1)) Then

            Plus(4, "全中殺")

        ElseIf (kp(2) = Kubou(0) Or kp(2) = Kubou(1)) And _
               (kp(3) = Kubou(0) Or kp(3) = Kubou(1)) Then

            Plus(5, "宿命二中殺")
            If kp(1) = Kubou(2) Or kp(1) = Kubou(3) Then Plus(1, "生日中殺")

        ElseIf (kp(1) = Kubou(2) Or kp(1) = Kubou(3)) And _
            (kp(3) = Kubou(0) Or kp(3) = Kubou(1)) Then

            Plus(6, "互換中殺")

        ElseIf (kp(1) = Kubou(2) Or kp(1) = Kubou(3)) And _
            (kp(2) = Kubou(0) Or kp(2) = Kubou(1)) Then
            Plus(1, "生日中殺")
            Plus(2, "生月中殺")

        ElseIf kp(1) = Kubou(2) Or kp(1) = Kubou(3) Then

            Plus(1, "生日中殺")

        ElseIf kp(2) = Kubou(0) Or kp(2) = Kubou(1) Then

            Plus(2, "生月中殺")

        ElseIf kp(3) = Kubou(0) Or kp(3) = Kubou(1) Then

            Plus(3, "生年中殺")
        End If

        ' This chain is independent of the one above. Because 日座中殺 needs both the month and year
        ' branches outside Kubou(0) and Kubou(1), it can never fire together with 全中殺, which needs
        ' both inside.
        If (kan(1) = 11 Or kan(1) = 12) And _
            (kp(2) <> Kubou(0) And kp(2) <> Kubou(1)) And _
            (kp(3) <> Kubou(0) And kp(3) <> Kubou(1)) Then
            Plus(7, "日座中殺")

        ElseIf kan(1) = 41 Or kan(1) = 42 Then
            Plus(8, "日居中殺")

        End If


        Junkai_Yomi = 7
        ' Visits the three slot pairs (1,2), (1,3) and (2,3). Junkai_Yomi holds the KK result for
        ' the pair, and the Sigou_Ari and Hankai_Ari flags it sets later decide whether CCo1 runs.
        For i = 1 To 2
            For i2 = i + 1 To 3

                Junkai_Yomi = KK(kp(i), kp(i2))

                If Junkai_Yomi = 1 Or Junkai_Yomi = 9 Or Junkai_Yomi = 10 Or Junkai_Yomi = 19 Then
                    Sigou_Ari = True
                ElseIf Junkai_Yomi = 3 Then
                    Hankai_Ari = True
                End If

                ' Only the first matching test is recorded for a pair. A result of 3 with equal
                ' stems counts as 大半会 before anything else. Next is a kan gap of 6 either way mod
                ' 60 (kan(i) 58 and kan(i2) 4 match, since 64 mod 60 is 4). Then come equal kan
                ' and a gap of 30, and otherwise the plain pair label when the KK result is above
                ' 0.
                If Junkai_Yomi = 3 And ko(i) = ko(i2) Then
                    ' Mid picks the i-th and i2-th characters of the three-character position
                    ' label, so pair (1,3) is labelled with the first and third characters.
                    Plus(9, Mid("西中東", i, 1) & "-" & Mid("西中東", i2, 1) & " " & k10x(ko(i)) & k12x(kp(i)) & _
                                                                  "-" & k10x(ko(i2)) & k12x(kp(i2)) & " 大半会")
                ElseIf (kan(i) + 6) Mod 60 = kan(i2) Or (kan(i) + 54) Mod 60 = kan(i2) Then
                    Plus(10, Mid("西中東", i, 1) & "-" & Mid("西中東", i2, 1) & " " & k10x(ko(i)) & k12x(kp(i)) & _
                                                                   "-" & k10x(ko(i2)) & k12x(kp(i2)) & " 天剋地冲")
                ElseIf kan(i) = kan(i2) Then
                    Plus(11, Mid("西中東", i, 1) & "-" & Mid("西中東", i2, 1) & " " & k10x(ko(i)) & k12x(kp(i)) & _
                                                                   "-" & k10x(ko(i2)) & k12x(kp(i2)) & " 律音")
                ElseIf (kan(i) + 30) Mod 60 = kan(i2) Or (kan(i2) + 30) Mod 60 = kan(i) Then
                    Plus(12, Mid("西中東", i, 1) & "-" & Mid("西中東", i2, 1) & " " & k10x(ko(i)) & k12x(kp(i)) & _
                                                                   "-" & k10x(ko(i2)) & k12x(kp(i2)) & " 納音")
                ElseIf Junkai_Yomi > 0 Then
                    ' AD is indexed by the same KK result already held in Junkai_Yomi. A result of
                    ' 3 reaches this branch only when the two stems differ, because equal stems
                    ' were taken by 大半会.
                    ST2$ = Mid("西中東", i, 1) & "-" & Mid("西中東", i2, 1) & " " & k12x(kp(i)) & "-" & k12x(kp(i2)) & "　" & AD(KK(kp(i), kp(i2)))

                    ' The bracketed suffix depends only on kp(i), the first branch of the pair.
                    ' kp(i2) never affects it.
                    If Junkai_Yomi = 1 Or Junkai_Yomi = 9 Or Junkai_Yomi = 10 Or Junkai_Yomi = 19 Then
                        Select Case kp(i)
                            Case 1, 2
                                ST2$ = ST2$ & "[水性]"
                            Case 0, 3
                                ST2$ = ST2$ & "[木性]"
                            Case 4, 5, 10, 11
                                ST2$ = ST2$ & "[土性]"
                            Case 6, 9
                                ST2$ = ST2$ & "[金性]"
                            Case 7, 8
                                ST2$ = ST2$ & "[火性]"
                        End Select
                    End If

                    If Junkai_Yomi = 5 Or Junkai_Yomi = 8 Or Junkai_Yomi = 17 Then
                        Select Case kp(i)
                            Case 1, 8
                                ST2$ = ST2$ & "[北方]"
                            Case 2, 7
                                ST2$ = ST2$ & "[南方]"
                            Case 3, 6
                                ST2$ = ST2$ & "[東方]"
                            Case 4, 5
                                ST2$ = ST2$ & "[中央]"
                            Case 0, 9
                                ST2$ = ST2$ & "[西方]"
                            Case 10, 11
                                ST2$ = ST2$ & "[天軸]"
                        End Select
                    End If

                    If Junkai_Yomi = 3 Then
                        Select Case kp(i)
                            Case 1, 5, 9
                                ST2$ = ST2$ & "[水局]"
                            Case 2, 6, 10
                                ST2$ = ST2$ & "[金局]"
                            Case 3, 7, 11
                                ST2$ = ST2$ & "[火局]"
                            Case 0, 4, 8
                                ST2$ = ST2$ & "[木局]"
                        End Select
                    End If
                    ' The code is 120 plus the pair result. For example, a result of 4 records
                    ' code 124, so each pair kind gets its own code below 500.
                    Plus(120 + KK(kp(i), kp(i2)), ST2$)
                End If

                ' This runs for every pair, whatever the ElseIf chain above recorded. The label
                ' shows each stem followed by its KANGOGO value.
                If ko(i) = KANGOAITE(ko(i2)) Then
                    Kango_Ari = True
                    Plus(13, k10x(ko(i)) & k10x(ko(i2)) & " 干合 " & k10x(ko(i)) & "→" & k10x(KANGOGO(ko(i))) & " " & k10x(ko(i2)) & "→" & k10x(KANGOGO(ko(i2))))
                End If


            Next i2

            ' The outer loop stops at 2, so pillar 3 is checked after the loop. The day
            ' values 41 and 42 are left out here because 日居中殺 already covers them.
            If IjyoKan(kan(i)) = True And kan(i) <> 41 And kan(i) <> 42 Then _
            Plus(14, Mid("西中東", i, 1) & " " & k10x(ko(i)) & k12x(kp(i)) & "　異常干支")
        Next i

        ' Slot 3 gets the same test as slots 1 and 2 inside the loop, including the 41 and 42
        ' exclusion.
        If IjyoKan(kan(3)) = True And kan(3) <> 41 And kan(3) <> 42 Then _
        Plus(14, Mid("西中東", 3, 1) & " " & k10x(ko(3)) & k12x(kp(3)) & "　異常干支")

        ' Values outside 1 to 4 record nothing. The same holds for Sango_No below.
        Select Case Sani_No

            Case 1
                Plus(15, "亥 子 丑　北方三位")

            Case 2
                Plus(15, "寅 卯 辰　東方三位")

            Case 3
                Plus(15, "巳 午 未　南方三位")

            Case 4
                Plus(15, "申 酉 戌　西方三位")

        End Select

        Select Case Sango_No

            Case 2
                Plus(16, "申 子 辰　三合会局")

            Case 3
                Plus(16, "巳 酉 丑　三合会局")

            Case 4
                Plus(16, "寅 午 戌　三合会局")

            Case 1
                Plus(16, "亥 卯 未　三合会局")

        End Select

        ' The GogKan values of the three stems and the GogSi values of the three branches. They
        ' are read by the 連珠, 干支双連 and 四貴 tests.
        HMKO = GogKan(ko(1))
        HEKO = GogKan(ko(2))
        seigokang = GogKan(ko(3))

        HMKU = GogSi(kp(1))
        HEKU = GogSi(kp(2))
        seigosi = GogSi(kp(3))

        ' HMKO2 is a working copy of HMKO. The 一気格 blocks may replace it with the element of
        ' KANGOGO(ko(1)), and it is set back to HMKO before later tests.
        HMKO2 = GogKan(ko(1))

        Dim Buffer_sub(5) As Integer

        ' Counts J(1) to J(5) by GogKan element into bins 1 to 5.
        For i = 1 To 5
            Buffer_sub(GogKan(J(i))) = Buffer_sub(GogKan(J(i))) + 1
        Next


        ' Only five values are counted, so at most one bin can reach 3. The ElseIf order therefore
        ' never hides a second hit.
        If Buffer_sub(1) >= 3 Then
            Plus(301, "東方定位星過多")
        ElseIf Buffer_sub(2) >= 3 Then
            Plus(302, "南方定位星過多")
        ElseIf Buffer_sub(3) >= 3 Then
            Plus(303, "中央定位星過多")
        ElseIf Buffer_sub(4) >= 3 Then
            Plus(304, "西方定位星過多")

        ElseIf Buffer_sub(5) >= 3 Then
            Plus(305, "北方定位星過多")

        End If


        ' Each comparison is separate, so a chart can record code 311 up to four times with
        ' different labels.
        If J(1) = J(2) Then Plus(311, "東方比和")

        If J(1) = J(3) Then Plus(311, "西方比和")

        If J(1) = J(4) Then Plus(311, "南方比和")

        If J(1) = J(5) Then Plus(311, "北方比和")

        ' A 1 and a 4 in two bins account for all five values. For example, Buffer_sub(1) = 1 and
        ' Buffer_sub(4) = 4 gives 東西.
        If (Buffer_sub(1) = 1 And Buffer_sub(4) = 4) Or (Buffer_sub(4) = 1 And Buffer_sub(2) = 4) Then
            Plus(321, "東西定位置星の一点全剋")
        ElseIf (Buffer_sub(2) = 1 And Buffer_sub(5) = 4) Or (Buffer_sub(5) = 1 And Buffer_sub(3) = 4) Then
            Plus(322, "南北定位置星の一点全剋")
        ElseIf Buffer_sub(3) = 1 And Buffer_sub(1) = 4 Then
            Plus(323, "中央定位置星の一点全剋")
        End If


        ' HM counts how many of the three slots hold each branch. For example, branches 1, 1, 5
        ' give HM(1) = 2 and HM(5) = 1. The later scans rely on these counts and not on presence
        ' alone.
        ReDim HM(12)
        ReDim HE(12)
        HM(kp(1)) = HM(kp(1)) + 1
        HM(kp(2)) = HM(kp(2)) + 1
        HM(kp(3)) = HM(kp(3)) + 1

        ' Any of J(6) to J(8) above 9 marks Kyousei_Ari. That flag is part of every 【破格】 test in
        ' the formation blocks.
        i2 = 6
        Do While i2 <= 8
            If J(i2) > 9 Then Kyousei_Ari = -1
            i2 = i2 + 1
        Loop

        ' Same pairing as the _Dai and _Nen flags, applied to each of J(1) to J(5).
        i2 = 1
        Do While i2 <= 5
            r = J(i2)
            If r = 1 Or r = 2 Then Hikou_Ari = -1
            If r = 3 Or r = 4 Then Shokushou_Ari = -1
            If r = 5 Or r = 6 Then Zai_Ari = -1
            If r = 7 Or r = 8 Then Kan_Ari = -1
            If r = 9 Or r = 0 Then In_Ari = -1
            i2 = i2 + 1
        Loop


        ' Starts the first formation block. In each of the first three blocks, HMKO2 - Step_hm
        ' equals Code_he. For example, HMKO2 = 4 gives Step_hm 3 and Code_he 1 (4 + 2 = 6, wrapped
        ' to 1).
        StemStrength = 0
        BranchStrength = 0
        If HMKO2 < 4 Then
            Step_hm = -2
        Else
            Step_hm = 3
        End If

        Step_he = 0
        Step_gake = 0

        ' Wrapping by 5 keeps Code_he within 1 to 5, provided HMKO2 is itself 1 to 5.
        Code_he = HMKO2 + 2
        If Code_he > 5 Then Code_he = Code_he - 5


        Seiri_type = 0
        ' Each formation block follows the same order: set the Step_* and Code_he inputs, call CHEC1,
        ' call CCo1 only when a branch union or half union exists, then call CHEC2. The result
        ' test reads StemStrength and BranchStrength as those calls leave them.
        CHEC1(StemStrength, Step_hm, Seiri_type)
        ' Both text outputs are cleared once here. Later blocks pass them to CCo1 and CHEC2
        ' without clearing them again.
        JUSH1$ = "" : JUSH2$ = ""

        If Sigou_Ari = True Or Hankai_Ari = True Then CCo1(Code_he, JUSH1$, JUSH2$)
        CHEC2(StemStrength, BranchStrength, Step_hm, Step_he, Code_he, Step_gake, JUSH1$, JUSH2$)

        If StemStrength > 0 And BranchStrength > 0 Then
            ' The break tiers are ordered natal stars first (【破格】), then the decade cycle (■,
            ' the _Dai flags), then the year cycle (□, the _Nen flags). Only the first tier
            ' that matches is recorded.
            If Kyousei_Ari Or Hikou_Ari Or In_Ari Then
                Plus(501, "従財格【破格】")
            ElseIf Hikou_Dai Or In_Dai Then
                Plus(502, "従財格 ■破格")
            ElseIf Hikou_Nen Or In_Nen Then
                Plus(503, "従財格 □破格")
            Else
                Plus(504, "従財格")
            End If
            PlusSub(StemStrength, BranchStrength)
        End If

        ' Second block: Step_hm is -3 or 2, matching Code_he = HMKO2 + 3 wrapped. For example,
        ' HMKO2 = 2 gives Step_hm -3 and Code_he 5.
        If HMKO2 < 3 Then
            Step_hm = -3
        Else
            Step_hm = 2
        End If

        Code_he = HMKO2 + 3
        If Code_he > 5 Then Code_he = Code_he - 5

        Seiri_type = 0
        CHEC1(StemStrength, Step_hm, Seiri_type)
        If Sigou_Ari = True Or Hankai_Ari = True Then CCo1(Code_he, JUSH1$, JUSH2$)
        CHEC2(StemStrength, BranchStrength, Step_hm, Step_he, Code_he, Step_gake, JUSH1$, JUSH2$)

        If StemStrength > 0 And BranchStrength > 0 Then
            ' K10 of the day stem against the J6 value for the month branch picks the 殺 labels
            ' when it returns 7, and the 官 labels otherwise.
            If K10(ko(1), J6(kp(2))) = 7 Then
                If Kyousei_Ari Or Hikou_Ari Or Shokushou_Ari Then
                    Plus(505, "従殺格【破格】")
                ElseIf Hikou_Dai Or Shokushou_Dai Then
                    Plus(506, "従殺格 ■破格")
                ElseIf Hikou_Nen Or Shokushou_Nen Then
                    Plus(507, "従殺格 □破格")
                Else
                    Plus(508, "従殺格")
                End If
            Else
                If Kyousei_Ari Or Hikou_Ari Or Shokushou_Ari Then
                    Plus(509, "従官格【破格】")
                ElseIf Hikou_Dai Or Shokushou_Dai Then
                    Plus(510, "従官格 ■破格")
                ElseIf Hikou_Nen Or Shokushou_Nen Then
                    Plus(511, "従官格 □破格")
                Else
                    Plus(512, "従官格")
                End If
            End If
            PlusSub(StemStrength, BranchStrength)
        End If

        ' Third block: Step_hm is -1 or 4, matching Code_he = HMKO2 + 1 wrapped. For example,
        ' HMKO2 = 5 gives Step_hm 4 and Code_he 1.
        If HMKO2 < 5 Then
            Step_hm = -1
        Else
            Step_hm = 4
        End If

        Code_he = HMKO2 + 1
        If Code_he > 5 Then Code_he = Code_he - 5

        Seiri_type = 0
        CHEC1(StemStrength, Step_hm, Seiri_type)
        If Sigou_Ari = True Or Hankai_Ari = True Then CCo1(Code_he, JUSH1$, JUSH2$)
        CHEC2(StemStrength, BranchStrength, Step_hm, Step_he, Code_he, Step_gake, JUSH1$, JUSH2$)

        If StemStrength > 0 And BranchStrength > 0 Then
            If Kyousei_Ari Or Hikou_Ari Or Kan_Ari Or In_Ari Then
                Plus(513, "従生格【破格】")
            ElseIf Hikou_Dai Or Kan_Dai Or In_Dai Then
                Plus(514, "従生格 ■破格")
            ElseIf Hikou_Nen Or Kan_Nen Or In_Nen Then
                Plus(515, "従生格 □破格")
            Else
                Plus(516, "従生格")
            End If
            PlusSub(StemStrength, BranchStrength)
        End If


        ' Fourth block uses CHEC3. Step_hm follows the first block's rule, and Step_he is -1 or 4
        ' so that HMKO2 - Step_he is HMKO2 + 1 wrapped.
        If HMKO2 > 3 Then
            Step_hm = 3
        Else
            Step_hm = -2
        End If

        If HMKO2 > 4 Then

            Step_he = 4
        Else
            Step_he = -1
        End If


        Seiri_type = 0
        CHEC3(StemStrength, BranchStrength, Step_hm, Step_he, Seiri_type)

        Code_he = HMKO2 + 2
        If Code_he > 5 Then Code_he = Code_he - 5

        If Sigou_Ari = True Or Hankai_Ari = True Then CCo1(Code_he, JUSH1$, JUSH2$)

        ' Step_he is zeroed for this CHEC2 call. The retry below restores it from HMKO2 before its
        ' own CHEC2.
        Step_he = 0
        CHEC2(StemStrength, BranchStrength, Step_hm, Step_he, Code_he, Step_gake, JUSH1$, JUSH2$)

        ' This is a second attempt with Step_gake = -1, and it runs only if the first
        ' pass left either result at zero.
        If StemStrength = 0 Or BranchStrength = 0 Then
            Step_gake = -1
            Seiri_type = 0
            CHEC1(StemStrength, Step_hm, Seiri_type)
            If HMKO2 > 4 Then
                Step_he = 4
            Else
                Step_he = -1
            End If
            If Sigou_Ari = True Or Hankai_Ari = True Then CCo1(Code_he, JUSH1$, JUSH2$)

            CHEC2(StemStrength, BranchStrength, Step_hm, Step_he, Code_he, Step_gake, JUSH1$, JUSH2$)

        End If

        If StemStrength > 0 And BranchStrength > 0 Then
            If Kyousei_Ari Or Hikou_Ari Or In_Ari Then
                Plus(517, "従生財格【破格】")
            ElseIf Hikou_Dai Or In_Dai Then
                Plus(518, "従生財格 ■破格")
            ElseIf Hikou_Nen Or In_Nen Then
                Plus(519, "従生財格 □破格")
            Else
                Plus(520, "従生財格")
            End If
            PlusSub(StemStrength, BranchStrength)
        End If

        ' Fifth block: Step_hm follows the second block's rule, and Step_he is -4 or 1 so that
        ' HMKO2 - Step_he is HMKO2 + 4 wrapped. For example, HMKO2 = 1 gives 5.
        If HMKO2 < 3 Then
            Step_hm = -3
        Else
            Step_hm = 2
        End If

        If HMKO2 < 2 Then
            Step_he = -4
        Else
            Step_he = 1
        End If

        Seiri_type = 0
        CHEC3(StemStrength, BranchStrength, Step_hm, Step_he, Seiri_type)

        Code_he = HMKO2 + 3
        If Code_he > 5 Then Code_he = Code_he - 5
        ' Step_gake still holds -1 if the fourth block's retry ran, so it is reset here before
        ' this block's first attempt.
        Step_gake = 0
        If Sigou_Ari = True Or Hankai_Ari = True Then CCo1(Code_he, JUSH1$, JUSH2$)

        Step_he = 0
        ' CHEC2 runs here only if CHEC1 succeeded. The retry below covers the other case.
        If StemStrength > 0 Then CHEC2(StemStrength, BranchStrength, Step_hm, Step_he, Code_he, Step_gake, JUSH1$, JUSH2$)

        ' The retry uses Step_gake 1, where the fourth block's retry used -1, and restores Step_he
        ' before CHEC1 and CHEC2.
        If StemStrength = 0 Or BranchStrength = 0 Then
            If HMKO2 < 2 Then
                Step_he = -4
            Else
                Step_he = 1
            End If

            Step_gake = 1
            Seiri_type = 0
            CHEC1(StemStrength, Step_hm, Seiri_type)
            If Sigou_Ari = True Or Hankai_Ari = True Then CCo1(Code_he, JUSH1$, JUSH2$)

            CHEC2(StemStrength, BranchStrength, Step_hm, Step_he, Code_he, Step_gake, JUSH1$, JUSH2$)


        End If
        If StemStrength > 0 And BranchStrength > 0 Then
            If K10(ko(1), J6(kp(2))) = 7 Then
                If Kyousei_Ari Or Hikou_Ari Or Shokushou_Ari Or Zai_Ari Then
                    Plus(525, "殺印相生格【破格】")
                ElseIf Hikou_Dai Or Shokushou_Dai Or Zai_Dai Then
                    Plus(526, "殺印相生格 ■破格")
                ElseIf Hikou_Nen Or Shokushou_Nen Or Zai_Nen Then
                    Plus(527, "殺印相生格 □破格")
                Else
                    Plus(528, "殺印相生格")
                End If
            Else
                If Kyousei_Ari Or Hikou_Ari Or Shokushou_Ari Or Zai_Ari Then
                    Plus(521, "官印相生格【破格】")
                ElseIf Hikou_Dai Or Shokushou_Dai Or Zai_Dai Then
                    Plus(522, "官印相生格 ■破格")
                ElseIf Hikou_Nen Or Shokushou_Nen Or Zai_Nen Then
                    Plus(523, "官印相生格 □破格")
                Else
                    Plus(524, "官印相生格")
                End If
            End If
            PlusSub(StemStrength, BranchStrength)
        End If


        ' Same-element test: Step_hm 0 and Code_he equal to HMKO2, with Seiri_type 1 in place of
        ' 0.
        Step_hm = 0
        Step_he = 0
        Code_he = HMKO2
        Step_gake = 0
        Seiri_type = 1
        CHEC1(StemStrength, Step_hm, Seiri_type)
        ' When CHEC1 reports 干合 formation, the element of KANGOGO(ko(1)) replaces HMKO2 for the
        ' branch check and the label.
        If KangoYakusoku_Seiritu = True Then
            HMKO2 = GogKan(KANGOGO(ko(1)))
            Code_he = HMKO2
        End If
        If Sigou_Ari = True Or Hankai_Ari = True Then CCo1(Code_he, JUSH1$, JUSH2$)
        CHEC2(StemStrength, BranchStrength, Step_hm, Step_he, Code_he, Step_gake, JUSH1$, JUSH2$)

        ' If no branch strength was found but Sani_No's TT4 entry equals the element, strength 4
        ' is given. For example, Sani_No 2 with HMKO2 = 1 passes.
        If BranchStrength = 0 And TT4(Sani_No) = HMKO2 Then BranchStrength = 4
        If StemStrength > 0 And BranchStrength > 0 Then
            ' The code is 528 plus the element, so element 3 records 531. HMKON and HMKUN keep the
            ' element and strength, and a non-zero HMKON later stops the 天干一気格 and 地支一気格 records.
            Plus(HMKO2 + 528, Gogyo(HMKO2) & "性一気格")
            PlusSub(StemStrength, BranchStrength)
            HMKON = HMKO2
            HMKUN = BranchStrength

        Else


            ' The fallback goes back to the original day element and builds LifeTbl(1) to
            ' LifeTbl(4) so that HMKO2 - LifeTbl(i) is HMKO2 + 1, + 2, + 4 and + 3 wrapped. For
            ' example, HMKO2 = 1 gives -1, -2, -4, -3.
            HMKO2 = HMKO

            LifeTbl(1) = -1
            If HMKO2 = 5 Then LifeTbl(1) = 4
            LifeTbl(2) = -2
            If HMKO2 > 3 Then LifeTbl(2) = 3
            LifeTbl(3) = 1
            If HMKO2 = 1 Then LifeTbl(3) = -4
            LifeTbl(4) = 2
            If HMKO2 < 3 Then LifeTbl(4) = -3
            LifeTbl(5) = 1
            LifeTbl(6) = 2
            LifeTbl(7) = -1
            LifeTbl(8) = -2

            ' Each pass tries one offset, first through CHEC3 and then, if that fails, through
            ' CHEC1 and CHEC2 with Step_gake from LifeTbl(i + 4). Step_hm stays 0 from the
            ' same-element block.
            For i = 1 To 4
                Step_he = LifeTbl(i)

                Seiri_type = 1
                CHEC3(StemStrength, BranchStrength, Step_hm, Step_he, Seiri_type)

                If KangoYakusoku_Seiritu = True Then
                    HMKO2 = GogKan(KANGOGO(ko(1)))
                    Code_he = HMKO2
                    CCo1(Code_he, JUSH1$, JUSH2$)

                End If

                ' Rebuilt because HMKO2 may have just changed to the 干合 element, and LifeTbl must
                ' match the current HMKO2.
                LifeTbl(1) = -1
                If HMKO2 = 5 Then LifeTbl(1) = 4
                LifeTbl(2) = -2
                If HMKO2 > 3 Then LifeTbl(2) = 3
                LifeTbl(3) = 1
                If HMKO2 = 1 Then LifeTbl(3) = -4
                LifeTbl(4) = 2
                If HMKO2 < 3 Then LifeTbl(4) = -3

                Step_he = 0
                Step_gake = 0

                CHEC2(StemStrength, BranchStrength, Step_hm, Step_he, Code_he, Step_gake, JUSH1$, JUSH2$)

                ' With no branch strength, strength 3 is given when the element and Sango_No form
                ' one of four fixed pairings. For example, HMKO2 = 2 with Sango_No 4 passes.
                If BranchStrength = 0 Then
                    If HMKO2 = 1 And Sango_No = 1 Then
                        BranchStrength = 3
                    ElseIf HMKO2 = 2 And Sango_No = 4 Then
                        BranchStrength = 3
                    ElseIf HMKO2 = 4 And Sango_No = 3 Then
                        BranchStrength = 3
                    ElseIf HMKO2 = 5 And Sango_No = 2 Then
                        BranchStrength = 3
                    End If
                End If


                ' Goes back to the original element and rebuilds LifeTbl so that a failing pass
                ' leaves the table right for the CHEC1 retry and the next pass.
                If KangoYakusoku_Seiritu = True Then HMKO2 = HMKO

                LifeTbl(1) = -1
                If HMKO2 = 5 Then LifeTbl(1) = 4
                LifeTbl(2) = -2
                If HMKO2 > 3 Then LifeTbl(2) = 3
                LifeTbl(3) = 1
                If HMKO2 = 1 Then LifeTbl(3) = -4
                LifeTbl(4) = 2
                If HMKO2 < 3 Then LifeTbl(4) = -3

                If StemStrength > 0 And BranchStrength > 0 Then
                    If KangoYakusoku_Seiritu = True Then
                        HMKO2 = GogKan(KANGOGO(ko(1)))
                    End If
                    Exit For
                End If


                Seiri_type = 1
                CHEC1(StemStrength, Step_hm, Seiri_type)

                If KangoYakusoku_Seiritu = True Then
                    HMKO2 = GogKan(KANGOGO(ko(1)))
                    Code_he = HMKO2

                    LifeTbl(1) = -1
                    If HMKO2 = 5 Then LifeTbl(1) = 4
                    LifeTbl(2) = -2
                    If HMKO2 > 3 Then LifeTbl(2) = 3
                    LifeTbl(3) = 1
                    If HMKO2 = 1 Then LifeTbl(3) = -4
                    LifeTbl(4) = 2
                    If HMKO2 < 3 Then LifeTbl(4) = -3

                End If

                ' LifeTbl(i) is read after the possible 干合 rebuild, so it is taken for whichever
                ' element CHEC1 left in force.
                Step_he = LifeTbl(i)
                Step_gake = LifeTbl(i + 4)
                CHEC2(StemStrength, BranchStrength, Step_hm, Step_he, Code_he, Step_gake, JUSH1$, JUSH2$)

                If StemStrength > 0 And BranchStrength > 0 Then Exit For

            Next i

        End If
        ' Resets the element and both strengths so the 天干一気格 test depends only on this CHEC1 call.
        HMKO2 = HMKO
        Step_hm = 0
        StemStrength = 0
        BranchStrength = 0

        Seiri_type = 1
        CHEC1(StemStrength, Step_hm, Seiri_type)

        ' Recorded only when no 一気格 entry set HMKON. The code is 533 plus the element, and the
        ' branch argument to PlusSub is fixed at 1.
        If StemStrength > 0 And HMKON = 0 Then
            If KangoYakusoku_Seiritu = True Then HMKO2 = GogKan(KANGOGO(ko(1)))
            Plus(HMKO2 + 533, Gogyo(HMKO2) & "性天干一気格")
            PlusSub(StemStrength, 1)

        End If

        ' Cleared after its last read in this routine, so this chart's 干合 result does not stay set
        ' afterwards.
        KangoYakusoku_Seiritu = False

        ' Rows 1, 2, 4 and 5 each hold three branch indexes, and row 3 is left at zero. The scan
        ' that reads this table skips i = 3.
        Dim HE1(5, 2) As Integer
        HE1(1, 0) = 0
        HE1(1, 1) = 3
        HE1(1, 2) = 4

        HE1(2, 0) = 8
        HE1(2, 1) = 7
        HE1(2, 2) = 6

        HE1(4, 0) = 6
        HE1(4, 1) = 9
        HE1(4, 2) = 10

        HE1(5, 0) = 2
        HE1(5, 1) = 1
        HE1(5, 2) = 0

        Junkai_Yomi = 0
        BranchStrength = 0
        StemStrength = 0

        ' Tries four branch groups. Group i uses 3i, 3i + 4 and 3i + 8 as its triple and 3i + 3 as
        ' an extra, all mod 12. For example, i = 1 gives 3, 7, 11 and 6. A match needs two of the
        ' triple filling all three slots, or two of the triple plus the extra, each once.
        For i = 0 To 3
            SE0 = 0 + i * 3
            SE1 = 4 + i * 3
            SE2 = 8 + i * 3
            SE3 = 3 + i * 3
            SE1 = SE1 Mod 12
            SE2 = SE2 Mod 12
            SE3 = SE3 Mod 12

            If (HM(SE0) > 0 And HM(SE1) > 0 And HM(SE0) + HM(SE1) = 3) Or _
               (HM(SE0) = 1 And HM(SE1) = 1 And HM(SE3) = 1) Then
                Junkai_Yomi = i + 1
                BranchStrength = 3
                ' The first matching group stops the scan, so lower-numbered groups take
                ' precedence.
                Exit For
            ElseIf (HM(SE0) > 0 And HM(SE2) > 0 And HM(SE0) + HM(SE2) = 3) Or _
               (HM(SE0) = 1 And HM(SE2) = 1 And HM(SE3) = 1) Then
                Junkai_Yomi = i + 1
                BranchStrength = 3
                Exit For
            ElseIf (HM(SE1) > 0 And HM(SE2) > 0 And HM(SE1) + HM(SE2) = 3) Or _
               (HM(SE1) = 1 And HM(SE2) = 1 And HM(SE3) = 1) Then
                Junkai_Yomi = i + 1
                BranchStrength = 3
                Exit For
            End If
        Next

        ' Maps i + 1 onto element numbers while skipping 3: the results are 1, 2, 4, 5. Element 3
        ' is set only by the earth checks below.
        If Junkai_Yomi > 2 Then Junkai_Yomi = Junkai_Yomi + 1

        ' Sango_No overrides the scan with strength 3. Sani_No then overrides that with strength 4
        ' because it is applied last. For example, Sango_No 2 and Sani_No 3 end as element 2 with
        ' strength 4.
        Select Case Sango_No
            Case 2
                Junkai_Yomi = 5
                BranchStrength = 3
            Case 3
                Junkai_Yomi = 4
                BranchStrength = 3
            Case 4
                Junkai_Yomi = 2
                BranchStrength = 3
            Case 1
                Junkai_Yomi = 1
                BranchStrength = 3
        End Select

        Select Case Sani_No
            Case 1
                Junkai_Yomi = 5
                BranchStrength = 4
            Case 2
                Junkai_Yomi = 1
                BranchStrength = 4
            Case 3
                Junkai_Yomi = 2
                BranchStrength = 4
            Case 4
                Junkai_Yomi = 4
                BranchStrength = 4
        End Select

        ' Only runs when nothing has been found yet. There is no Exit For, so when several
        ' elements match, the highest i wins.
        If Junkai_Yomi = 0 Then
            For i = 1 To 5
                If i <> 3 Then
                    ' Two slots on the row's second and third branches give strength 1. Failing
                    ' that, the first and second branches filling all slots, or all three branches
                    ' once, give strength 2.
                    If HM(HE1(i, 1)) + HM(HE1(i, 2)) = 3 Then
                        BranchStrength = 1
                        Junkai_Yomi = i

                    ElseIf (HM(HE1(i, 1)) > 0 And HM(HE1(i, 0)) + HM(HE1(i, 1)) = 3) Or _
                        (HM(HE1(i, 0)) = 1 And HM(HE1(i, 1)) = 1 And HM(HE1(i, 2)) = 1) Then
                        BranchStrength = 2
                        Junkai_Yomi = i
                    End If
                End If
            Next
        End If


        ' The earth checks run whatever was found above and override it. A sum of 3 means every
        ' slot holds one of branches 2, 5, 8 or 11.
        If HM(2) + HM(5) + HM(8) + HM(11) = 3 Then
            Junkai_Yomi = 3
            BranchStrength = 1
        ElseIf (HM(4) > 0 And HM(11) > 0 And _
           (HM(1) + HM(3) + HM(6) + HM(7) + HM(9) + HM(10) + HM(0) = 0)) Then
            Junkai_Yomi = 3
            BranchStrength = 2
        ElseIf (HM(5) > 0 And HM(10) > 0 And _
           (HM(1) + HM(3) + HM(4) + HM(6) + HM(7) + HM(9) + HM(0) = 0)) Then
            Junkai_Yomi = 3
            BranchStrength = 2
        End If

        ' Runs after the earth checks and overrides them, so these two sets of three branches
        ' always end as element 2 with strength 2.
        If (HM(3) = 1 And HM(7) = 1 And HM(8) = 1) Or _
            (HM(7) = 1 And HM(8) = 1 And HM(11) = 1) Then
            Junkai_Yomi = 2
            BranchStrength = 2
        End If

        ' Last override in the chain, so it wins over every earlier branch result.
        If (HM(1) = 1 And HM(2) = 1 And HM(5) = 1) Then
            BranchStrength = 2
            Junkai_Yomi = 5
        ElseIf (HM(1) = 1 And HM(2) = 1 And HM(9) = 1) Then
            BranchStrength = 2
            Junkai_Yomi = 5
        End If


        ' When the day stem's element matches the branch element, the combined pattern is recorded
        ' instead of the plain one. Otherwise the code is 539 plus the element, so element 4
        ' records 543.
        If HMKO = Junkai_Yomi And HMKON = 0 Then
            Plus(539, "干支時旺格")
            PlusSub(StemStrength, BranchStrength)
            HMKON = Junkai_Yomi
            HMKUN = BranchStrength


        ElseIf Junkai_Yomi > 0 And HMKON = 0 Then
            Plus(Junkai_Yomi + 539, Gogyo(Junkai_Yomi) & "性地支一気格")
            PlusSub(StemStrength, BranchStrength)

            HMKON = Junkai_Yomi
            HMKUN = BranchStrength
        End If


        ' HM2 holds fresh slot counts for the 井蘭 and 子午 tests, and no later code changes them
        ' until the final presence pass.
        ReDim HM2(12)

        HM2(kp(1)) = HM2(kp(1)) + 1
        HM2(kp(2)) = HM2(kp(2)) + 1
        HM2(kp(3)) = HM2(kp(3)) + 1

        Ha_Nenun = 0

        ' HMKON is 5 only when one of the 一気 blocks recorded element 5. HMKUN then holds that
        ' block's strength, which rules out some sub-patterns.
        If HMKON = 5 Then
            If ko(1) = 5 And _
              (kp(1) = 1 Or kp(1) = 5 Or kp(1) = 9) And _
               HMKUN <> 2 And HMKUN <> 4 Then
                ' Any natal pair result of 4, 7, 16 or 18 turns the pattern into its 【破格】 form.
                If hm_r1 = 4 Or hm_r1 = 7 Or hm_r1 = 16 Or hm_r1 = 18 Or _
                   he_r1 = 4 Or he_r1 = 7 Or he_r1 = 16 Or he_r1 = 18 Or _
                   hm_s1 = 4 Or hm_s1 = 7 Or hm_s1 = 16 Or hm_s1 = 18 Then
                    Plus(545, "土局潤下格【破格】")
                Else
                    Plus(546, "土局潤下格")
                End If
                PlusSub(0, HMKUN)


            ElseIf ko(1) = 7 And _
                   (kp(1) = 1 Or kp(1) = 5 Or kp(1) = 9) And _
                   HMKUN <> 2 Then

                ' Ha_Nenun becomes 2 when any slot branch with the year branch gives 4, 7, 16 or
                ' 18. The decade loop below marks the same condition with Junkai_Yomi = 1.
                For i = 1 To 3
                    s = KK(kp(i), NenKp)
                    If s = 4 Or s = 7 Or s = 16 Or s = 18 Then
                        Ha_Nenun = 2
                        Exit For
                    End If
                Next

                If wx > 0 Then

                    For i = 1 To 3
                        r = KK(kp(i), DaiKp)
                        If r = 4 Or r = 7 Or r = 16 Or r = 18 Then
                            Junkai_Yomi = 1
                            Exit For
                        End If
                    Next

                End If

                If Junkai_Yomi = 1 Then
                    Plus(547, "井蘭斜格 ■井蘭叉格")

                ElseIf Ha_Nenun = 2 Then
                    Plus(548, "井蘭斜格 □井蘭叉格")

                Else
                    ' With no decade or year hit, Junkai_Yomi is reused as a flag. Any stem 3 or 4
                    ' or branch 6 or 7 in a slot drops the 【上格】 label.
                    Junkai_Yomi = 0
                    For i2 = 1 To 3
                        If ko(i2) = 3 Or ko(i2) = 4 Then Junkai_Yomi = 1
                        If kp(i2) = 6 Or kp(i2) = 7 Then Junkai_Yomi = 1
                    Next

                    If Junkai_Yomi = 0 Then
                        Plus(549, "井蘭斜格【上格】")
                    Else
                        Plus(550, "井蘭斜格")
                    End If
                End If
                PlusSub(StemStrength, BranchStrength)
            End If
        End If

        ' This 井蘭叉格 check runs separately from the HMKON test above. Each day-branch case lists
        ' its own qualifying pairs of slot counts, and the day branch itself is one of the counted
        ' slots.
        If ko(1) = 7 Then

            StemStrength = 1
            BranchStrength = 0

            If kp(1) = 9 Then
                If (HM2(1) = 1 And HM2(3) = 1) Or _
                   (HM2(1) = 1 And HM2(7) = 1) Or _
                   (HM2(5) = 1 And HM2(3) = 1) Or _
                   (HM2(5) = 1 And HM2(11) = 1) Then
                    Plus(551, "井蘭叉格")

                End If

            ElseIf kp(1) = 1 Then
                If (HM2(9) = 1 And HM2(7) = 1) Or _
                    (HM2(9) = 1 And HM2(3) = 1) Or _
                    (HM2(5) = 1 And HM2(7) = 1) Or _
                    (HM2(5) = 1 And HM2(11) = 1) Or _
                    (HM2(1) = 2 And HM2(7) = 1) Or _
                    (HM2(0) = 1 And HM2(7) = 1) Then
                    Plus(551, "井蘭叉格")
                End If

            ElseIf kp(1) = 5 Then
                If (HM2(1) = 1 And HM2(11) = 1) Or _
                    (HM2(1) = 1 And HM2(7) = 1) Or _
                    (HM2(9) = 1 And HM2(11) = 1) Or _
                    (HM2(9) = 1 And HM2(3) = 1) Then
                    Plus(551, "井蘭叉格")
                End If

            End If

        End If

        StemStrength = 1
        BranchStrength = 1

        HMKO2 = HMKO

        By(s1) = 1
        By(t1) = 1
        By(u1) = 1
        By(v1) = 1


        ' H42 is 1 unless kan(1) is 11 or 12 or the month or year branch equals Kubou(0) or
        ' Kubou(1). Most cases below treat H42 = 0 as a veto.
        H42 = 1
        If (kan(1) = 11 Or kan(1) = 12) Or _
          Kubou(0) = kp(2) Or Kubou(0) = kp(3) Or _
          Kubou(1) = kp(2) Or Kubou(1) = kp(3) Then H42 = 0


        H211 = -1

        ' H211 defaults to -1, so the 雑気 test below passes. 0 disables that block.
        If mGETSI(kp(1), kp(2), kp(3)) = 0 Or Kubou(0) = kp(2) Or Kubou(1) = kp(2) Then
            H211 = 0
        End If

        ' Only the case for J(1) runs. The KOSU, H212 and K1012 flags are set within each case, so
        ' they do not carry from one case to another.
        Select Case r1

            ' Any 3, 6 or 0 among J(2) to J(5) cancels the 倒食 and 食禄神 tests.
            Case 3
                KOSU2 = 1

                For i2 = 2 To 5
                    If J(i2) = 3 Or J(i2) = 6 Or J(i2) = 0 Then KOSU2 = 0
                Next

                ' When a 9 appears among J(2) to J(5), 倒食格 needs neither hm_r1 nor he_r1 in 4, 7,
                ' 16, 18. Without a 9, it needs one of them in that set. If neither applies, 食禄神格
                ' needs both in 0, 5, 6.
                If KOSU2 = 1 Then
                    If J(2) = 9 Or J(3) = 9 Or J(4) = 9 Or J(5) = 9 Then
                        If hm_r1 = 4 Or hm_r1 = 7 Or hm_r1 = 16 Or hm_r1 = 18 Or _
                           he_r1 = 4 Or he_r1 = 7 Or he_r1 = 16 Or he_r1 = 18 Then
                        Else
                            Plus(553, "倒食格")
                        End If
                    ElseIf hm_r1 = 4 Or hm_r1 = 7 Or hm_r1 = 16 Or hm_r1 = 18 Or _
                        he_r1 = 4 Or he_r1 = 7 Or he_r1 = 16 Or he_r1 = 18 Then
                        Plus(553, "倒食格")
                    ElseIf (hm_r1 = 0 Or hm_r1 = 5 Or hm_r1 = 6) And _
                        (he_r1 = 0 Or he_r1 = 5 Or he_r1 = 6) Then
                        Plus(554, "食禄神格")
                    End If
                End If


                ' Does not depend on KOSU2. The 食禄同宮 tests run for every chart with J(1) = 3.
                If K12(ko(5), kp(2)) = 11 Then
                    If K12(ko(5), DaiKp) = 6 And wx > 0 Then
                        Plus(555, "食禄同宮 ■食禄入墓格")
                    ElseIf K12(ko(5), NenKp) = 6 Then
                        Plus(556, "食禄同宮 □食禄入墓格")
                    Else
                        Plus(557, "食禄同宮格")
                    End If
                End If

                If Kubou(0) = kp(2) Or Kubou(1) = kp(2) Then
                    Plus(558, "食禄中殺格")
                End If

            Case 4

                ' KOSU4 marks a 5 or 6 and KOSU5 marks a 9 or 0 among J(2) to J(5). The 【上格】 label
                ' needs both, and both labels need the month branch outside Kubou(0) and Kubou(1).
                KOSU2 = 1
                KOSU4 = 0
                KOSU5 = 0
                For i2 = 2 To 5
                    If J(i2) = 5 Or J(i2) = 6 Then KOSU4 = 1
                    If J(i2) = 9 Or J(i2) = 0 Then KOSU5 = 1
                Next

                If (hm_r1 = 0 Or hm_r1 = 6) And _
                    (he_r1 = 0 Or he_r1 = 6) Then

                    If Kubou(0) <> kp(2) And _
                        Kubou(1) <> kp(2) And _
                        KOSU4 = 1 And _
                        KOSU5 = 1 Then
                        Plus(559, "傷官格【上格】")
                    ElseIf Kubou(0) <> kp(2) And _
                           Kubou(1) <> kp(2) Then
                        Plus(560, "傷官格")

                    End If
                End If

            Case 5

                ' A 5 or 6 among J(2) to J(5) clears H42 and so vetoes KOSU2. A 1 or 2 sets KOSU4,
                ' which the decade test can offset through KOSU5.
                KOSU2 = 1
                KOSU4 = 0
                KOSU5 = 0
                For i2 = 2 To 5
                    If J(i2) = 5 Or J(i2) = 6 Then
                        H42 = 0
                    ElseIf J(i2) = 1 Or J(i2) = 2 Then
                        KOSU4 = 1
                    End If
                Next


                If H42 = 0 Then KOSU2 = 0

                If mHAKAI(hm_r1) Or mHAKAI(he_r1) Or mGETSI(kp(1), kp(2), kp(3)) = 0 Then KOSU2 = 0

                If KOSU4 = 1 And wx > 0 Then
                    If K10(ko(1), DaiKo) = 7 Or K10(ko(1), DaiKo) = 8 Then KOSU5 = 1

                End If


                ' With no 1 or 2 present, the plain label is recorded. With one present, the ■大運
                ' label needs a decade K10 of 7 or 8 and a known decade (wx > 0).
                If KOSU2 = 1 And KOSU4 = 0 Then
                    Plus(571, "偏気財星格")

                ElseIf KOSU2 = 1 And KOSU5 = 1 Then
                    Plus(572, "偏気財星格 ■大運")
                End If

            ' Same rules as the case for 5, with different codes and labels.
            Case 6

                KOSU2 = 1
                KOSU4 = 0
                KOSU5 = 0
                For i2 = 2 To 5
                    If J(i2) = 5 Or J(i2) = 6 Then
                        H42 = 0
                    ElseIf J(i2) = 1 Or J(i2) = 2 Then
                        KOSU4 = 1
                    End If
                Next

                If H42 = 0 Then KOSU2 = 0

                If mHAKAI(hm_r1) Or mHAKAI(he_r1) Or mGETSI(kp(1), kp(2), kp(3)) = 0 Then KOSU2 = 0

                If KOSU4 = 1 And wx > 0 Then
                    If K10(ko(1), DaiKo) = 7 Or K10(ko(1), DaiKo) = 8 Then KOSU5 = 1

                End If


                If KOSU2 = 1 And KOSU4 = 0 Then
                    Plus(569, "正気財星格")

                ElseIf KOSU2 = 1 And KOSU5 = 1 Then
                    Plus(570, "正気財星格 ■大運")
                End If


            ' Each 7 among J(2) to J(5) adds 1 and each 3 or 4 subtracts 1, so the test passes
            ' only when they balance. For example, one 7 and one 3 give 0. KanCount is local and
            ' starts at 0 on each call.
            Case 7
                KOSU2 = 1
                For i2 = 2 To 5
                    If J(i2) = 7 Then KanCount = KanCount + 1
                    If J(i2) = 3 Or J(i2) = 4 Then KanCount = KanCount - 1
                Next

                If KanCount <> 0 Then KOSU2 = 0
                If H42 = 0 Then KOSU2 = 0

                If KOSU2 = 1 Then
                    Plus(561, "偏気官星格")
                End If


            Case 8
                ' KOSU2 is the strict test: no 8 or 1 to 4 among J(2) to J(5), H42 kept, no
                ' mHAKAI, mGETSI non-zero. H212 is looser and only rules out 3 or 4, a void month
                ' and the listed pair results.
                KOSU2 = 1
                H212 = 1

                For i2 = 2 To 5
                    If J(i2) = 8 Then KOSU2 = 0
                Next

                For i2 = 2 To 5
                    If J(i2) = 1 Or J(i2) = 2 Or J(i2) = 3 Or J(i2) = 4 Then KOSU2 = 0
                Next

                For i2 = 2 To 5
                    If J(i2) = 3 Or J(i2) = 4 Then H212 = 0
                Next

                If H42 = 0 Then KOSU2 = 0

                If mHAKAI(hm_r1) Or mHAKAI(he_r1) Or mGETSI(kp(1), kp(2), kp(3)) = 0 Then KOSU2 = 0

                If Kubou(0) = kp(2) Or Kubou(1) = kp(2) Then H212 = 0
                If hm_r1 = 2 Or hm_r1 = 4 Or hm_r1 = 5 Or hm_r1 = 7 Or hm_r1 = 8 Or hm_r1 > 9 Then H212 = 0
                If he_r1 = 2 Or he_r1 = 4 Or he_r1 = 5 Or he_r1 = 7 Or he_r1 = 8 Or he_r1 > 9 Then H212 = 0

                ' Priority runs 歳徳, 正気官星, 天福貴人, then 官星禄座. The last needs only K12(ko(5), kp(2)) =
                ' 11.
                If KOSU2 = 1 And K12(ko(5), kp(2)) = 11 Then
                    Plus(562, "歳徳格")
                ElseIf KOSU2 = 1 Then
                    Plus(563, "正気官星格")
                ElseIf H212 = 1 And K12(ko(5), kp(2)) = 11 Then
                    Plus(564, "天福貴人格")
                ElseIf K12(ko(5), kp(2)) = 11 Then
                    Plus(565, "官星禄座格")
                End If


            Case 9
                ' Here H212 works the other way from the case for 8: it starts at 0 and becomes 1
                ' when mHAKAI is true for either pair, and 1 blocks the pattern. K1012 is cleared
                ' by any 3 or 4.
                KOSU2 = 1
                H212 = 0
                K1012 = 1


                For i2 = 2 To 5
                    If J(i2) = 5 Or J(i2) = 6 Then KOSU2 = 0
                    If J(i2) = 3 Or J(i2) = 4 Then K1012 = 0
                Next


                If J(4) = 9 Or J(4) = 0 Or J(5) = 9 Or J(5) = 0 Then KOSU2 = 0
                If H42 = 0 Then KOSU2 = 0
                If mGETSI(kp(1), kp(2), kp(3)) = 0 Then KOSU2 = 0

                If mHAKAI(hm_r1) Or mHAKAI(he_r1) Then H212 = 1
                If KOSU2 = 1 And H212 = 0 And K1012 = 1 Then
                    Plus(566, "偏気印綬格")
                End If

            Case 0, 10

                KOSU2 = 1
                For i2 = 2 To 5
                    If J(i2) = 5 Or J(i2) = 6 Or J(i2) = 3 Or J(i2) = 4 Then KOSU2 = 0
                Next
                If J(4) = 9 Or J(4) = 0 Or J(5) = 9 Or J(5) = 0 Then KOSU2 = 0
                ' Also vetoed when ko(1) or ko(3) is the KANGOAITE partner of ko(2).
                If ko(1) = KANGOAITE(ko(2)) Or ko(3) = KANGOAITE(ko(2)) Then _
                KOSU2 = 0

                If H42 = 0 Then KOSU2 = 0

                If mHAKAI(hm_r1) Or mHAKAI(he_r1) Or mGETSI(kp(1), kp(2), kp(3)) = 0 Then KOSU2 = 0

                If KOSU2 = 1 Then
                    Plus(568, "正気印綬格")
                End If

        End Select

        ' RE1 stays True unless a decade 時墓格 is recorded, and the year version below runs only
        ' while RE1 is True.
        RE1 = True

        If wx > 0 Then

            ' Each ElseIf group needs its branch (8, 2, 5 or 11) in a slot and none of that
            ' group's listed branches in any slot. Only the first group that qualifies is checked
            ' against the decade branch, even if its decade test then fails.
            If (kp(1) = 8 Or kp(2) = 8 Or kp(3) = 8) And _
                kp(2) <> 0 And _
               kp(2) <> 4 And _
               kp(3) <> 0 And _
               kp(3) <> 4 And _
               kp(1) <> 0 And _
               kp(1) <> 4 And _
               kp(1) <> 7 And _
               kp(2) <> 7 And _
               kp(3) <> 7 Then
                If DaiKp = 2 Or DaiKp = 11 Then
                    Plus(573, "時墓格 ■大運")
                    RE1 = False
                End If

            ElseIf (kp(1) = 2 Or kp(2) = 2 Or kp(3) = 2) And _
                   kp(2) <> 6 And _
               kp(2) <> 10 And _
               kp(3) <> 6 And _
               kp(3) <> 10 And _
               kp(1) <> 6 And _
               kp(1) <> 10 And _
               kp(1) <> 1 And _
               kp(2) <> 1 And _
               kp(3) <> 1 Then
                If DaiKp = 8 Or DaiKp = 11 Then

                    Plus(573, "時墓格 ■大運")
                    RE1 = False
                End If


            ElseIf (kp(1) = 5 Or kp(2) = 5 Or kp(3) = 5) And _
                   kp(2) <> 1 And _
               kp(2) <> 9 And _
               kp(3) <> 1 And _
               kp(3) <> 9 And _
               kp(1) <> 1 And _
               kp(1) <> 9 And _
               kp(1) <> 10 And _
               kp(2) <> 10 And _
               kp(3) <> 10 Then
                If DaiKp = 5 Or DaiKp = 11 Then
                    Plus(573, "時墓格 ■大運")
                    RE1 = False

                End If

            ElseIf (kp(1) = 11 Or kp(2) = 11 Or kp(3) = 11) And _
                   kp(2) <> 3 And _
               kp(2) <> 7 And _
               kp(3) <> 3 And _
               kp(3) <> 7 And _
               kp(1) <> 3 And _
               kp(1) <> 7 And _
               kp(1) <> 10 And _
               kp(2) <> 4 And _
               kp(3) <> 4 Then
                If DaiKp = 5 Or DaiKp = 8 Then
                    Plus(573, "時墓格 ■大運")
                    RE1 = False
                End If
            End If

        End If


        If RE1 = True Then
            If (kp(1) = 8 Or kp(2) = 8 Or kp(3) = 8) And _
                kp(2) <> 0 And _
               kp(2) <> 4 And _
               kp(3) <> 0 And _
               kp(3) <> 4 And _
               kp(1) <> 0 And _
               kp(1) <> 4 And _
               kp(1) <> 7 And _
               kp(2) <> 7 And _
               kp(3) <> 7 Then
                If NenKp = 2 Or NenKp = 11 Then
                    Plus(574, "時墓格 □年運")

                End If
            ElseIf (kp(1) = 2 Or kp(2) = 2 Or kp(3) = 2) And _
                   kp(2) <> 6 And _
               kp(2) <> 10 And _
               kp(3) <> 6 And _
               kp(3) <> 10 And _
               kp(1) <> 6 And _
               kp(1) <> 10 And _
               kp(1) <> 1 And _
               kp(2) <> 1 And _
               kp(3) <> 1 Then
                If NenKp = 8 Or NenKp = 11 Then
                    Plus(574, "時墓格 □年運")
                End If

            ElseIf (kp(1) = 5 Or kp(2) = 5 Or kp(3) = 5) And _
                   kp(2) <> 1 And _
               kp(2) <> 9 And _
               kp(3) <> 1 And _
               kp(3) <> 9 And _
               kp(1) <> 1 And _
               kp(1) <> 9 And _
               kp(1) <> 10 And _
               kp(2) <> 10 And _
               kp(3) <> 10 Then
                If NenKp = 5 Or NenKp = 11 Then
                    Plus(574, "時墓格 □年運")
                End If
            ElseIf (kp(1) = 11 Or kp(2) = 11 Or kp(3) = 11) And _
                   kp(2) <> 3 And _
               kp(2) <> 7 And _
               kp(3) <> 3 And _
               kp(3) <> 7 And _
               kp(1) <> 3 And _
               kp(1) <> 7 And _
               kp(1) <> 10 And _
               kp(2) <> 4 And _
               kp(3) <> 4 Then
                If NenKp = 5 Or NenKp = 8 Then
                    Plus(574, "時墓格 □年運")

                End If
            End If
        End If


        ' Needs day stem 1 or 6 together with kan(3) equal to 2, 6 or 10.
        If (ko(1) = 1 Or ko(1) = 6) And _
            (kan(3) = 10 Or kan(3) = 6 Or kan(3) = 2) Then
            Plus(575, "金神格")
        End If


        ' HM and HE now record presence as 1, not counts. HM adds the decade branch when wx > 0,
        ' and HE adds the year branch, so a four-branch set can be completed from outside the
        ' chart.
        ReDim HM(12)
        ReDim HE(12)


        HM(kp(1)) = 1
        HM(kp(2)) = 1
        HM(kp(3)) = 1

        HE(kp(1)) = 1
        HE(kp(2)) = 1
        HE(kp(3)) = 1

        If wx > 0 Then HM(DaiKp) = 1
        HE(NenKp) = 1

        ' Only even day stems qualify, so ko(1) / 2 is a whole number. For example, ko(1) = 6
        ' records code 581 in the plain case and reads Gogyo(3) for the label.
        If ko(1) Mod 2 = 0 Then
            If Sango_No = 3 Then
                If DaiKp = 3 And ko(1) = 8 Then
                    Plus(576, "福徳秀気格―陰" & Gogyo(CInt(ko(1) / 2)) & "格 ■天乙貴人")
                ElseIf NenKp = 3 And ko(1) = 8 Then
                    Plus(577, "福徳秀気格―陰" & Gogyo(CInt(ko(1) / 2)) & "格 □天乙貴人")
                ElseIf ko(1) = 0 And kp(2) = 6 Then
                    Plus(578, "福徳秀気格―陰" & Gogyo(CInt(ko(1) / 2)) & "格【臨風位】")
                Else
                    Plus(CInt(578 + ko(1) / 2), "福徳秀気格―陰" & Gogyo(CInt(ko(1) / 2)) & "格")
                End If
            ElseIf HM(2) = 1 And HM(6) = 1 And HM(10) = 1 Then
                Plus(CInt(583 + ko(1) / 2), "福徳秀気格―陰" & Gogyo(CInt(ko(1) / 2)) & "格 ■大運")
            ElseIf HE(2) = 1 And HE(6) = 1 And HE(10) = 1 Then
                Plus(CInt(588 + ko(1) / 2), "福徳秀気格―陰" & Gogyo(CInt(ko(1) / 2)) & "格 □年運")
            End If

        End If



        ' Counts are rebuilt from the slots alone for the 六甲 tests.
        ReDim HM(12)
        HM(kp(1)) = HM(kp(1)) + 1
        HM(kp(2)) = HM(kp(2)) + 1
        HM(kp(3)) = HM(kp(3)) + 1

        If ko(1) = 1 Then
            If HM(0) = 3 Then
                Plus(594, "六甲印徳格")
            Else
                ' HM(0) = 2 can then come from two slots, or from one slot plus the decade branch.
                ' The year label also needs NenKp = 0.
                HM(DaiKp) = HM(DaiKp) + 1

                If HM(0) = 2 And NenKp = 0 Then
                    Plus(594, "六甲印徳格 □年運")

                End If
            End If
        End If

        If ko(1) = 1 And kp(2) = 0 Then
            ' HM may already hold the decade increment from the 六甲印徳 test when ko(1) is 1 and the
            ' slots do not all hold branch 0. The year branch is added on top.
            HM(NenKp) = HM(NenKp) + 1
            If HM(2) = 1 And HM(6) = 1 And HM(10) = 1 Then
                Plus(595, "六甲趨乾格 □年運")
            End If
        End If

        If kan(1) = 1 And (kan(2) = 1 Or kan(3) = 1) Then Plus(596, "子遥巳禄格")


        ' Runs only when none of 5, 6, 8 or 0 is among J(1) to J(5). It also needs both an mHA and
        ' an mGAI result among the natal pairs.
        If By(5) = 0 And By(6) = 0 And By(8) = 0 And By(0) = 0 Then
            If (mHA(hm_r1) Or mHA(he_r1) Or mHA(hm_s1)) And _
                   (mGAI(hm_r1) Or mGAI(he_r1) Or mGAI(hm_s1)) Then
                ' The decade or year branch must give both an mSIGO and an mSANGO result with the
                ' slot branches, and the two may come from different slots.
                If wx > 0 And _
                    (mSIGO(KK(kp(1), DaiKp)) Or mSIGO(KK(kp(2), DaiKp)) Or mSIGO(KK(kp(3), DaiKp))) And _
                    (mSANGO(KK(kp(1), DaiKp)) Or mSANGO(KK(kp(2), DaiKp)) Or mSANGO(KK(kp(3), DaiKp))) Then
                    Plus(597, "破官格 ■大運")
                ElseIf (mSIGO(KK(kp(1), NenKp)) Or mSIGO(KK(kp(2), NenKp)) Or mSIGO(KK(kp(3), NenKp))) And _
                   (mSANGO(KK(kp(1), NenKp)) Or mSANGO(KK(kp(2), NenKp)) Or mSANGO(KK(kp(3), NenKp))) Then
                    Plus(598, "破官格 □年運")
                End If
            End If
        End If

        ' Needs no 11 among J(6) to J(8). A 1 in both J(6) and J(7) is the main form, provided
        ' hm_r1 is not one of the union results 1, 3, 9, 10 or 19. A 1 in J(8) with J(6) or J(7)
        ' gives the [下] form.
        If J(6) <> 11 And J(7) <> 11 And J(8) <> 11 Then
            If J(6) = 1 And J(7) = 1 Then
                If hm_r1 <> 1 And hm_r1 <> 3 And hm_r1 <> 9 And hm_r1 <> 10 And hm_r1 <> 19 Then
                    If K12(ko(1), DaiKp) = 11 And wx > 0 Then
                        Plus(599, "冲禄格 ■破格")
                    ElseIf K12(ko(1), NenKp) = 11 Then
                        Plus(600, "冲禄格 □破格")
                    Else
                        Plus(601, "冲禄格")
                    End If
                End If

            ElseIf (J(6) = 1 And J(8) = 1) Or (J(7) = 1 And J(8) = 1) Then

                If K12(ko(1), DaiKp) = 11 And wx > 0 Then
                    Plus(602, "冲禄格[下] ■破格")
                ElseIf K12(ko(1), NenKp) = 11 Then
                    Plus(603, "冲禄格[下] □破格")
                Else
                    Plus(604, "冲禄格[下]")
                End If

            End If

        End If

        ' And binds tighter than Or, so this reads (J(5) = 0 and the K12 of ko(3) above 6) or
        ' (J(4) = 0 and the K12 of ko(2) above 6). That whole test must hold together with
        ' K12(ko(1), kp(1)) = 9.
        If (J(5) = 0 And K12(ko(3), kp(1)) > 6 Or u1 = 0 And K12(ko(2), kp(1)) > 6) And _
           K12(ko(1), kp(1)) = 9 Then

            If wx > 0 And (KANGOAITE(ko(1)) = DaiKo Or mTUU(KK(kp(1), DaiKp))) Then
                Plus(605, "生処集生格 ■破格")
            ElseIf KANGOAITE(ko(1)) = NenKo Or mTUU(KK(kp(1), NenKp)) Then
                Plus(606, "生処集生格 □破格")
            Else
                Plus(607, "生処集生格")
            End If
        End If

        ' Needs kan(1) of 51, 52, 57 or 58, no void month or year branch, and no mHAKAI result
        ' among the natal pairs.
        KOSU2 = 1

        If kan(1) <> 51 And kan(1) <> 52 And _
           kan(1) <> 57 And kan(1) <> 58 Then
            KOSU2 = 0

        End If

        If kp(2) = Kubou(0) Or kp(2) = Kubou(1) Or kp(3) = Kubou(0) Or kp(3) = Kubou(1) Then KOSU2 = 0

        If mHAKAI(hm_r1) Or mHAKAI(he_r1) Or mHAKAI(hm_s1) Then KOSU2 = 0

        If KOSU2 = 1 Then

            ' Priority runs decade and year ■□専禄運 (a K10 of 5 or 6, no void, no mHAKAI against any
            ' slot), then decade and year 破格, then the plain label.
            If wx > 0 And _
                  (K10(ko(1), DaiKo) = 5 Or K10(ko(1), DaiKo) = 6) And _
                  DaiKp <> Kubou(0) And _
                  DaiKp <> Kubou(1) And _
                  mHAKAI(KK(kp(1), DaiKp)) = 0 And _
                  mHAKAI(KK(kp(2), DaiKp)) = 0 And _
                  mHAKAI(KK(kp(3), DaiKp)) = 0 Then

                Plus(608, "八専禄旺格 ■専禄運格")

            ElseIf (K10(ko(1), NenKo) = 5 Or K10(ko(1), NenKo) = 6) And _
                   NenKp <> Kubou(0) And _
                   NenKp <> Kubou(1) And _
                   mHAKAI(KK(kp(1), NenKp)) = 0 And _
                   mHAKAI(KK(kp(2), NenKp)) = 0 And _
                   mHAKAI(KK(kp(3), NenKp)) = 0 Then
                Plus(609, "八専禄旺格 □専禄運格")
            ElseIf wx > 0 And _
                    (KANGOAITE(ko(1)) = DaiKo And mGAI(KK(kp(1), DaiKp)) Or _
                     mTUU(KK(kp(1), DaiKp)) Or _
                     GogKan(ko(1)) = GogKan(DaiKo)) Then
                Plus(610, "八専禄旺格 ■破格")
            ElseIf KANGOAITE(ko(1)) = NenKo And mGAI(KK(kp(1), NenKp)) Or _
                    mTUU(KK(kp(1), NenKp)) Or _
                    GogKan(ko(1)) = GogKan(NenKo) Then
                Plus(611, "八専禄旺格 □破格")
            Else
                Plus(612, "八専禄旺格")
            End If
        End If

        If kan(2) = 57 Then
            ' r is -1 when the month branch is void or hm_r1 or he_r1 gives mHAKAI. That yields
            ' the 【破格】 label only after the decade and year tests fail.
            r = 0
            If kp(2) = Kubou(0) Or kp(2) = Kubou(1) Or _
               mHAKAI(hm_r1) Or mHAKAI(he_r1) Then r = -1

            TaiunHit = 0
            If DaiKp = 3 Or DaiKp = 6 Or DaiKp = 0 Then TaiunHit = -1

            NenunHit = 0
            If NenKp = 3 Or NenKp = 6 Or NenKp = 0 Then NenunHit = -1


            If ko(1) = 5 Then
                ' wx is 1 and the Or gives -1 or 0, so the bitwise And gives 1 or 0. This works as
                ' a condition because -1 has every bit set.
                If wx And (TaiunHit Or _
                  DaiKp = 4 Or _
                  DaiKo = 1 Or _
                  DaiKo = 2 Or _
                  DaiKo = 3) Then
                    Plus(614, "専食合禄格 ■破格")

                ElseIf NenunHit Or _
                    NenKp = 4 Or _
                    NenKo = 1 Or _
                    NenKo = 2 Or _
                    NenKo = 3 Then
                    Plus(615, "専食合禄格 □破格")
                ElseIf r <> 0 Then
                    Plus(619, "専食合禄格【破格】")
                Else
                    Plus(613, "専食合禄格")
                End If

            ElseIf ko(1) = 0 Then
                If wx And (TaiunHit Or _
                      DaiKo = 3 Or _
                      DaiKo = 4 Or _
                   DaiKo = 5 Or _
                   DaiKo = 6) Then

                    Plus(617, "専印合禄格 ■破格")
                ElseIf NenunHit Or _
                     NenKo = 3 Or _
                     NenKo = 4 Or _
                     NenKo = 5 Or _
                     NenKo = 6 Then
                    Plus(618, "専印合禄格 □破格")
                ElseIf r <> 0 Then
                    Plus(620, "専印合禄格【破格】")
                Else
                    Plus(616, "専印合禄格")
                End If

            End If
        End If


        ' r and s hold the KK result of the day branch with the year and decade branches, for the
        ' decade and year forms of 干合支刑格.
        r = KK(kp(1), NenKp)
        s = KK(kp(1), DaiKp)


        ' A pair result of 2, or from 7 to 20 except 9, counts. Priority runs month stem partner,
        ' slot-3 stem partner, decade stem partner (wx > 0), then year stem partner.
        If ko(2) = KANGOAITE(ko(1)) And _
       (hm_r1 = 2 Or _
        (hm_r1 > 6 And _
         hm_r1 < 21 And _
         hm_r1 <> 9)) Then
            Plus(621, "干合支刑格")
        ElseIf ko(3) = KANGOAITE(ko(1)) And _
       (hm_s1 = 2 Or _
        (hm_s1 > 6 And _
         hm_s1 < 21 And _
       hm_s1 <> 9)) Then
            Plus(621, "干合支刑格")

        ElseIf DaiKo = KANGOAITE(ko(1)) And wx > 0 And _
           (s = 2 Or _
            (s > 6 And _
             s < 21 And _
             s <> 9)) Then
            Plus(622, "干合支刑格 ■大運")

        ElseIf NenKo = KANGOAITE(ko(1)) And _
               (r = 2 Or _
                (r > 6 And _
                 r < 21 And _
                r <> 9)) Then
            Plus(623, "干合支刑格 □年運")
        End If


        ' Uses the HM2 slot counts. Both branches 1 and 7 present and filling all three slots
        ' gives the natal form, for example counts 2 and 1.
        If HM2(1) > 0 And HM2(7) > 0 And _
           HM2(1) + HM2(7) = 3 Then
            Plus(624, "子午双包格")
        ElseIf HM2(1) = 1 And HM2(7) = 1 And _
               (DaiKp = 1 Or DaiKp = 7) Or _
               (HM2(1) > 1 And DaiKp = 7) Or _
               (HM2(7) > 1 And DaiKp = 1) Then
            Plus(625, "子午双包格 ■大運")
        ElseIf HM2(1) = 1 And HM2(7) = 1 And _
               (NenKp = 1 Or NenKp = 7) Or _
               (HM2(1) > 1 And NenKp = 7) Or _
               (HM2(7) > 1 And NenKp = 1) Then
            Plus(626, "子午双包格 □年運")
        End If

        ' Str puts a space before each number, so " 1-" cannot match inside " 11-". The InStr
        ' tests of 虎午奔巳格 depend on that space.
        ST1$ = Str(kp(1)) & "-" & Str(kp(2)) & "-" & Str(kp(3)) & "-"

        ' s marks a union between two slots whose stems share an element while the remaining pair
        ' shows neither mTUU nor mGAI. s is then reused for the year KK result.
        s = 0


        If mSIGO(hm_r1) And _
            HMKO = HEKO And _
        mTUU(he_r1) = 0 And _
        mGAI(he_r1) = 0 Then
            s = 1
        ElseIf mSIGO(hm_s1) And _
            HMKO = seigokang And _
        mTUU(hm_r1) = 0 And _
        mGAI(hm_r1) = 0 Then
            s = 1
        ElseIf mSIGO(he_r1) And _
            HEKO = seigokang And _
        mTUU(hm_r1) = 0 And _
        mGAI(hm_r1) = 0 Then
            s = 1

        End If

        If s = 1 Then
            r = KK(kp(1), DaiKp)
            s = KK(kp(1), NenKp)

            If wx > 0 And (mTUU(r) Or mGAI(r)) Then
                Plus(627, "干支双連格 ■破格")

            ElseIf mTUU(s) Or mGAI(s) Then
                Plus(628, "干支双連格 □破格")
            Else
                Plus(629, "干支双連格")
            End If
        End If

        ' For kan(1) = 29, branch 5 in both month and year slots is the top form. With one of
        ' them, the decade or year branch 5 sets the label, and with neither, the decade or year
        ' branch alone gives the weaker forms.
        If kan(1) = 29 Then
            If kp(2) = 5 And kp(3) = 5 Then
                Plus(630, "壬騎竜背格【三奇格】")
            ElseIf kp(2) = 5 Or kp(3) = 5 Then
                If DaiKp = 5 Then
                    Plus(631, "壬騎竜背格 ■三奇格")
                ElseIf NenKp = 5 Then
                    Plus(632, "壬騎竜背格 □三奇格")
                Else
                    Plus(633, "壬騎竜背格")
                End If
            ElseIf DaiKp = 5 Then
                Plus(634, "壬騎竜背格 ■大運")
            ElseIf NenKp = 5 Then
                Plus(635, "壬騎竜背格 □年運")
            End If
        End If

        If kan(1) = 50 Or kan(1) = 38 Then
            If kp(2) = 6 Or kp(3) = 6 Then
                Plus(636, "丑逢巳格")
            ElseIf DaiKp = 6 Then
                Plus(637, "丑逢巳格 ■大運")
            ElseIf NenKp = 6 Then
                Plus(638, "丑逢巳格 □年運")
            End If
        End If

        Dim JK1 As Integer
        Dim JY2 As Integer

        JK1 = 0
        JY2 = 0

        ' JK1 is 1 when stem elements step forward by one from slot 3 to slot 2 to slot 1, with no
        ' 干合 pair and no void branch. Mod 5 folds element 5 to 0, so HEKO 4 and HMKO 5 both give 0
        ' and match. The backward order gives JK1 = 2 without the extra checks.
        If (HMKO Mod 5 = (HEKO + 1) Mod 5) And _
            (HEKO Mod 5 = (seigokang + 1) Mod 5) Then
            If ko(2) <> KANGOAITE(ko(1)) And _
        ko(3) <> KANGOAITE(ko(1)) And _
        ko(3) <> KANGOAITE(ko(2)) Then
                If Kubou(0) <> kp(2) And _
            Kubou(0) <> kp(3) And _
            Kubou(1) <> kp(2) And _
            Kubou(1) <> kp(3) Then
                    JK1 = 1
                End If
            End If


        ElseIf (HMKO Mod 5 = (HEKO + 9) Mod 5) And _
        (HEKO Mod 5 = (seigokang + 9) Mod 5) Then
            JK1 = 2
        End If

        ' JY2 is 1 when kp(1) is k ahead of kp(2) and 2k ahead of kp(3) for k from 1 to 3, and 2
        ' for the same steps backward. For example, kp(3) 10, kp(2) 11, kp(1) 0 gives JY2 = 1.
        If kp(1) = (kp(2) + 1) Mod 12 And _
        kp(1) = (kp(3) + 2) Mod 12 Then
            JY2 = 1

        ElseIf kp(1) = (kp(2) + 2) Mod 12 And _
        kp(1) = (kp(3) + 4) Mod 12 Then
            JY2 = 1

        ElseIf kp(1) = (kp(2) + 3) Mod 12 And _
            kp(1) = (kp(3) + 6) Mod 12 Then
            JY2 = 1

        ElseIf kp(1) = (kp(2) + 12 - 1) Mod 12 And _
            kp(1) = (kp(3) + 12 - 2) Mod 12 Then
            JY2 = 2

        ElseIf kp(1) = (kp(2) + 12 - 2) Mod 12 And _
            kp(1) = (kp(3) + 12 - 4) Mod 12 Then
            JY2 = 2

        ElseIf kp(1) = (kp(2) + 12 - 3) Mod 12 And _
            kp(1) = (kp(3) + 12 - 6) Mod 12 Then
            JY2 = 2
        End If


        ' When both conditions hold, the combined label wins. Forward results take priority over
        ' the 【破格】 backward ones.
        If JK1 = 1 And JY2 = 1 Then
            Plus(640, "天干地支連珠格")
        ElseIf JK1 = 1 Then
            Plus(641, "天干連珠格")
        ElseIf JY2 = 1 Then
            Plus(642, "地支連珠格")
        ElseIf JK1 = 2 Then
            Plus(643, "天干連珠格【破格】")
        ElseIf JY2 = 2 Then
            Plus(644, "地支連珠格【破格】")
        End If

        ' Needs day stem 8 or 0, branches 2 and 3 present and branch 6 absent in the slots. The
        ' spaced ST1$ pattern is what makes these InStr checks match whole numbers.
        If (ko(1) = 8 Or ko(1) = 0) And _
    InStr(ST1$, " 6-") = 0 And InStr(ST1$, " 2-") > 0 And _
    InStr(ST1$, " 3-") > 0 Then

            If GogSi(DaiKp) = 2 Then
                Plus(645, "虎午奔巳格 ■大運")
            ElseIf GogSi(NenKp) = 2 Then
                Plus(646, "虎午奔巳格 □年運")
            Else
                Plus(647, "虎午奔巳格")
            End If

        End If


        ' Presence arrays again, now indexed 0 to 11. HM2 adds the decade branch only when wx > 0,
        ' and HE2 always adds the year branch.
        ReDim HM2(11)
        ReDim HE2(11)

        HM2(kp(1)) = 1
        HM2(kp(2)) = 1
        HM2(kp(3)) = 1

        HE2(kp(1)) = 1
        HE2(kp(2)) = 1
        HE2(kp(3)) = 1

        If wx > 0 Then HM2(DaiKp) = 1
        HE2(NenKp) = 1

        ' Each set has four branches while the slots hold only three, so a match always needs the
        ' decade or year branch. That is why every label here carries ■ or □.
        If HM2(0) = 1 And HM2(3) = 1 And HM2(6) = 1 And HM2(9) = 1 And wx > 0 Then
            Plus(655, "四生格 ■大運")
        ElseIf HE2(0) = 1 And HE2(3) = 1 And HE2(6) = 1 And HE2(9) = 1 Then
            Plus(656, "四生格 □年運")

        ElseIf HM2(2) = 1 And HM2(5) = 1 And HM2(8) = 1 And HM2(11) = 1 Then
            ' 四貴 needs no stem element of 3 among the three slots and the decade stem. Any 3 gives
            ' 四鎮貴 instead.
            If HMKO <> 3 And HEKO <> 3 And seigokang <> 3 And GogKan(DaiKo) <> 3 And wx > 0 Then
                Plus(657, "四貴格 ■大運")
            Else
                Plus(658, "四鎮貴格 ■大運")
            End If
        ElseIf HE2(2) = 1 And HE2(5) = 1 And HE2(8) = 1 And HE2(11) = 1 Then
            If HMKO <> 3 And HEKO <> 3 And seigokang <> 3 And GogKan(NenKo) <> 3 Then
                Plus(659, "四貴格 □年運")
            Else
                Plus(660, "四鎮貴格 □年運")

            End If
        ElseIf HM2(1) = 1 And HM2(4) = 1 And HM2(7) = 1 And HM2(10) = 1 Then
            Plus(661, "四正格 ■大運")
        ElseIf HE2(1) = 1 And HE2(4) = 1 And HE2(7) = 1 And HE2(10) = 1 Then
            Plus(662, "四正格 □年運")
        End If

        ' Nine fixed kan values. When all three kan are equal and match one of them, code 670 plus
        ' its index is recorded.
        Dim AQ(9) As Integer
        AQ(0) = 6
        AQ(1) = 22
        AQ(2) = 17
        AQ(3) = 11
        AQ(4) = 28
        AQ(5) = 39
        AQ(6) = 44
        AQ(7) = 33
        AQ(8) = 55
        If kan(1) = kan(2) And kan(1) = kan(3) Then
            For i = 0 To 8
                If kan(1) = AQ(i) Then
                    Plus(670 + i, "一気成生格－" & k10x(ko(1)) & k12x(kp(1)))
                End If
            Next
        End If

        ' Both the month and slot-3 stems giving K10 7 over branches of GogSi 3 is the top form.
        ' Either one alone, since And binds before Or, goes on to the decade, year and plain
        ' labels.
        If K10(ko(1), ko(2)) = 7 And _
           HEKU = 3 And _
           K10(ko(1), ko(3)) = 7 And _
           seigosi = 3 Then
            Plus(648, "墓殺格【侠殺持丘格】")
        ElseIf (K10(ko(1), ko(2)) = 7 And _
           HEKU = 3 Or _
           K10(ko(1), ko(3)) = 7 And _
           seigosi = 3) Then
            If wx > 0 And K10(ko(1), DaiKo) = 7 And GogSi(DaiKp) = 3 Then
                Plus(649, "墓殺格 ■侠殺持丘格")
            ElseIf K10(ko(1), NenKo) = 7 And GogSi(NenKp) = 3 Then
                Plus(650, "墓殺格 □侠殺持丘格")
            Else
                Plus(651, "墓殺格")
            End If
        End If

        ' Needs J(3) = 8 and a K12 of 11 for the Zoukan stem of the day branch against the month
        ' branch. Any mGAI, mKEI or mTUU with the decade or year branch marks 破格.
        If t1 = 8 And K12(Zoukan(kp(1), ZoukanIchi(1)), kp(2)) = 11 Then

            r = KK(kp(1), DaiKp)

            s = KK(kp(1), NenKp)

            If (mGAI(r) Or mKEI(r) Or mTUU(r)) And wx > 0 Then
                Plus(652, "白虎持旺格 ■破格")
            ElseIf mGAI(s) Or mKEI(s) Or mTUU(s) Then
                Plus(653, "白虎持旺格 □破格")
            Else
                Plus(654, "白虎持旺格【天元禄】")
            End If
        End If


        ' Needs a month branch of GogSi 3 and a non-zero H211. The loop checks each Zoukan stem of
        ' the month branch against the day stem and marks whether a 官 or 財 result appears among
        ' the chart's stems.
        If GogSi(kp(2)) = 3 And H211 Then
            KanHit = 0
            ZaiHit = 0
            SS1 = 0

            For i = 1 To 3
                r = Zoukan(kp(2), i)
                s = K10(ko(1), r)

                If (s = 7 Or s = 8) And (ko(1) = r Or ko(2) = r Or ko(3) = r) Then
                    KanHit = 1
                End If
                If (s = 5 Or s = 6) And (ko(1) = r Or ko(2) = r Or ko(3) = r) Then
                    ZaiHit = 1
                End If

                ' SS1 marks that the decade stem is itself one of these Zoukan stems while Zai_Dai
                ' is set.
                If Zai_Dai And DaiKo = r Then SS1 = 1

            Next

            ' Each label needs J(1) repeated in J(4) or J(5). ZaiHit then acts as a marker: 1
            ' after an 官印 or 財印 record suppresses 雑気印格, and 2 after 財官 suppresses 雑気財格. A ZaiHit
            ' of 1 set in the loop also suppresses 雑気印格.
            If (r1 = 9 Or r1 = 0) And (r1 = u1 Or r1 = v1) And KanHit = 1 Then
                If SS1 = 1 Then
                    Plus(663, "雑気財官印格 ■大運")
                    ZaiHit = 1
                Else
                    Plus(664, "雑気官印格")
                    ZaiHit = 1
                End If


            End If

            If (r1 = 5 Or r1 = 6) And (r1 = u1 Or r1 = v1) And KanHit = 1 Then
                Plus(665, "雑気財官格")
                ZaiHit = 2

            End If

            If (r1 = 9 Or r1 = 0) And (r1 = u1 Or r1 = v1) Then

                If ko(1) = 7 And kan(2) = 26 And ko(3) = 2 Then
                    Plus(666, "雑気財印格")
                    ZaiHit = 1
                ElseIf ko(1) = 0 And kan(2) = 35 And ko(3) = 8 Then
                    Plus(666, "雑気財印格")
                    ZaiHit = 1
                End If
            End If

            If (r1 = 5 Or r1 = 6) And (r1 = u1 Or r1 = v1) And ZaiHit <> 2 Then
                Plus(667, "雑気財格")
            ElseIf (r1 = 7 Or r1 = 8) And (r1 = u1 Or r1 = v1) Then
                Plus(668, "雑気官格")
            ElseIf (r1 = 9 Or r1 = 0) And (r1 = u1 Or r1 = v1) And ZaiHit <> 1 Then
                Plus(669, "雑気印格")
            End If
        End If

        ' The calls come in pairs that share the same two numbers and differ only in the third
        ' argument, 1 or 0, with their own code and label.
        KOKSM(679, "推逆局", 1, 2, 5)
        KOKSM(680, "円推局", 0, 2, 5)
        KOKSM(681, "生殺局", 1, 2, 4)
        KOKSM(682, "殺局", 0, 2, 4)
        KOKSM(683, "井乱局", 1, 4, 1)
        KOKSM(684, "乱命局", 0, 4, 1)
        KOKSM(685, "破財局", 1, 1, 3)
        KOKSM(686, "曲財局", 0, 1, 3)
        KOKSM(687, "地財局", 1, 3, 5)
        KOKSM(688, "叉財局", 0, 3, 5)

        ' Applies only when sex is -1. Needs both 7 and 8 among J(1) to J(5).
        If sex = -1 Then
            If (r1 = 7 Or s1 = 7 Or t1 = 7 Or u1 = 7 Or v1 = 7) And _
                (r1 = 8 Or s1 = 8 Or t1 = 8 Or u1 = 8 Or v1 = 8) Then
                Plus(689, "官殺混雑")
            End If
        End If


        ' Str puts a space before each number, so NK$ looks like " 1 3 3". The single-digit InStr
        ' tests below work because elements run only from 1 to 5.
        NK$ = Str(GogKan(r1)) & Str(GogKan(s1)) & Str(GogKan(t1))
        NQ$ = Str(GogKan(r1)) & Str(GogKan(u1)) & Str(GogKan(v1))

        GBZ(690, "三麗局", 2, 3, 4, 5, NK$, NQ$)
        GBZ(691, "玄流局", 5, 4, 1, 2, NK$, NQ$)
        GBZ(692, "八寿局", 2, 1, 3, 4, NK$, NQ$)
        GBZ(693, "芳順局", 1, 5, 2, 3, NK$, NQ$)
        GBZ(694, "相法局", 3, 4, 1, 5, NK$, NQ$)

        GBM(695, "劫法局", 5, 1, 2, 3, NK$, NQ$)
        GBM(696, "天華局", 1, 2, 3, 4, NK$, NQ$)
        GBM(697, "連財局", 2, 3, 4, 5, NK$, NQ$)
        GBM(698, "法官局", 3, 4, 5, 1, NK$, NQ$)
        GBM(699, "命流局", 4, 5, 1, 2, NK$, NQ$)

        ' Five equal values give 鳳蘭局. Otherwise five equal elements give the 準 form.
        If r1 = s1 And s1 = t1 And s1 = u1 And s1 = v1 Then
            Plus(700, "鳳蘭局")
        ElseIf GogKan(r1) = GogKan(s1) And _
               GogKan(s1) = GogKan(t1) And _
               GogKan(s1) = GogKan(u1) And _
               GogKan(s1) = GogKan(v1) Then
            Plus(701, "準鳳蘭局")
        End If


        ' When J(1), J(4) and J(5) are equal, the 準 form needs NK$ to lack two element digits set
        ' by that element. For example, element 1 needs no 3 or 4. Code 701 can be recorded here
        ' as well as just above.
        If r1 = u1 And u1 = v1 Then
            Select Case GogKan(r1)
                Case 1
                    If InStr(NK$, "3") = 0 And InStr(NK$, "4") = 0 Then Plus(701, "準鳳蘭局")
                Case 2
                    If InStr(NK$, "4") = 0 And InStr(NK$, "5") = 0 Then Plus(701, "準鳳蘭局")
                Case 3
                    If InStr(NK$, "5") = 0 And InStr(NK$, "1") = 0 Then Plus(701, "準鳳蘭局")
                Case 4
                    If InStr(NK$, "1") = 0 And InStr(NK$, "2") = 0 Then Plus(701, "準鳳蘭局")
                Case 5
                    If InStr(NK$, "2") = 0 And InStr(NK$, "3") = 0 Then Plus(701, "準鳳蘭局")
            End Select
        ElseIf r1 = s1 And s1 = t1 Then
            Plus(701, "準鳳蘭局")
        End If

        If GogKan(r1) = GogKan(s1) And _
               GogKan(s1) = GogKan(t1) And _
               GogKan(s1) = GogKan(u1) And _
               GogKan(s1) = GogKan(v1) Then
            ' The code is 701 plus the element, so element 4 records 705, and the label takes that
            ' element's character from the five-character string.
            Plus(701 + GogKan(r1), "八相局－" & Mid("劫食財官印", GogKan(r1), 1) & "局")

        Else
            Dim INS(10) As Integer
            For i = 1 To 5
                INS(GogKan(J(i))) = INS(GogKan(J(i))) + 1
            Next

            ' Copying INS(5) into INS(0) lets i = 1 compare with element 5, closing the cycle. For
            ' example, INS(3) = 4 with INS(2) = 1 records 704.
            INS(0) = INS(5)

            For i = 1 To 5
                If INS(i) = 4 And INS(i - 1) = 1 Then
                    Plus(701 + i, "八相局－" & Mid("劫食財官印", i, 1) & "局")
                    Exit For
                End If
            Next
        End If


        ' HMKON and HMKUN are reused here as counters for the two output lists, each capped at 10.
        ' Entries past the tenth in either list are dropped.
        HMKON = 0
        HMKUN = 0

        ' One character per code from 501 upward, read with Mid(DCode, PtmNo - 500, 1). Letters A
        ' to M map to the numbers listed below, and any other character goes through Val, which
        ' gives 0 for a non-digit such as "-".
        DCode = "211111111111211142214111211111112DDCDDGFFIEF4411443-IIIIIIDDD11AH2-14141IIA11111111666666666600111114JJK11633AAD21121111HAA744BBH111411722-1DDGD117111JBBI111111440111777111111111LLLLLLLLLLHMMMMMCCCCC0E33222"

        For i = 1 To Yakusoku_Count
            ' Codes below 500 go to the InsenYakusoku lists. All others go to Kaku_Kyoku with a
            ' grade suffix.
            If PtmNo(i) < 500 Then
                If HMKON < 10 Then
                    HMKON = HMKON + 1
                    InsenYakusokuz(HMKON) = Ptm(i)
                    InsenYakusoku(HMKON) = PtmNo(i)
                End If

            ElseIf HMKUN < 10 Then
                HMKUN = HMKUN + 1
                Kaku_Kyokuz(HMKUN) = Ptm(i)
                Kaku_Kyoku(HMKUN) = PtmNo(i)
                Moji$ = Mid(DCode, PtmNo(i) - 500, 1)
                Select Case Moji$
                    Case "A"
                        TE1% = 10
                    Case "B"
                        TE1% = 12
                    Case "C"
                        TE1% = 15
                    Case "D"
                        TE1% = 20
                    Case "E"
                        TE1% = 25
                    Case "F"
                        TE1% = 30
                    Case "G"
                        TE1% = 35
                    Case "H"
                        TE1% = 40
                    Case "I"
                        TE1% = 50
                    Case "J"
                        TE1% = 60
                    Case "K"
                        TE1% = 110
                    Case "L"
                        TE1% = 130
                    Case "M"
                        TE1% = 150
                    Case Else
                        TE1% = CInt(Val(Moji$))
                End Select
                ' TE1 sets the grade: below 2 gives Ａ++, below 5 Ａ+, below 10 Ａ, below 30 Ｂ, below
                ' 110 Ｃ, otherwise Ｄ. For example, "D" gives 20 and so Ｂ.
                Select Case TE1%
                    Case Is < 2
                        Kaku_Kyokuz(HMKUN) = Ptm(i) & " Ａ++"
                    Case Is < 5
                        Kaku_Kyokuz(HMKUN) = Ptm(i) & " Ａ+"
                    Case Is < 10
                        Kaku_Kyokuz(HMKUN) = Ptm(i) & " Ａ"
                    Case Is < 30
                        Kaku_Kyokuz(HMKUN) = Ptm(i) & " Ｂ"
                    Case Is < 110
                        Kaku_Kyokuz(HMKUN) = Ptm(i) & " Ｃ"
                    Case Else
                        Kaku_Kyokuz(HMKUN) = Ptm(i) & " Ｄ"
                End Select
            End If
        Next
        ' The final counts of the two lists, which are never more than 10 each.
        InsenYakusoku_kaz = HMKON
        Kaku_Kyoku_kaz = HMKUN

    End Sub

End Module
