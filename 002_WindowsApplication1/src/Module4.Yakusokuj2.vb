' Scans one chart and records each pattern it matches by calling Plus_d with a code and a label.
' The chart comes from the module-level arrays ko, kp, J and kan, the year pillar in Nenkansi, the
' luck period picked by DNumbers, and the Kubou pair. First it builds flags and counts from K10,
' KK, GogKan and GogSi results, and later sections reuse them. The 官殺混雑 sections each call CHEC1
' (or CHEC3), then CCo1 when a 合 or 半会 was found, then CHEC2, and read m1 and n1 afterwards to
' decide whether the pattern holds. Later sections rebuild the w9, w11 to w14 arrays before use,
' because earlier sections leave other contents in them.
Partial Module Module4
    Public Sub Yakusokuj2()
        ' Integer locals start at 0 in VB. The group flags set at the top are only ever set to -1,
        ' so a test such as (ax Or bb) <> 0 is true when either group was found.
        Dim x, y, n, z, aa, ab, ac, ad, ae, aq, ax, ay, az, ba, bb, c As Integer
        Dim w, w2, t, u, v, o, p, q, r, s, m2, u1, v1 As Integer
        Dim bc, bd, bg, bh, bi, bj, bk, bl, bm1, bn1, bo1, bq As Integer
        Dim m1, n1, i1, j1, j8, l1 As Integer
        Dim k1, k2, k3, k4 As Integer
        Dim w3, w4, w5, w15, w16 As Integer
        Dim bt1 As Boolean
        Dim be As String
        Dim j8S, j8t As String
        Dim w13(), w14() As Integer
        Dim j7(5) As Integer
        Dim w9(10), w12(12), w11(12) As Integer
        Dim bn(11) As Integer
        ' The count and the three flags are reset at entry so results from an earlier chart don't
        ' carry over. The flags are set again only by the pair loop further down.
        Yakusoku_Count = 0
        Kango_Ari = False
        Sigou_Ari = False
        Hankai_Ari = False
        j7(1) = 5 '大運（陽）
        j7(2) = 1 '大運（陰）
        j7(3) = 2 '小運（陽）
        j7(4) = 4 '小運（陰）
        j7(5) = 0 '歳運（陽）

        ' bn is a 12-entry lookup indexed by kp(2). Passing its result with ko(1) to K10 and
        ' getting 7 picks the 殺 label over the 官 label in two later sections.
        bn(0) = 9 '壬へ変換
        bn(1) = 0
        bn(2) = 6
        bn(3) = 1
        bn(4) = 2
        bn(5) = 5
        bn(6) = 3
        bn(7) = 4
        bn(8) = 6
        bn(9) = 7
        bn(10) = 8
        bn(11) = 5
        w3 = J(1)
        w4 = J(2)
        w5 = J(3)
        w15 = J(4)
        w16 = J(5)
        ' bg, bh and bi hold KK results for the pairs (1,2), (2,3) and (1,3). They are reused by
        ' the 破官格, 冲禄格, 本元格 and 干支双連格 tests.
        bg = KK(kp(1), kp(2))
        bh = KK(kp(2), kp(3))
        bi = KK(kp(1), kp(3))
        t = 0
        ' t marks that a luck period exists. The luck-based steps below run only when t > 0.
        If DNumbers > 0 Then t = 1
        u = DKo(DNumbers) '大運干
        v = DKp(DNumbers) '大運支
        '空亡根（ここから）
        w = K10(ko(1), u)     ' 干カウント（通変から取得する）
        If w = 1 Or w = 2 Then o = -1 '比肩・劫財
        If w = 3 Or w = 4 Then p = -1 '食神・傷官
        If w = 5 Or w = 6 Then q = -1 '財星（偏財・正財）
        If w = 7 Or w = 8 Then r = -1 '殺星（偏官・正官）
        If w = 9 Or w = 0 Then s = -1 '印星（偏印・正印）
        '年干支をもとに、月・日での空亡を判定
        bc = Nenkansi Mod 10 '年干
        bd = Nenkansi Mod 12 '年支

        w = K10(ko(1), bc)    ' 干カウント（通変から取得する）
        ' ax to bb are group flags for the year stem against ko(1). They gate the (破) results
        ' below until ax, ay and az are reused to hold kp values.
        If w = 1 Or w = 2 Then ax = -1 '比肩・劫財
        If w = 3 Or w = 4 Then ay = -1 '食神・傷官
        If w = 5 Or w = 6 Then az = -1 '財星（偏財・正財）
        If w = 7 Or w = 8 Then ba = -1 '殺星（偏官・正官）
        If w = 9 Or w = 0 Then bb = -1 '印星（偏印・正印）
        Dim w10CC As Integer
        '空亡根（ここまで）

        ReDim w9(10)
        ' w9 is a presence set: a value repeated among J(1) to J(5) still stores 1. The 破官格 test
        ' reads it.
        w9(w3) = 1
        w9(w4) = 1
        w9(w5) = 1
        w9(w15) = 1
        w9(w16) = 1

        w10CC = 7
        ' With y <> x, the loop visits exactly the pairs (1,2), (1,3) and (2,3), the same pairs as
        ' bg, bi and bh.
        For y = 1 To 2
            For x = 2 To 3
                If y <> x Then
                    w10CC = KK(kp(y), kp(x))
                    ' KK codes 1, 9, 10 and 19 count as 合, and 3 counts as 半会. Either one later
                    ' enables CCo1 before each CHEC2.
                    If w10CC = 1 Or w10CC = 9 Or w10CC = 10 Or w10CC = 19 Then '合
                        Sigou_Ari = True
                    ElseIf w10CC = 3 Then '半会
                        Hankai_Ari = True
                    End If
                    ' Only one direction is tested: ko(y) against the partner of ko(x).
                    If ko(y) = KANGOAITE(ko(x)) Then '干合
                        Kango_Ari = True
                    End If
                End If
            Next
        Next
        bj = GogKan(ko(1))
        bk = GogKan(ko(2))
        bl = GogKan(ko(3))
        bm1 = GogSi(kp(1))
        bn1 = GogSi(kp(2))
        bo1 = GogSi(kp(3))
        ' bq starts equal to bj and supplies the offset base for every i1 and j8 below, until it
        ' is reset to bj before the 通関 section.
        bq = GogKan(ko(1))
        ReDim w13(12)
        ReDim w14(12)
        ' These are counts, not flags: a branch that appears in two pillars gives 2. The sum-to-3
        ' tests in the loop below rely on that.
        w13(kp(1)) += 1
        w13(kp(2)) += 1
        w13(kp(3)) += 1
        ' z becomes -1 if any of J(6) to J(8) exceeds 9. A nonzero z blocks every (破) result in
        ' the 官殺混雑 sections.
        For n = 6 To 8
            If J(n) > 9 Then z = -1 '刑
        Next
        ' aa to ae group J(1) to J(5) the same way as o to s. They act as disqualifiers in the
        ' tests below.
        For n = 1 To 5
            w = J(n)
            If w = 1 Or w = 2 Then aa = -1
            If w = 3 Or w = 4 Then ab = -1
            If w = 5 Or w = 6 Then ac = -1
            If w = 7 Or w = 8 Then ad = -1
            If w = 9 Or w = 0 Then ae = -1
        Next
        ''官殺混雑（ここから）
        m1 = 0 'フラグ
        n1 = 0 'フラグ

        ' i1 switches between two values five apart, depending on bq. j8 is bq + 2 folded back
        ' into 1 to 5, so for example bq = 4 gives 6, which becomes 1.
        If bq < 4 Then i1 = -2 Else i1 = 3 '算定対象干
        j1 = 0
        l1 = 0

        j8 = bq + 2 '算定支
        If j8 > 5 Then j8 = j8 - 5

        ' CHEC1 runs first, CCo1 only when a 合 or 半会 was found, and then CHEC2. j8S and j8t are
        ' cleared only here, so any strings CCo1 leaves in them are passed on to the later
        ' sections.
        CHEC1(m1, i1, 0)
        j8S = ""
        j8t = ""
        If Sigou_Ari = True Or Hankai_Ari = True Then CCo1(j8, j8S, j8t)

        CHEC2(m1, n1, i1, j1, j8, l1, j8S, j8t)

        ' Both m1 and n1 must come back positive. After that no disqualifying flag may be set, and
        ' at least one of the year-stem flags listed must be set.
        If m1 > 0 And n1 > 0 Then
            If z = 0 And aa = 0 And ae = 0 Then
                If (ax Or bb) <> 0 Then Plus_d(503, "□従財格(破)")
            End If
        End If

        If bq < 3 Then i1 = -3 Else i1 = 2
        j8 = bq + 3
        If j8 > 5 Then j8 = j8 - 5

        CHEC1(m1, i1, 0)
        If Sigou_Ari = True Or Hankai_Ari = True Then CCo1(j8, j8S, j8t)

        CHEC2(m1, n1, i1, j1, j8, l1, j8S, j8t)

        If m1 > 0 And n1 > 0 Then

            ' Both branches use the same flag tests. Only the code and label differ, chosen by the
            ' bn lookup for kp(2).
            If K10(ko(1), bn(kp(2))) = 7 Then
                If z = 0 And aa = 0 And ab = 0 Then
                    If (ax Or ay) <> 0 Then Plus_d(507, "□従殺格(破)")
                End If

            Else
                If z = 0 And aa = 0 And ab = 0 Then
                    If (ax Or ay) <> 0 Then Plus_d(511, "□従官格(破)")
                End If
            End If
        End If

        '官殺合 従生格
        If bq < 5 Then i1 = -1 Else i1 = 4
        j8 = bq + 1
        If j8 > 5 Then j8 = j8 - 5

        CHEC1(m1, i1, 0)
        If Sigou_Ari = True Or Hankai_Ari = True Then CCo1(j8, j8S, j8t)

        CHEC2(m1, n1, i1, j1, j8, l1, j8S, j8t)

        If m1 > 0 And n1 > 0 Then
            If z = 0 And aa = 0 And ad = 0 And ae = 0 Then
                If (ax Or ba Or bb) <> 0 Then Plus_d(515, "□従生格(破)")
            End If
        End If

        '従生格（官生）
        If bq > 3 Then i1 = 3 Else i1 = -2
        If bq > 4 Then j1 = 4 Else j1 = -1
        CHEC3(m1, n1, i1, j1, 0)

        j8 = bq + 2
        If j8 > 5 Then j8 = j8 - 5
        If Sigou_Ari = True Or Hankai_Ari = True Then CCo1(j8, j8S, j8t)

        j1 = 0
        CHEC2(m1, n1, i1, j1, j8, l1, j8S, j8t)
        If m1 = 0 Or n1 = 0 Then
            l1 = -1
            CHEC1(m1, i1, 0)
            If bq > 4 Then j1 = 4 Else j1 = -1
            If Sigou_Ari = True Or Hankai_Ari = True Then CCo1(j8, j8S, j8t)
            CHEC2(m1, n1, i1, j1, j8, l1, j8S, j8t)
        End If
        If m1 > 0 And n1 > 0 Then
            If z = 0 And aa = 0 And ae = 0 Then
                If (ax Or bb) <> 0 Then Plus_d(519, "□従生財格(破)")
            End If
        End If

        '従生格（官殺生）
        If bq < 3 Then i1 = -3 Else i1 = 2
        If bq < 2 Then j1 = -4 Else j1 = 1
        CHEC3(m1, n1, i1, j1, 0)
        j8 = bq + 3
        If j8 > 5 Then j8 = j8 - 5
        l1 = 0

        If Sigou_Ari = True Or Hankai_Ari = True Then CCo1(j8, j8S, j8t)

        j1 = 0
        If m1 > 0 Then CHEC2(m1, n1, i1, j1, j8, l1, j8S, j8t)
        If m1 = 0 Or n1 = 0 Then
            If bq < 2 Then j1 = -4 Else j1 = 1
            l1 = 1
            CHEC1(m1, i1, 0)
            If Sigou_Ari = True Or Hankai_Ari = True Then CCo1(j8, j8S, j8t)
            CHEC2(m1, n1, i1, j1, j8, l1, j8S, j8t)
        End If
        If m1 > 0 And n1 > 0 Then

            If K10(ko(1), bn(kp(2))) = 7 Then
                If z = 0 And aa = 0 And ab = 0 And ac = 0 Then
                    If (ax Or ay Or az) <> 0 Then Plus_d(527, "□殺印相生格(破)")
                End If
            Else
                If z = 0 And aa = 0 And ab = 0 And ac = 0 Then
                    If (ax Or ay Or az) <> 0 Then Plus_d(523, "□官印相生格(破)")
                End If
            End If
        End If

        '''''''通関及び三奇空亡（注意）
        bq = bj
        KangoYakusoku_Seiritu = False
        ' Rows 1, 2, 4 and 5 each hold three w13 indices for the 通関 check. Row 3 stays all zeros
        ' and is skipped by the x <> 3 test.
        Dim alb(5, 2) As Integer
        alb(1, 0) = 0 : alb(1, 1) = 3 : alb(1, 2) = 4
        alb(2, 0) = 8 : alb(2, 1) = 7 : alb(2, 2) = 6
        alb(4, 0) = 6 : alb(4, 1) = 9 : alb(4, 2) = 10
        alb(5, 0) = 2 : alb(5, 1) = 1 : alb(5, 2) = 0
        w10CC = 0
        n1 = 0
        m1 = 0
        ' k1, k2 and k3 are three indices four apart, starting at 3x, and k4 is 3x + 3. For
        ' example, x = 1 gives 3, 7, 11 and 6. A pair of indices matches when their counts sum to
        ' 3 (one index appears twice) or when both counts and k4's count are 1. The first match
        ' ends the loop.
        For x = 0 To 3
            k1 = 0 + x * 3
            k2 = (4 + x * 3) Mod 12
            k3 = (8 + x * 3) Mod 12
            k4 = (3 + x * 3) Mod 12
            If (w13(k1) > 0 And w13(k2) > 0 And w13(k1) + w13(k2) = 3) Or
               (w13(k1) = 1 And w13(k2) = 1 And w13(k4) = 1) Then
                w10CC = x + 1 : n1 = 3 : Exit For
            End If
            If (w13(k1) > 0 And w13(k3) > 0 And w13(k1) + w13(k3) = 3) Or
               (w13(k1) = 1 And w13(k3) = 1 And w13(k4) = 1) Then
                w10CC = x + 1 : n1 = 3 : Exit For
            End If
            If (w13(k2) > 0 And w13(k3) > 0 And w13(k2) + w13(k3) = 3) Or
               (w13(k2) = 1 And w13(k3) = 1 And w13(k4) = 1) Then
                w10CC = x + 1 : n1 = 3 : Exit For
            End If
        Next
        ' Loop results 3 and 4 become 4 and 5, which leaves 3 to the four-member checks that
        ' follow.
        If w10CC > 2 Then w10CC += 1
        Select Case Sango_No
            Case 2 : w10CC = 5 : n1 = 3
            Case 3 : w10CC = 4 : n1 = 3
            Case 4 : w10CC = 2 : n1 = 3
            Case 1 : w10CC = 1 : n1 = 3
        End Select
        ' Sani_No is tested after Sango_No, so it wins when both are set, and it marks n1 as 4.
        Select Case Sani_No
            Case 1 : w10CC = 5 : n1 = 4
            Case 2 : w10CC = 1 : n1 = 4
            Case 3 : w10CC = 2 : n1 = 4
            Case 4 : w10CC = 4 : n1 = 4
        End Select
        ' The 通関 check runs only if nothing matched above. Each row it passes overwrites the last,
        ' so the highest matching row decides w10CC. n1 = 1 means columns 1 and 2 of that row sum
        ' to 3, and n1 = 2 means the other forms matched.
        If w10CC = 0 Then
            '通関判断
            For x = 1 To 5
                If x <> 3 Then
                    If w13(alb(x, 1)) + w13(alb(x, 2)) = 3 Then
                        n1 = 1 : w10CC = x
                    ElseIf (w13(alb(x, 1)) > 0 And w13(alb(x, 0)) + w13(alb(x, 1)) = 3) Or
                       (w13(alb(x, 0)) = 1 And w13(alb(x, 1)) = 1 And w13(alb(x, 2)) = 1) Then
                        n1 = 2 : w10CC = x
                    End If
                End If
            Next
        End If

        ' These checks run whatever was found above and overwrite w10CC and n1. The 通関 tests at
        ' the end run last and so take precedence.
        If w13(2) + w13(5) + w13(8) + w13(11) = 3 Then
            w10CC = 3 : n1 = 1
        ElseIf w13(4) > 0 And w13(11) > 0 And w13(1) + w13(3) + w13(6) + w13(7) + w13(9) + w13(10) + w13(0) = 0 Then
            w10CC = 3 : n1 = 2
        ElseIf w13(5) > 0 And w13(10) > 0 And w13(1) + w13(3) + w13(4) + w13(6) + w13(7) + w13(9) + w13(0) = 0 Then
            w10CC = 3 : n1 = 2
        End If

        If w13(3) = 1 And w13(7) = 1 And w13(8) = 1 Or
           w13(7) = 1 And w13(8) = 1 And w13(11) = 1 Then
            w10CC = 2 : n1 = 2
        End If
        If w13(1) = 1 And w13(2) = 1 And w13(5) = 1 Then '通関
            n1 = 2 : w10CC = 5
        ElseIf w13(1) = 1 And w13(2) = 1 And w13(9) = 1 Then '通関
            n1 = 2 : w10CC = 5
        End If

        ' aq is still 0 at this point, so any nonzero w10CC is copied into aq, together with its
        ' n1 as c.
        If bj = w10CC And aq = 0 Then
            aq = w10CC : c = n1
        ElseIf w10CC > 0 And aq = 0 Then
            aq = w10CC : c = n1
        End If

        ' w12 keeps duplicate counts. The 子午双包格 test relies on that to tell one 子 or 午 from two.
        ReDim w12(12) '割り当てをリセット
        w12(kp(1)) += 1
        w12(kp(2)) += 1
        w12(kp(3)) += 1

        '2軒連
        ad = 0
        If aq = 5 Then
            If ko(1) = 5 And (kp(1) = 1 Or kp(1) = 5 Or kp(1) = 9) And c <> 2 And c <> 4 Then

            ElseIf ko(1) = 7 And (kp(1) = 1 Or kp(1) = 5 Or kp(1) = 9) And c <> 2 Then
                For y = 1 To 3
                    w2 = KK(kp(y), bd)
                    If w2 = 4 Or w2 = 7 Or w2 = 16 Or w2 = 18 Then
                        ad = 2 : Exit For
                    End If
                Next
                If t > 0 Then
                    For x = 1 To 3
                        w = KK(kp(x), v)
                        If w = 4 Or w = 7 Or w = 16 Or w = 18 Then
                            w10CC = 1 : Exit For
                        End If
                    Next
                End If
                If ad = 2 Then Plus_d(548, "□井蘭斜格(叉格)")
            End If
        End If
        m1 = 1 : n1 = 1 : bq = bj
        w9(w4) = 1 : w9(w5) = 1
        w9(w15) = 1 : w9(w16) = 1
        m2 = 1
        '日運のみの判定対象をはずす（空亡探し対象）
        If kan(1) = 11 Or kan(1) = 12 Or Kubou(0) = kp(2) Or Kubou(0) = kp(3) Or Kubou(1) = kp(2) Or Kubou(1) = kp(3) Then
            m2 = 0
        End If
        ' After this point ax, ay and az hold kp values, not the year-stem flags.
        ax = kp(1) : ay = kp(2) : az = kp(3)
        Select Case w3
            Case 3
                If K12(ko(5), kp(2)) = 11 AndAlso K12(ko(5), bd) = 6 Then
                    Plus_d(556, "□食禄入墓格")
                End If
        End Select

        '時墓格
        bt1 = True
        If bt1 = True Then
            ' The branches are ElseIf, so only the first key value found among the kp entries (8,
            ' 2, 5, then 11) is tested. Each branch then needs bd to be one of two listed values.
            If (kp(1) = 8 Or kp(2) = 8 Or kp(3) = 8) And Not kp(2) = 0 And Not kp(2) = 4 And Not kp(3) = 0 And Not kp(3) = 4 And Not kp(1) = 0 And Not kp(1) = 4 _
               And Not kp(1) = 7 And Not kp(2) = 7 And Not kp(3) = 7 Then
                If bd = 2 Or bd = 11 Then
                    Plus_d(574, "□時墓格")
                End If
            ElseIf (kp(1) = 2 Or kp(2) = 2 Or kp(3) = 2) And Not kp(2) = 6 And Not kp(2) = 10 And Not kp(3) = 6 And Not kp(3) = 10 And Not kp(1) = 6 And Not kp(1) = 10 _
                And Not kp(1) = 1 And Not kp(2) = 1 And Not kp(3) = 1 Then
                If bd = 8 Or bd = 11 Then
                    Plus_d(574, "□時墓格")
                End If
            ElseIf (kp(1) = 5 Or kp(2) = 5 Or kp(3) = 5) And Not kp(2) = 1 And Not kp(2) = 9 _
                And Not kp(3) = 1 And Not kp(3) = 9 And Not kp(1) = 1 And Not kp(1) = 9 And Not kp(1) = 10 And Not kp(2) = 10 And Not kp(3) = 10 Then
                If bd = 5 Or bd = 11 Then
                    Plus_d(574, "□時墓格")
                End If
            ElseIf (kp(1) = 11 Or kp(2) = 11 Or kp(3) = 11) And Not kp(2) = 3 And Not kp(2) = 7 _
                And Not kp(3) = 3 And Not kp(3) = 7 And Not kp(1) = 3 And Not kp(1) = 7 And Not kp(1) = 10 _
                And Not kp(2) = 4 And Not kp(3) = 4 Then
                If bd = 5 Or bd = 8 Then
                    Plus_d(574, "□時墓格")
                End If
            End If
        End If

        ' Both arrays are rebuilt as presence sets. w13 also marks the luck branch when a luck
        ' period exists, and w14 also marks the year branch.
        ReDim w13(12)
        ReDim w14(12)
        w13(kp(1)) = 1 : w13(kp(2)) = 1 : w13(kp(3)) = 1
        w14(kp(1)) = 1 : w14(kp(2)) = 1 : w14(kp(3)) = 1
        If t > 0 Then w13(v) = 1
        w14(bd) = 1

        '六甲趨旺ここから
        If ko(1) Mod 2 = 0 Then
            If Sango_No = 3 Then
                If bd = 3 And ko(1) = 8 Then
                    ' ko(1) is even in this block, so ko(1) / 2 is a whole number. Stems 0 to 8
                    ' give 0 to 4, so the □ entry below uses codes 588 to 592.
                    Plus_d(577, "□福徳秀気格―陰" & Gogyo(ko(1) / 2) & "格(天乙貴人)")
                ElseIf ko(1) = 0 And kp(2) = 6 Then
                End If
            Else
                ' Because w14 includes the year branch, the year can complete the 2-6-10 set.
                If w14(2) = 1 And w14(6) = 1 And w14(10) = 1 Then
                    Plus_d(588 + ko(1) / 2, "□福徳秀気格―陰" & Gogyo(ko(1) / 2) & "格")
                End If
            End If
        End If
        '六甲趨旺ここまで

        ReDim w13(12)
        '六甲印徳格ここから
        w13(kp(1)) += 1 : w13(kp(2)) += 1 : w13(kp(3)) += 1
        If ko(1) = 1 AndAlso w13(0) <> 3 Then
            w13(v) += 1
            If w13(0) = 2 And bd = 0 Then
                Plus_d(594, "□六甲印徳格")
            End If
        End If

        '六甲趨乾格ここから
        If ko(1) = 1 And kp(2) = 0 Then
            w13(bd) += 1
            If w13(2) = 1 And w13(6) = 1 And w13(10) = 1 Then
                Plus_d(595, "□六甲趨乾格")
            End If
        End If

        '破官格ここから
        If w9(5) = 0 And w9(6) = 0 And w9(8) = 0 And w9(0) = 0 Then
            If (mHA(bg) Or mHA(bh) Or mHA(bi)) And ((mGAI(bg) Or mGAI(bh) Or mGAI(bi))) Then
                If (mSIGO(KK(kp(1), bd)) Or mSIGO(KK(kp(2), bd)) Or mSIGO(KK(kp(3), bd))) And
                   ((mSANGO(KK(kp(1), bd)) Or mSANGO(KK(kp(2), bd)) Or mSANGO(KK(kp(3), bd)))) Then
                    Plus_d(598, "□破官格")
                End If
            End If
        End If
        '破官格ここまで

        '冲禄格、冲禄格下ここから
        If J(6) <> 11 And J(7) <> 11 And J(8) <> 11 Then
            If J(6) = 1 And J(7) = 1 Then   '年月
                If bg <> 1 And bg <> 3 And bg <> 9 And bg <> 10 And bg <> 19 Then
                    If K12(ko(1), bd) = 11 Then
                        Plus_d(600, "□冲禄格(破)")
                    End If
                End If
            ElseIf (J(6) = 1 And (J(8) = 1)) Or (J(7) = 1 And J(8) = 1) Then    '日時
                If K12(ko(1), bd) = 11 Then
                    Plus_d(603, "□冲禄下格(破)")
                End If
            End If
        End If
        '冲禄格、冲禄格下ここまで

        '生処集生
        If ((J(5) = 0 And K12(ko(3), kp(1)) > 6) Or (w15 = 0 And K12(ko(2), kp(1)) > 6)) And
        K12(ko(1), kp(1)) = 9 AndAlso (KANGOAITE(ko(1)) = bc Or mTUU(KK(kp(1), bd))) Then
            Plus_d(606, "□生処集生(破)")
        End If

        '本元格・八専禄旺格ここから
        n1 = 1
        Select Case kan(1)
            Case 51, 52, 57, 58
            Case Else : n1 = 0
        End Select
        If kp(2) = Kubou(0) Or kp(2) = Kubou(1) Or kp(3) = Kubou(0) Or kp(3) = Kubou(1) Then
            n1 = 0
        End If

        If mHAKAI(bg) Or mHAKAI(bh) Or mHAKAI(bi) Then
            n1 = 0
        End If
        If n1 = 1 Then
            If (K10(ko(1), bc) = 5 Or K10(ko(1), bc) = 6) And bd <> Kubou(0) And bd <> Kubou(1) _
                    And mHAKAI(KK(kp(1), bd)) = 0 And mHAKAI(KK(kp(2), bd)) = 0 And mHAKAI(KK(kp(3), bd)) = 0 Then
                Plus_d(609, "□八専禄旺格(専禄運格)")
            ElseIf KANGOAITE(ko(1)) = bc And (mGAI(KK(kp(1), bd))) Or mTUU(KK(kp(1), bd)) Or GogKan(ko(1)) = GogKan(bc) Then
                Plus_d(611, "□八専禄旺格(破)")
            End If
        End If
        Select Case kan(2)
            Case 57
                w = 0
                If kp(2) = Kubou(0) Or kp(2) = Kubou(1) Or mHAKAI(bg) Or mHAKAI(bh) Then w = -1
                u1 = 0
                If v = 3 Or v = 6 Or v = 0 Then u1 = -1
                v1 = 0
                If bd = 3 Or bd = 6 Or bd = 0 Then v1 = -1
                If ko(1) = 5 Then
                    If v1 Or bd = 4 Or bc = 1 Or bc = 2 Or bc = 3 Then
                        Plus_d(615, "□専食合禄格(破)")
                    ElseIf w <> 0 Then

                    End If
                ElseIf ko(1) = 0 Then
                    If v1 Or bc = 3 Or bc = 4 Or bc = 5 Or bc = 6 Then
                        Plus_d(618, "□専印合禄格(破)")
                    ElseIf w <> 0 Then

                    End If
                End If

        End Select

        '干合支刑格ここから
        w = KK(kp(1), bd)
        w2 = KK(kp(1), v)
        If ko(2) = KANGOAITE(ko(1)) And (bg = 2 Or (bg > 6 And bg < 21 And bg <> 9)) Then '月日
        ElseIf ko(3) = KANGOAITE(ko(1)) And (bi = 2 Or (bi > 6 And bi < 21 And bi <> 9)) Then '年日
        ElseIf bc = KANGOAITE(ko(1)) And (w = 2 Or (w > 6 And w < 21 And w <> 9)) Then
            Plus_d(623, "□干合支刑格")
        End If

        '子午双包格
        If w12(1) > 0 And w12(7) > 0 And w12(1) + w12(7) = 3 Then '子午
        ElseIf w12(1) = 1 And w12(7) = 1 And (bd = 1 Or bd = 7) Or (w12(1) > 1 And bd = 7 Or w12(7) > 1 And bd = 1) Then '子午
            Plus_d(626, "□子午双包格")
        End If

        ' Str puts a leading space before a non-negative number, so the search for " 6-" matches
        ' the value 6 but not 16.
        be = Str(kp(1)) & "-" & Str(kp(2)) & "-" & Str(kp(3)) & "-"

        '干支双連格ここから
        w2 = 0
        ' Each branch needs a mSIGO pair whose GogKan values are equal, and it tests a different
        ' pair for mTUU and mGAI. The result is recorded only when the first kp entry with the
        ' year branch gives mTUU or mGAI.
        If (mSIGO(bg) And bj = bk And mTUU(bh) = 0 And mGAI(bh) = 0) Then
            w2 = 1
        ElseIf (mSIGO(bi) And bj = bl And mTUU(bg) = 0 And mGAI(bg) = 0) Then
            w2 = 1
        ElseIf (mSIGO(bh) And bk = bl And mTUU(bg) = 0 And mGAI(bg) = 0) Then
            w2 = 1
        End If

        If w2 = 1 Then
            w = KK(kp(1), v)
            w2 = KK(kp(1), bd)
            If mTUU(w2) Or mGAI(w2) Then
                Plus_d(628, "□干支双連格(破)")
            End If
        End If

        '三奇格
        Select Case kan(1)
            Case 29  '壬騎竜背格
                ' Two 5s in kp(2) and kp(3) block the result. Exactly one 5 needs the year branch
                ' to be 5 for the 三奇格 form, and none gives the plain form.
                If kp(2) = 5 And kp(3) = 5 Then
                ElseIf kp(2) = 5 Or kp(3) = 5 Then
                    If bd = 5 Then
                        Plus_d(632, "□壬騎竜背格(三奇格)")
                    End If
                ElseIf bd = 5 Then
                    Plus_d(635, "□壬騎竜背格")
                End If
            Case 50, 38 '丑逢巳格
                If kp(2) = 6 Or kp(3) = 6 Then
                ElseIf bd = 6 Then
                    Plus_d(638, "□丑逢巳格")
                End If
        End Select

        '虎午奔巳格
        If (ko(1) = 8 Or ko(1) = 0) And InStr(be, " 6-") = 0 And InStr(be, " 2-") > 0 And InStr(be, " 3-") > 0 AndAlso GogSi(bd) = 2 Then
            Plus_d(646, "□虎午奔巳格")
        End If


        '空亡チェック（ここから）
        ReDim w12(11)
        ReDim w11(11)
        w12(kp(1)) = 1 : w12(kp(2)) = 1 : w12(kp(3)) = 1
        w11(kp(1)) = 1 : w11(kp(2)) = 1 : w11(kp(3)) = 1
        w12(v) = 1 : w11(bd) = 1
        If w11(0) = 1 And w11(3) = 1 And w11(6) = 1 And w11(9) = 1 Then '寅亥四生
            Plus_d(656, "□四生格")
        ElseIf w11(2) = 1 And w11(5) = 1 And w11(8) = 1 And w11(11) = 1 Then '丑辰四貴（他）
            '四貴 -丑辰未戌
            If GogKan(ko(1)) <> 3 And GogKan(ko(2)) <> 3 And GogKan(ko(3)) <> 3 And GogKan(bc) <> 3 Then
                Plus_d(659, "□四貴格")
            Else
                Plus_d(660, "□四鎮貴格")
            End If

        ElseIf w11(1) = 1 And w11(4) = 1 And w11(7) = 1 And w11(10) = 1 Then '四正
            Plus_d(662, "□四正格")
        End If
        '空亡チェック（ここまで）
        '墓殺
        If K10(ko(1), ko(2)) = 7 And bn1 = 3 And (K10(ko(1), ko(3)) = 7 And bo1 = 3) Then        '墓殺対象外
        ElseIf K10(ko(1), ko(2)) = 7 And bn1 = 3 Or K10(ko(1), ko(3)) = 7 And bo1 = 3 Then
            If K10(ko(1), bc) = 7 And GogSi(bd) = 3 Then
                Plus_d(650, "□墓殺格(侠殺持丘格)")
            End If
        End If

        '白虎持旺格
        If w5 = 8 And K12(Zoukan(kp(1), ZoukanIchi(1)), kp(2)) = 11 Then
            w2 = KK(kp(1), bd)
            If mGAI(w2) Or mKEI(w2) Or mTUU(w2) Then
                Plus_d(653, "□白虎持旺格(破)")
            End If
        End If

    End Sub
End Module
