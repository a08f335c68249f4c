' Runs a fixed sequence of pattern tests on a chart and adds each match through Plus_d, with a
' numeric code and a label. The chart is held in the shared arrays ko, kp, J and kan, and the
' routine also reads the ten-year entry at DNumbers (DaiKan, DaiSi) and the year value Nenkansi
' (Go, Pa). Labels marked ■ come from tests against the ten-year stem or branch, and those marked
' □ from the year stem or branch. The pair loop sets Sigou_Ari and Hankai_Ari, and these gate the
' CCo1 calls. CHEC1, CHEC2 and CHEC3 hand back results in k and m, which are read right after each
' call.
Partial Module Module4
    '神殺計算
    '神殺一覧
    Public Sub Yakusokuj()
        ' Each flag is set to -1 when K10 of the day stem against the ten-year stem falls in its
        ' pair (1-2, 3-4, 5-6, 7-8, 9-0). It stays 0 otherwise, so the bitwise Or tests below are
        ' nonzero when any flag in the group is set.
        Dim Hajimekino, Hajimekika, Hajimekiho, Hajimekisi, Hajimekigei As Integer
        ' These work like the flags above, but against the year stem Go.
        Dim Setuki, Setuka, Setuho, Setusi, Setugei As Integer
        Dim Gkdo, JYO_Sw, Kyousei_Ari, KangoNo As Integer
        ' Each of these becomes -1 when any of J(1) to J(5) falls in its value pair. They are
        ' tested alongside Kyousei_Ari to rule a pattern out.
        Dim Ki6, Ka6, Ho6, Si6, Gei6 As Integer
        Dim Kigo As Integer
        ' tl and tr are indexed by branch 0 to 11. Depending on the section, they hold either
        ' counts or 0/1 presence flags.
        Dim tl(), tr() As Integer
        Dim Chk1, Chk2, k, m, n, GK, Gato, o As Integer
        Dim i, Idx, Mt, Datacheck, DaiKan, DaiSi, Zouk, Kawari As Integer
        Dim BoFlg As Boolean
        Dim Keko, S1, S2, S3, S4, S5, Ngo As Integer
        Dim SSA(,) As Integer
        Dim KE, Nenkan, KSN12, KSN23, KSN13, Go, Pa As Integer
        Dim GSB As String
        Dim ZKK, GKK As String
        Dim YY(5) As Integer
        Dim JYO(10) As Integer
        Dim GKN, GSN, Gjn, GKp, GSp, Gjp As Integer
        Dim Kgo(10) As Integer
        Dim tl2(12) As Integer
        Dim tr2(12) As Integer
        Dim Kgo2(10) As Integer
        Dim Gato2(11) As Integer
        Dim Sa0, Sa4, Sa8, Sa3, Hit As Integer
        ' Yakusoku_Count and the three pair flags are reset here. Later in this routine the flags
        ' are only ever set to True.
        Yakusoku_Count = 0 '神殺カウント=0
        Kango_Ari = False
        Sigou_Ari = False
        Hankai_Ari = False
        YY(1) = 5
        YY(2) = 1
        YY(3) = 2
        YY(4) = 4
        YY(5) = 0
        '十二宮
        Gato2(0) = 9
        Gato2(1) = 0
        Gato2(2) = 6
        Gato2(3) = 1
        Gato2(4) = 2
        Gato2(5) = 5
        Gato2(6) = 3
        Gato2(7) = 4
        Gato2(8) = 6
        Gato2(9) = 7
        Gato2(10) = 8
        Gato2(11) = 5

        S1 = J(1)
        S2 = J(2)
        S3 = J(3)
        S4 = J(4)
        S5 = J(5)

        ' These are KK relation codes for the three branch pairs. The mHAKAI, mSIGO, mTUU and mGAI
        ' tests further down read them.
        KSN12 = KK(kp(1), kp(2))    '日月
        KSN23 = KK(kp(2), kp(3))    '月年
        KSN13 = KK(kp(1), kp(3))    '日年
        Datacheck = 0
        ' Datacheck is 1 only when a ten-year luck entry exists. DKo and DKp are still read at
        ' index DNumbers when it is 0.
        If DNumbers > 0 Then Datacheck = 1 'データがある？
        DaiKan = DKo(DNumbers)       'データから十干取り出し
        DaiSi = DKp(DNumbers)        'データから十二支取り出し

        '日干と大運干の関係
        Kigo = K10(ko(1), DaiKan)
        ' Example: a K10 result of 4 sets only Hajimekika. A result outside 0 to 9 sets none of
        ' the flags.
        If Kigo = 1 Or Kigo = 2 Then Hajimekino = -1    '木
        If Kigo = 3 Or Kigo = 4 Then Hajimekika = -1    '火
        If Kigo = 5 Or Kigo = 6 Then Hajimekiho = -1    '土
        If Kigo = 7 Or Kigo = 8 Then Hajimekisi = -1    '金
        If Kigo = 9 Or Kigo = 0 Then Hajimekigei = -1   '水

        ' Example: Nenkansi = 23 gives Go = 3 and Pa = 11.
        Go = Nenkansi Mod 10                '年の干支（旧暦)から干を抜く
        Pa = Nenkansi Mod 12                '年の干支（旧暦)から支を抜く

        '日干と年運の関係
        Kigo = K10(ko(1), Go)
        If Kigo = 1 Or Kigo = 2 Then Setuki = -1    '木
        If Kigo = 3 Or Kigo = 4 Then Setuka = -1    '火
        If Kigo = 5 Or Kigo = 6 Then Setuho = -1    '土
        If Kigo = 7 Or Kigo = 8 Then Setusi = -1    '金
        If Kigo = 9 Or Kigo = 0 Then Setugei = -1   '水

        ReDim Kgo(10)
        ' Kgo marks every value that appears among J(1) to J(5). The 破官格 test later requires that
        ' Kgo(5), Kgo(6), Kgo(8) and Kgo(0) are all unmarked.
        Kgo(S1) = 1
        Kgo(S2) = 1
        Kgo(S3) = 1
        Kgo(S4) = 1
        Kgo(S5) = 1

        KE = 7
        ' The loop visits the pairs (1,2), (1,3) and (2,3), and goso skips (2,2). A KK code of 1,
        ' 9, 10 or 19 sets Sigou_Ari, a code of 3 sets Hankai_Ari, and stems matched through
        ' KANGOAITE set Kango_Ari.
        For i = 1 To 2
            For Idx = 2 To 3
                If i = Idx Then GoTo goso
                KE = KK(kp(i), kp(Idx))
                If KE = 1 Or KE = 9 Or KE = 10 Or KE = 19 Then
                    Sigou_Ari = True
                ElseIf KE = 3 Then
                    Hankai_Ari = True
                End If
                '干合
                If ko(i) = KANGOAITE(ko(Idx)) Then Kango_Ari = True
goso:
            Next
        Next

        '五行配列
        GKN = GogKan(ko(1))
        GSN = GogKan(ko(2))
        Gjn = GogKan(ko(3))
        GKp = GogSi(kp(1))
        GSp = GogSi(kp(2))
        Gjp = GogSi(kp(3))

        Ngo = GogKan(ko(1))
        '日干の五行取得終

        ReDim tl(12), tr(12)
        ' These are counts, so a branch that appears twice in the day, month and year places gives
        ' 2.
        tl(kp(1)) += 1 : tl(kp(2)) += 1 : tl(kp(3)) += 1
        For Idx = 6 To 8
            ' Kyousei_Ari becomes -1 when any of J(6) to J(8) is above 9.
            If J(Idx) > 9 Then Kyousei_Ari = -1
        Next
        For Idx = 1 To 5
            Kigo = J(Idx)
            If Kigo = 1 Or Kigo = 2 Then Ki6 = -1
            If Kigo = 3 Or Kigo = 4 Then Ka6 = -1
            If Kigo = 5 Or Kigo = 6 Then Ho6 = -1
            If Kigo = 7 Or Kigo = 8 Then Si6 = -1
            If Kigo = 9 Or Kigo = 0 Then Gei6 = -1
        Next

        '従財格
        k = 0
        m = 0
        ' n is chosen so that it equals Ngo minus the wrapped Gato. Example: Ngo = 4 gives Gato =
        ' 6 - 5 = 1 and n = 3. The same pairing holds in every following section, so n and Gato
        ' must change together.
        If Ngo < 4 Then n = -2 Else n = 3

        GK = 0
        o = 0
        ' Gato wraps into the range 1 to 5 by subtracting 5 once.
        Gato = Ngo + 2  '   五行の合格処をセット
        If Gato > 5 Then Gato -= 5
        Hit = 0
        Call CHEC1(k, n, Hit)
        ' GKK and ZKK are cleared only here. Every later CCo1 and CHEC2 call starts from whatever
        ' the previous section left in them.
        GKK = ""
        ZKK = ""
        ' CCo1 runs only when the pair loop above found one of the Sigou_Ari or Hankai_Ari codes.
        If Sigou_Ari Or Hankai_Ari Then Call CCo1(Gato, GKK, ZKK)
        Call CHEC2(k, m, n, GK, Gato, o, GKK, ZKK)
        If k > 0 And m > 0 Then
            ' Each flag is 0 or -1, so this Or is 0 only when none is set. The ten-year test is
            ' tried first, and the year test only if it fails. Example: with these three flags at
            ' 0 and Hajimekigei = -1, code 502 is added.
            If (Kyousei_Ari Or Ki6 Or Gei6) = 0 Then
                If (Hajimekino Or Hajimekigei) <> 0 Then
                    Call Plus_d(502, "■従財格(破)")
                ElseIf (Setuki Or Setugei) <> 0 Then
                    Call Plus_d(503, "□従財格(破)")
                End If
            End If
        End If

        '従殺格・従官格
        If Ngo < 3 Then
            n = -3
        Else
            n = 2
        End If
        Gato = Ngo + 3
        If Gato > 5 Then Gato -= 5
        Hit = 0
        Call CHEC1(k, n, Hit)
        If Sigou_Ari Or Hankai_Ari Then Call CCo1(Gato, GKK, ZKK)
        Call CHEC2(k, m, n, GK, Gato, o, GKK, ZKK)
        If k > 0 And m > 0 Then
            ' The month branch goes through Gato2 to a stem. A K10 code of 7 against the day stem
            ' picks the 従殺格 labels, and any other code picks 従官格.
            If K10(ko(1), Gato2(kp(2))) = 7 Then
                If (Kyousei_Ari Or Ki6 Or Ka6) = 0 Then
                    If (Hajimekino Or Hajimekika) <> 0 Then
                        Call Plus_d(506, "■従殺格(破)")
                    ElseIf (Setuki Or Setuka) <> 0 Then
                        Call Plus_d(507, "□従殺格(破)")
                    End If
                End If
            Else
                If (Kyousei_Ari Or Ki6 Or Ka6) = 0 Then
                    If (Hajimekino Or Hajimekika) <> 0 Then
                        Call Plus_d(510, "■従官格(破)")
                    ElseIf (Setuki Or Setuka) <> 0 Then
                        Call Plus_d(511, "□従官格(破)")
                    End If
                End If
            End If
        End If

        '従生格
        If Ngo < 5 Then
            n = -1
        Else
            n = 4
        End If
        Gato = Ngo + 1
        If Gato > 5 Then Gato -= 5
        Hit = 0
        Call CHEC1(k, n, Hit)
        If Sigou_Ari Or Hankai_Ari Then Call CCo1(Gato, GKK, ZKK)
        Call CHEC2(k, m, n, GK, Gato, o, GKK, ZKK)
        If k > 0 And m > 0 Then
            If (Kyousei_Ari Or Ki6 Or Si6 Or Gei6) = 0 Then
                If (Hajimekino Or Hajimekisi Or Hajimekigei) <> 0 Then
                    Call Plus_d(514, "■従生格(破)")
                ElseIf (Setuki Or Setusi Or Setugei) <> 0 Then
                    Call Plus_d(515, "□従生格(破)")
                End If
            End If
        End If

        '従生財格
        If Ngo > 3 Then n = 3 Else n = -2
        ' GK is set so that it equals Ngo minus Ngo + 1 wrapped into 1 to 5. Example: Ngo = 5
        ' gives 5 - 1 = 4. CHEC3 receives it.
        If Ngo > 4 Then GK = 4 Else GK = -1

        Hit = 0
        Call CHEC3(k, m, n, GK, Hit)

        Gato = Ngo + 2
        If Gato > 5 Then Gato -= 5
        If Sigou_Ari Or Hankai_Ari Then Call CCo1(Gato, GKK, ZKK)
        ' GK is zeroed for this CHEC2 call and restored in the fallback below, which calls CHEC2
        ' with the original value.
        GK = 0
        Call CHEC2(k, m, n, GK, Gato, o, GKK, ZKK)

        ' The fallback runs when CHEC3 and CHEC2 did not leave both k and m positive. It sets o =
        ' -1, and o keeps that value until the next section resets it to 0.
        If k = 0 Or m = 0 Then
            o = -1
            Hit = 0
            Call CHEC1(k, n, Hit)
            If Ngo > 4 Then GK = 4 Else GK = -1
            If Sigou_Ari Or Hankai_Ari Then Call CCo1(Gato, GKK, ZKK)
            Call CHEC2(k, m, n, GK, Gato, o, GKK, ZKK)
        End If

        If k > 0 And m > 0 Then
            If (Kyousei_Ari Or Ki6 Or Gei6) = 0 Then
                If (Hajimekino Or Hajimekigei) <> 0 Then
                    Call Plus_d(518, "■従生財格(破)")
                ElseIf (Setuki Or Setugei) <> 0 Then
                    Call Plus_d(519, "□従生財格(破)")
                End If
            End If
        End If

        '殺印相生格・官印相生格
        If Ngo < 3 Then n = -3 Else n = 2
        ' GK equals Ngo minus Ngo + 4 wrapped. Example: Ngo = 1 gives -4, and Ngo = 3 gives 3 - 2
        ' = 1.
        If Ngo < 2 Then GK = -4 Else GK = 1
        Hit = 0
        Call CHEC3(k, m, n, GK, Hit)

        Gato = Ngo + 3
        If Gato > 5 Then Gato -= 5

        o = 0
        If Sigou_Ari Or Hankai_Ari Then Call CCo1(Gato, GKK, ZKK)
        GK = 0
        ' CHEC2 is skipped when CHEC3 left k at 0. The fallback then retries with o = 1 and GK
        ' restored.
        If k > 0 Then
            Call CHEC2(k, m, n, GK, Gato, o, GKK, ZKK)
        End If
        If k = 0 Or m = 0 Then
            If Ngo < 2 Then GK = -4 Else GK = 1
            o = 1
            Hit = 0
            Call CHEC1(k, n, Hit)
            If Sigou_Ari Or Hankai_Ari Then Call CCo1(Gato, GKK, ZKK)
            Call CHEC2(k, m, n, GK, Gato, o, GKK, ZKK)
        End If
        If k > 0 And m > 0 Then
            If K10(ko(1), Gato2(kp(2))) = 7 Then '官殺
                If (Kyousei_Ari Or Ki6 Or Ka6 Or Ho6) = 0 Then
                    If (Hajimekino Or Hajimekika Or Hajimekiho) <> 0 Then
                        Call Plus_d(526, "■殺印相生格(破)")
                    ElseIf (Setuki Or Setuka Or Setuho) <> 0 Then
                        Call Plus_d(527, "□殺印相生格(破)")
                    End If
                End If
            Else
                If (Kyousei_Ari Or Ki6 Or Ka6 Or Ho6) = 0 Then
                    If (Hajimekino Or Hajimekika Or Hajimekiho) <> 0 Then
                        Call Plus_d(522, "■官印相生格(破)")
                    ElseIf (Setuki Or Setuka Or Setuho) <> 0 Then
                        Call Plus_d(523, "□官印相生格(破)")
                    End If
                End If
            End If
        End If

        Ngo = GKN
        KangoYakusoku_Seiritu = False
        ' Rows 1, 2, 4 and 5 of SSA each hold three branch indices. Row 3 stays at 0, and the scan
        ' below skips i = 3.
        ReDim SSA(5, 2)
        SSA(1, 0) = 0
        SSA(1, 1) = 3
        SSA(1, 2) = 4
        SSA(2, 0) = 8
        SSA(2, 1) = 7
        SSA(2, 2) = 6
        SSA(4, 0) = 6
        SSA(4, 1) = 9
        SSA(4, 2) = 10
        SSA(5, 0) = 2
        SSA(5, 1) = 1
        SSA(5, 2) = 0
        KE = 0
        m = 0
        k = 0
        For i = 0 To 3
            ' Each pass tests a triad i*3, i*3+4, i*3+8 (mod 12), with Sa3 = i*3+3 as a helper.
            ' Example: i = 1 gives 3, 7, 11 and Sa3 = 6. A match is either two triad members
            ' present with counts summing to 3, or two members plus Sa3 each present once. The
            ' first match exits the loop.
            Sa0 = 0 + i * 3 : Sa4 = 4 + i * 3 : Sa8 = 8 + i * 3 : Sa3 = 3 + i * 3
            Sa4 = Sa4 Mod 12 : Sa8 = Sa8 Mod 12 : Sa3 = Sa3 Mod 12
            If tl(Sa0) > 0 And tl(Sa4) > 0 And tl(Sa0) + tl(Sa4) = 3 Or _
               tl(Sa0) = 1 And tl(Sa4) = 1 And tl(Sa3) = 1 Then
                KE = i + 1 : m = 3 : Exit For
            End If
            If tl(Sa0) > 0 And tl(Sa8) > 0 And tl(Sa0) + tl(Sa8) = 3 Or _
               tl(Sa0) = 1 And tl(Sa8) = 1 And tl(Sa3) = 1 Then
                KE = i + 1 : m = 3 : Exit For
            End If
            If tl(Sa4) > 0 And tl(Sa8) > 0 And tl(Sa4) + tl(Sa8) = 3 Or _
               tl(Sa4) = 1 And tl(Sa8) = 1 And tl(Sa3) = 1 Then
                KE = i + 1 : m = 3 : Exit For
            End If
        Next
        ' This maps the loop's i + 1 values of 1, 2, 3, 4 onto 1, 2, 4, 5. KE = 3 never comes from
        ' this loop; it comes only from the branch 2, 5, 8, 11 tests further down.
        If KE > 2 Then KE += 1
        ' Sango_No overrides the scan with m = 3. Sani_No is applied afterwards, so when both are
        ' set it wins with m = 4.
        Select Case Sango_No
            Case 2 : KE = 5 : m = 3
            Case 3 : KE = 4 : m = 3
            Case 4 : KE = 2 : m = 3
            Case 1 : KE = 1 : m = 3
        End Select
        Select Case Sani_No
            Case 1 : KE = 5 : m = 4
            Case 2 : KE = 1 : m = 4
            Case 3 : KE = 2 : m = 4
            Case 4 : KE = 4 : m = 4
        End Select

        If KE = 0 Then
            For i = 1 To 5
                If i = 3 Then GoTo NEXT_J_SSA

                ' Rows are checked without exiting, so the last matching row sets KE. Example for
                ' row 1: if tl(3) + tl(4) = 3, then m = 1 and KE = 1.
                If tl(SSA(i, 1)) + tl(SSA(i, 2)) = 3 Then
                    m = 1 : KE = i
                ElseIf tl(SSA(i, 1)) > 0 And tl(SSA(i, 0)) + tl(SSA(i, 1)) = 3 Or _
                       tl(SSA(i, 0)) = 1 And tl(SSA(i, 1)) = 1 And tl(SSA(i, 2)) = 1 Then
                    m = 2 : KE = i
                End If
NEXT_J_SSA:
            Next
        End If

        ' These tests run whatever KE already holds, so each match overrides the earlier ones. The
        ' last block that matches decides KE and m.
        If tl(2) + tl(5) + tl(8) + tl(11) = 3 Then
            KE = 3 : m = 1
        ElseIf tl(4) > 0 And tl(11) > 0 And tl(1) + tl(3) + tl(6) + tl(7) + tl(9) + tl(10) + tl(0) = 0 Then
            KE = 3 : m = 2
        ElseIf tl(5) > 0 And tl(10) > 0 And tl(1) + tl(3) + tl(4) + tl(6) + tl(7) + tl(9) + tl(0) = 0 Then
            KE = 3 : m = 2
        End If

        If tl(3) = 1 And tl(7) = 1 And tl(8) = 1 Or _
           tl(7) = 1 And tl(8) = 1 And tl(11) = 1 Then
            KE = 2 : m = 2
        End If

        If tl(1) = 1 And tl(2) = 1 And tl(5) = 1 Then
            m = 2 : KE = 5
        ElseIf tl(1) = 1 And tl(2) = 1 And tl(9) = 1 Then
            m = 2 : KE = 5
        End If

        ' KangoNo is still 0 at this point, so both arms copy KE and m whenever KE > 0. When KE =
        ' 0, Gkdo takes m only if GKN is also 0.
        If GKN = KE And KangoNo = 0 Then
            KangoNo = KE
            Gkdo = m
        ElseIf KE > 0 And KangoNo = 0 Then
            KangoNo = KE
            Gkdo = m
        End If

        ReDim tl2(12)
        ' tl2 is cleared and recounted from the three chart branches. The 子午双包格 test reads these
        ' counts later.
        tl2(kp(1)) += 1 : tl2(kp(2)) += 1 : tl2(kp(3)) += 1

        '井蘭斜格(叉格)
        Nenkan = 0
        If KangoNo = 5 Then
            If ko(1) = 5 And (kp(1) = 1 Or kp(1) = 5 Or kp(1) = 9) And Gkdo <> 2 And Gkdo <> 4 Then
            ElseIf ko(1) = 7 And (kp(1) = 1 Or kp(1) = 5 Or kp(1) = 9) And Gkdo <> 2 Then
                For i = 1 To 3
                    Keko = KK(kp(i), Pa)

                    If Keko = 4 Or Keko = 7 Or Keko = 16 Or Keko = 18 Then Nenkan = 2 : Exit For
                Next
                If Datacheck > 0 Then
                    For i = 1 To 3
                        Kigo = KK(kp(i), DaiSi)
                        If Kigo = 4 Or Kigo = 7 Or Kigo = 16 Or Kigo = 18 Then KE = 1 : Exit For
                    Next
                End If
                If KE = 1 Then
                    Call Plus_d(547, "■井蘭斜格(叉格)")
                ElseIf Nenkan = 2 Then
                    Call Plus_d(548, "□井蘭斜格(叉格)")
                End If
            End If
        End If

        k = 1
        m = 1
        Ngo = GKN

        Kgo(S2) = 1
        Kgo(S3) = 1
        Kgo(S4) = 1
        Kgo(S5) = 1

        ' Zouk is 0 when kan(1) is 11 or 12, or when the month or year branch equals either Kubou
        ' entry.
        Zouk = 1 : If kan(1) = 11 Or kan(1) = 12 Or Kubou(0) = kp(2) Or Kubou(0) = kp(3) Or Kubou(1) = kp(2) Or Kubou(1) = kp(3) Then Zouk = 0


        Select Case S1
            Case 3
                If K12(ko(5), kp(2)) = 11 Then
                    If K12(ko(5), DaiSi) = 6 And Datacheck > 0 Then
                        Call Plus_d(555, "■食禄入墓格")
                    ElseIf K12(ko(5), Pa) = 6 Then
                        Call Plus_d(556, "□食禄入墓格")
                    End If
                End If
            Case 5
                Kawari = 1
                Kigo = 0
                Keko = 0
                ' A 5 or 6 among J(2) to J(5) clears Zouk, and a 1 or 2 sets Kigo. Keko then also
                ' needs a ten-year entry and a K10 code of 7 or 8 for the ten-year stem. Plus_d is
                ' called only if Kawari is still 1.
                For Idx = 2 To 5
                    If J(Idx) = 5 Or J(Idx) = 6 Then
                        Zouk = 0
                    ElseIf J(Idx) = 1 Or J(Idx) = 2 Then
                        Kigo = 1
                    End If
                Next

                If Zouk = 0 Then Kawari = 0

                If mHAKAI(KSN12) Or mHAKAI(KSN23) Or mGETSI(kp(1), kp(2), kp(3)) = 0 Then Kawari = 0
                If Kigo = 1 And Datacheck > 0 And (K10(ko(1), DaiKan) = 7 Or K10(ko(1), DaiKan) = 8) Then Keko = 1
                If Kawari = 1 And Kigo = 0 Then Exit Select
                If Kawari = 1 And Keko = 1 Then Call Plus_d(572, "■偏気財星格")

            Case 6
                Kawari = 1
                Kigo = 0
                Keko = 0
                For Idx = 2 To 5
                    If J(Idx) = 5 Or J(Idx) = 6 Then
                        Zouk = 0
                    ElseIf J(Idx) = 1 Or J(Idx) = 2 Then
                        Kigo = 1  '食傷
                    End If
                Next
                If Zouk = 0 Then Kawari = 0

                If mHAKAI(KSN12) Or mHAKAI(KSN23) Or mGETSI(kp(1), kp(2), kp(3)) = 0 Then Kawari = 0
                If Kigo = 1 And Datacheck > 0 And (K10(ko(1), DaiKan) = 7 Or K10(ko(1), DaiKan) = 8) Then Keko = 1
                If Kawari = 1 And Kigo = 0 Then Exit Select
                If Kawari = 1 And Keko = 1 Then Call Plus_d(570, "■正気財星格")

        End Select

        '時墓格
        BoFlg = True
        If Datacheck > 0 Then
            ' Only the first group whose presence and exclusion tests pass is checked against
            ' DaiSi. If DaiSi fails there, no later group is tried, BoFlg stays True, and the year
            ' test runs.
            If (kp(1) = 8 Or kp(2) = 8 Or kp(3) = 8) And kp(2) <> 0 And kp(2) <> 4 And kp(3) <> 0 And kp(3) <> 4 And kp(1) <> 0 And kp(1) <> 4 And kp(1) <> 7 And kp(2) <> 7 And kp(3) <> 7 Then
                If DaiSi = 2 Or DaiSi = 11 Then Call Plus_d(573, "■時墓格") : BoFlg = False
            ElseIf (kp(1) = 2 Or kp(2) = 2 Or kp(3) = 2) And kp(2) <> 6 And kp(2) <> 10 And kp(3) <> 6 And kp(3) <> 10 And kp(1) <> 6 And kp(1) <> 10 And kp(1) <> 1 And kp(2) <> 1 And kp(3) <> 1 Then
                If DaiSi = 8 Or DaiSi = 11 Then Call Plus_d(573, "■時墓格") : BoFlg = False
            ElseIf (kp(1) = 5 Or kp(2) = 5 Or kp(3) = 5) And kp(2) <> 1 And kp(2) <> 9 And kp(3) <> 1 And kp(3) <> 9 And kp(1) <> 1 And kp(1) <> 9 And kp(1) <> 10 And kp(2) <> 10 And kp(3) <> 10 Then
                If DaiSi = 5 Or DaiSi = 11 Then Call Plus_d(573, "■時墓格") : BoFlg = False
            ElseIf (kp(1) = 11 Or kp(2) = 11 Or kp(3) = 11) And kp(2) <> 3 And kp(2) <> 7 And kp(3) <> 3 And kp(3) <> 7 And kp(1) <> 3 And kp(1) <> 7 And kp(1) <> 10 And kp(2) <> 4 And kp(3) <> 4 Then
                If DaiSi = 5 Or DaiSi = 8 Then Call Plus_d(573, "■時墓格") : BoFlg = False
            End If
        End If
        If BoFlg Then
            ' These are the same four groups as above, with the year branch Pa in place of DaiSi
            ' and code 574 in place of 573.
            If (kp(1) = 8 Or kp(2) = 8 Or kp(3) = 8) And kp(2) <> 0 And kp(2) <> 4 And kp(3) <> 0 And kp(3) <> 4 And kp(1) <> 0 And kp(1) <> 4 And kp(1) <> 7 And kp(2) <> 7 And kp(3) <> 7 Then
                If Pa = 2 Or Pa = 11 Then Call Plus_d(574, "□時墓格")
            ElseIf (kp(1) = 2 Or kp(2) = 2 Or kp(3) = 2) And kp(2) <> 6 And kp(2) <> 10 And kp(3) <> 6 And kp(3) <> 10 And kp(1) <> 6 And kp(1) <> 10 And kp(1) <> 1 And kp(2) <> 1 And kp(3) <> 1 Then
                If Pa = 8 Or Pa = 11 Then Call Plus_d(574, "□時墓格")
            ElseIf (kp(1) = 5 Or kp(2) = 5 Or kp(3) = 5) And kp(2) <> 1 And kp(2) <> 9 And kp(3) <> 1 And kp(3) <> 9 And kp(1) <> 1 And kp(1) <> 9 And kp(1) <> 10 And kp(2) <> 10 And kp(3) <> 10 Then
                If Pa = 5 Or Pa = 11 Then Call Plus_d(574, "□時墓格")
            ElseIf (kp(1) = 11 Or kp(2) = 11 Or kp(3) = 11) And kp(2) <> 3 And kp(2) <> 7 And kp(3) <> 3 And kp(3) <> 7 And kp(1) <> 3 And kp(1) <> 7 And kp(1) <> 10 And kp(2) <> 4 And kp(3) <> 4 Then
                If Pa = 5 Or Pa = 8 Then
                    Call Plus_d(574, "□時墓格")
                End If

            End If
        End If

        ReDim tl(12), tr(12)
        ' From here tl and tr hold 0/1 flags. tl adds the ten-year branch when a ten-year entry
        ' exists, and tr adds the year branch.
        tl(kp(1)) = 1 : tl(kp(2)) = 1 : tl(kp(3)) = 1
        tr(kp(1)) = 1 : tr(kp(2)) = 1 : tr(kp(3)) = 1

        If Datacheck > 0 Then tl(DaiSi) = 1
        tr(Pa) = 1

        '福徳秀気格
        If ko(1) Mod 2 = 0 Then
            ' ko(1) is even here, so ko(1) / 2 is exact. Example: ko(1) = 4 selects Gogyo(2) and
            ' gives code 585 for ■ or 590 for □. When Sango_No is 3, only ko(1) = 8 adds anything.
            If Sango_No = 3 Then
                If DaiSi = 3 And ko(1) = 8 Then
                    Call Plus_d(576, "■福徳秀気格―陰" & Gogyo(CInt(ko(1) / 2)) & "格(天乙貴人)")
                ElseIf Pa = 3 And ko(1) = 8 Then
                    Call Plus_d(577, "□福徳秀気格―陰" & Gogyo(CInt(ko(1) / 2)) & "格(天乙貴人)")
                ElseIf ko(1) = 0 And kp(2) = 6 Then
                    '甲子
                End If
            Else
                If tl(2) = 1 And tl(6) = 1 And tl(10) = 1 Then
                    Call Plus_d(CInt(583 + ko(1) / 2), "■福徳秀気格―陰" & Gogyo(CInt(ko(1) / 2)) & "格")
                ElseIf tr(2) = 1 And tr(6) = 1 And tr(10) = 1 Then
                    Call Plus_d(CInt(588 + ko(1) / 2), "□福徳秀気格―陰" & Gogyo(CInt(ko(1) / 2)) & "格")
                End If
            End If
        End If

        ReDim tl(12)
        ' tl goes back to counts of the three chart branches.
        tl(kp(1)) = tl(kp(1)) + 1 : tl(kp(2)) = tl(kp(2)) + 1 : tl(kp(3)) = tl(kp(3)) + 1

        If ko(1) = 1 Then
            If tl(0) <> 3 Then
                '六甲印徳格
                tl(DaiSi) = tl(DaiSi) + 1
                If tl(0) = 2 And Pa = 0 Then Call Plus_d(594, "□六甲印徳格")
            End If
        End If
        If ko(1) = 1 And kp(2) = 0 Then
            ' tl may already include the ten-year branch from the block above. The counts for
            ' branches 2, 6 and 10 must each end at exactly 1.
            tl(Pa) = tl(Pa) + 1
            If tl(2) = 1 And tl(6) = 1 And tl(10) = 1 Then Call Plus_d(595, "□六甲趨乾格")
        End If

        '破官格

        If Kgo(5) = 0 And Kgo(6) = 0 And Kgo(8) = 0 And Kgo(0) = 0 Then
            ' This needs some branch pair that passes mHA and some pair that passes mGAI. The
            ' ten-year or year branch must then pass both mSIGO and mSANGO against a chart branch.
            If (mHA(KSN12) Or mHA(KSN23) Or mHA(KSN13)) And (mGAI(KSN12) Or mGAI(KSN23) Or mGAI(KSN13)) Then
                If Datacheck > 0 And (mSIGO(KK(kp(1), DaiSi)) Or mSIGO(KK(kp(2), DaiSi)) Or mSIGO(KK(kp(3), DaiSi))) And _
                        (mSANGO(KK(kp(1), DaiSi)) Or mSANGO(KK(kp(2), DaiSi)) Or mSANGO(KK(kp(3), DaiSi))) Then
                    Call Plus_d(597, "■破官格")
                ElseIf (mSIGO(KK(kp(1), Pa)) Or mSIGO(KK(kp(2), Pa)) Or mSIGO(KK(kp(3), Pa))) And _
                        (mSANGO(KK(kp(1), Pa)) Or mSANGO(KK(kp(2), Pa)) Or mSANGO(KK(kp(3), Pa))) Then
                    Call Plus_d(598, "□破官格")
                End If
            End If
        End If

        '冲禄格
        If Not (J(6) = 11) And Not (J(7) = 11) And Not (J(8) = 11) Then
            If J(6) = 1 And J(7) = 1 Then
                ' The excluded codes are exactly those that set Sigou_Ari or Hankai_Ari in the
                ' pair loop. When J(6) and J(7) are both 1, the 下 variant below is never tried.
                If Not (KSN12 = 1) And Not (KSN12 = 3) And Not (KSN12 = 9) And Not (KSN12 = 10) And Not (KSN12 = 19) Then
                    If K12(ko(1), DaiSi) = 11 And Datacheck > 0 Then
                        Call Plus_d(599, "■冲禄格(破)")
                    ElseIf K12(ko(1), Pa) = 11 Then
                        Call Plus_d(600, "□冲禄格(破)")
                    End If
                End If
            ElseIf J(6) = 1 And J(8) = 1 Or J(7) = 1 And J(8) = 1 Then
                If K12(ko(1), DaiSi) = 11 And Datacheck > 0 Then
                    Call Plus_d(602, "■冲禄下格(破)")
                ElseIf K12(ko(1), Pa) = 11 Then
                    Call Plus_d(603, "□冲禄下格(破)")
                End If
            End If
        End If

        '生処集生

        If (J(5) = 0 And K12(ko(3), kp(1)) > 6 Or S4 = 0 And K12(ko(2), kp(1)) > 6) And K12(ko(1), kp(1)) = 9 Then
            If Datacheck > 0 And (KANGOAITE(ko(1)) = DaiKan Or mTUU(KK(kp(1), DaiSi))) Then
                Call Plus_d(605, "■生処集生(破)")
            ElseIf KANGOAITE(ko(1)) = Go Or mTUU(KK(kp(1), Pa)) Then
                Call Plus_d(606, "□生処集生(破)")
            End If
        End If

        '八専禄旺格
        Kawari = 1
        ' Kawari survives only for kan(1) values 51, 52, 57 or 58, with neither the month nor the
        ' year branch equal to a Kubou entry and no pair passing mHAKAI.
        If Not (kan(1) = 51) And Not (kan(1) = 52) And Not (kan(1) = 57) And Not (kan(1) = 58) Then Kawari = 0
        If kp(2) = Kubou(0) Or kp(2) = Kubou(1) Or kp(3) = Kubou(0) Or kp(3) = Kubou(1) Then Kawari = 0
        If mHAKAI(KSN12) Or mHAKAI(KSN23) Or mHAKAI(KSN13) Then Kawari = 0
        If Kawari = 1 Then
            If Datacheck > 0 And (K10(ko(1), DaiKan) = 5 Or K10(ko(1), DaiKan) = 6) And DaiSi <> Kubou(0) And DaiSi <> Kubou(1) And _
                mHAKAI(KK(kp(1), DaiSi)) = 0 And mHAKAI(KK(kp(2), DaiSi)) = 0 And mHAKAI(KK(kp(3), DaiSi)) = 0 Then
                Call Plus_d(608, "■八専禄旺格(専禄運格)")
            ElseIf (K10(ko(1), Go) = 5 Or K10(ko(1), Go) = 6) And Pa <> Kubou(0) And Pa <> Kubou(1) And _
                mHAKAI(KK(kp(1), Pa)) = 0 And mHAKAI(KK(kp(2), Pa)) = 0 And mHAKAI(KK(kp(3), Pa)) = 0 Then

                Call Plus_d(609, "□八専禄旺格(専禄運格)")
            ElseIf Datacheck > 0 And (KANGOAITE(ko(1)) = DaiKan And mGAI(KK(kp(1), DaiSi)) Or mTUU(KK(kp(1), DaiSi)) Or GogKan(ko(1)) = GogKan(DaiKan)) Then
                Call Plus_d(610, "■八専禄旺格(破)")
            ElseIf KANGOAITE(ko(1)) = Go And mGAI(KK(kp(1), Pa)) Or mTUU(KK(kp(1), Pa)) Or GogKan(ko(1)) = GogKan(Go) Then
                Call Plus_d(611, "□八専禄旺格(破)")
            End If
        End If

        '専食(印)合禄格
        If kan(2) = 57 Then
            Kigo = 0
            ' Kigo becomes -1 when the month branch is a Kubou entry or a pair passes mHAKAI. It
            ' only decides the jump to NEXT_a63.
            If kp(2) = Kubou(0) Or kp(2) = Kubou(1) Or mHAKAI(KSN12) Or mHAKAI(KSN23) Then Kigo = -1
            Chk1 = 0
            If DaiSi = 3 Or DaiSi = 6 Or DaiSi = 0 Then Chk1 = -1
            Chk2 = 0
            If Pa = 3 Or Pa = 6 Or Pa = 0 Then Chk2 = -1

            If ko(1) = 5 Then                           '十干 5:戊
                ' Datacheck is 0 or 1 and the bracket is 0 or -1, so the bitwise And is nonzero
                ' exactly when data exists and the bracket holds.
                If Datacheck And (Chk1 Or DaiSi = 4 Or DaiKan = 1 Or DaiKan = 2 Or DaiKan = 3) Then
                    Call Plus_d(614, "■専食合禄格(破)")
                ElseIf Chk2 Or Pa = 4 Or Go = 1 Or Go = 2 Or Go = 3 Then
                    Call Plus_d(615, "□専食合禄格(破)")
                ElseIf Kigo Then
                    GoTo NEXT_a63
                End If

            ElseIf ko(1) = 0 Then                       '十干 0:癸

                If Datacheck And (Chk1 Or DaiKan = 3 Or DaiKan = 4 Or DaiKan = 5 Or DaiKan = 6) Then
                    Call Plus_d(617, "■専印合禄格(破)")
                ElseIf Chk2 Or Go = 3 Or Go = 4 Or Go = 5 Or Go = 6 Then
                    Call Plus_d(618, "□専印合禄格(破)")
                ElseIf Kigo Then
                    GoTo NEXT_a63
                End If
            End If
        End If

NEXT_a63:
        '干合支刑格
        Kigo = KK(kp(1), Pa)
        Keko = KK(kp(1), DaiSi)      '大運支

        ' When the month or year stem pairs with the day stem under these branch relations, the
        ' empty branches end the chain and nothing is added.
        If ko(2) = KANGOAITE(ko(1)) And (KSN12 = 2 Or KSN12 > 6 And KSN12 < 21 And Not (KSN12 = 9)) Then
        ElseIf ko(3) = KANGOAITE(ko(1)) And (KSN13 = 2 Or KSN13 > 6 And KSN13 < 21 And Not (KSN13 = 9)) Then
        ElseIf DaiKan = KANGOAITE(ko(1)) And Datacheck > 0 And (Keko = 2 Or Keko > 6 And Keko < 21 And Not (Keko = 9)) Then
            Call Plus_d(622, "■干合支刑格")
        ElseIf Go = KANGOAITE(ko(1)) And (Kigo = 2 Or Kigo > 6 And Kigo < 21 And Not (Kigo = 9)) Then
            Call Plus_d(623, "□干合支刑格")
        End If

        '子午双包格(破)
        If tl2(1) > 0 And tl2(7) > 0 And tl2(1) + tl2(7) = 3 Then
        ElseIf tl2(1) = 1 And tl2(7) = 1 And (DaiSi = 1 Or DaiSi = 7) Or (tl2(1) > 1 And DaiSi = 7 Or tl2(7) > 1 And DaiSi = 1) Then
            ' If branches 1 and 7 fill all three chart places between them, nothing is added.
            ' Otherwise the decade or year branch must supply a 1 or 7 to pair with the chart, or
            ' supply the opposite branch to a doubled one.
            Call Plus_d(625, "■子午双包格")
        ElseIf tl2(1) = 1 And tl2(7) = 1 And (Pa = 1 Or Pa = 7) Or (tl2(1) > 1 And Pa = 7 Or tl2(7) > 1 And Pa = 1) Then  '月
            Call Plus_d(626, "□子午双包格")
        End If

        ' Str puts a space before each non-negative number, so kp = 2, 3, 8 gives " 2- 3- 8-". The
        ' search for " 1-" therefore cannot match inside " 11-".
        GSB = Str(kp(1)) & "-" & Str(kp(2)) & "-" & Str(kp(3)) & "-"
        '干支双連格(破)
        Keko = 0
        ' Keko marks a branch pair that passes mSIGO and has equal stem elements, while the
        ' remaining pair listed passes neither mTUU nor mGAI. Kigo and Keko are then reused for
        ' the ten-year and year relations.
        If mSIGO(KSN12) And GKN = GSN And mTUU(KSN23) = 0 And mGAI(KSN23) = 0 Then
            Keko = 1
        ElseIf mSIGO(KSN13) And GKN = Gjn And mTUU(KSN12) = 0 And mGAI(KSN12) = 0 Then
            Keko = 1
        ElseIf mSIGO(KSN23) And GSN = Gjn And mTUU(KSN12) = 0 And mGAI(KSN12) = 0 Then
            Keko = 1
        End If
        If Keko = 1 Then
            Kigo = KK(kp(1), DaiSi)
            Keko = KK(kp(1), Pa)
            If Datacheck > 0 And (mTUU(Kigo) Or mGAI(Kigo)) Then
                Call Plus_d(627, "■干支双連格(破)")
            ElseIf mTUU(Keko) Or mGAI(Keko) Then
                Call Plus_d(628, "□干支双連格(破)")
            End If
        End If
        '壬騎竜背格
        If kan(1) = 29 Then
            ' When both the month and year branches are 5, nothing is added.
            If kp(2) = 5 And kp(3) = 5 Then
            ElseIf kp(2) = 5 Or kp(3) = 5 Then
                If DaiSi = 5 Then
                    Call Plus_d(631, "■壬騎竜背格(三奇格)")
                ElseIf Pa = 5 Then
                    Call Plus_d(632, "□壬騎竜背格(三奇格)")
                End If
            Else
                If DaiSi = 5 Then
                    Call Plus_d(634, "■壬騎竜背格")
                ElseIf Pa = 5 Then
                    Call Plus_d(635, "□壬騎竜背格")
                End If
            End If
        End If

        '丑逢巳格
        If kan(1) = 50 Or kan(1) = 38 Then
            ' A 6 in the month or year branch ends the chain and adds nothing.
            If kp(2) = 6 Or kp(3) = 6 Then
            ElseIf DaiSi = 6 Then
                Call Plus_d(637, "■丑逢巳格")
            ElseIf Pa = 6 Then
                Call Plus_d(638, "□丑逢巳格")
            End If
        End If
        '虎午奔巳格
        If (ko(1) = 8 Or ko(1) = 0) And InStr(GSB, " 6-") = 0 And InStr(GSB, " 2-") > 0 And InStr(GSB, " 3-") > 0 Then
            If GogSi(DaiSi) = 2 Then
                Call Plus_d(645, "■虎午奔巳格")
            ElseIf GogSi(Pa) = 2 Then
                Call Plus_d(646, "□虎午奔巳格")
            End If
        End If
        ' ReDim to 11 gives indices 0 to 11. tl2 adds the ten-year branch, when a decade is read,
        ' and tr2 the yearly branch to the chart, as 0 or 1 flags.
        ReDim tl2(11), tr2(11)
        tl2(kp(1)) = 1 : tl2(kp(2)) = 1 : tl2(kp(3)) = 1
        tr2(kp(1)) = 1 : tr2(kp(2)) = 1 : tr2(kp(3)) = 1
        If Datacheck > 0 Then tl2(DaiSi) = 1
        tr2(Pa) = 1
        '四生格
        If tl2(0) = 1 And tl2(3) = 1 And tl2(6) = 1 And tl2(9) = 1 And Datacheck > 0 Then
            ' tl2 and tr2 hold at most three chart branches plus one added branch. A set of four
            ' therefore needs three distinct chart branches, with the added branch supplying the
            ' fourth.
            Call Plus_d(655, "■四生格")
        ElseIf tr2(0) = 1 And tr2(3) = 1 And tr2(6) = 1 And tr2(9) = 1 Then
            Call Plus_d(656, "□四生格")

        ElseIf tl2(2) = 1 And tl2(5) = 1 And tl2(8) = 1 And tl2(11) = 1 Then
            ' Datacheck sits in the same And, so without a ten-year entry this falls through to
            ' the 四鎮貴格 label.
            If GogKan(ko(1)) <> 3 And GogKan(ko(2)) <> 3 And GogKan(ko(3)) <> 3 And GogKan(DaiKan) <> 3 And Datacheck > 0 Then
                Call Plus_d(657, "■四貴格")
            Else
                Call Plus_d(658, "■四鎮貴格")
            End If

        ElseIf tr2(2) = 1 And tr2(5) = 1 And tr2(8) = 1 And tr2(11) = 1 Then
            If GogKan(ko(1)) <> 3 And GogKan(ko(2)) <> 3 And GogKan(ko(3)) <> 3 And GogKan(Go) <> 3 Then
                Call Plus_d(659, "□四貴格")
            Else
                Call Plus_d(660, "□四鎮貴格")
            End If
        ElseIf tl2(1) = 1 And tl2(4) = 1 And tl2(7) = 1 And tl2(10) = 1 Then
            Call Plus_d(661, "■四正格")
        ElseIf tr2(1) = 1 And tr2(4) = 1 And tr2(7) = 1 And tr2(10) = 1 Then
            Call Plus_d(662, "□四正格")
        End If
        '墓殺格(侠殺持丘格)
        If K10(ko(1), ko(2)) = 7 And GSp = 3 And (K10(ko(1), ko(3)) = 7 And Gjp = 3) Then
        ElseIf K10(ko(1), ko(2)) = 7 And GSp = 3 Or K10(ko(1), ko(3)) = 7 And Gjp = 3 Then
            ' This is reached when exactly one of the month or year pillars has K10 code 7 with
            ' branch element 3. When both do, the empty arm above ends the chain.
            If Datacheck > 0 And K10(ko(1), DaiKan) = 7 And GogSi(DaiSi) = 3 Then
                Call Plus_d(649, "■墓殺格(侠殺持丘格)")
            ElseIf K10(ko(1), Go) = 7 And GogSi(Pa) = 3 Then
                Call Plus_d(650, "□墓殺格(侠殺持丘格)")
            End If
        End If
        '白虎持旺格
        If S3 = 8 And K12(Zoukan(kp(1), ZoukanIchi(1)), kp(2)) = 11 Then '白虎
            ' Kigo and Keko are the relations of the day branch to the ten-year and year branches.
            ' A match on mGAI, mKEI or mTUU adds the ■ or □ label.
            Kigo = KK(kp(1), DaiSi)
            Keko = KK(kp(1), Pa)
            If (mGAI(Kigo) Or mKEI(Kigo) Or mTUU(Kigo)) And Datacheck > 0 Then
                Call Plus_d(652, "■白虎持旺格(破)")
            ElseIf mGAI(Keko) Or mKEI(Keko) Or mTUU(Keko) Then
                Call Plus_d(653, "□白虎持旺格(破)")
            End If
        End If
        '雑気財官印格
        JYO_Sw = -1
        ' JYO_Sw starts at -1 so that it works as a bitwise True in the test below. A failed
        ' mGETSI or a month branch equal to a Kubou entry sets it to 0.
        If mGETSI(kp(1), kp(2), kp(3)) = 0 Or Kubou(0) = kp(2) Or Kubou(1) = kp(2) Then JYO_Sw = 0
        If GogSi(kp(2)) = 3 And JYO_Sw Then
            Chk2 = 0
            Chk1 = 0
            Mt = 0
            For i = 1 To 3
                ' Each of the three Zoukan entries for the month branch is compared with the day
                ' stem. Chk2 is set when the K10 code is 7 or 8 and that stem appears among ko(1)
                ' to ko(3). Mt is set when Hajimekiho is set and the ten-year stem equals the
                ' entry.
                Kigo = Zoukan(kp(2), i)
                Keko = K10(ko(1), Kigo)
                If (Keko = 7 Or Keko = 8) And (ko(1) = Kigo Or ko(2) = Kigo Or ko(3) = Kigo) Then Chk2 = 1 '財
                If (Keko = 5 Or Keko = 6) And (ko(1) = Kigo Or ko(2) = Kigo Or ko(3) = Kigo) Then Chk1 = 1 '印
                If Hajimekiho And DaiKan = Kigo Then Mt = 1                                             '官
            Next
            ' Code 663 is added only when J(1) is 9 or 0 and repeats in J(4) or J(5), Chk2 is 1,
            ' and Mt is 1.
            If (S1 = 9 Or S1 = 0) And (S1 = S4 Or S1 = S5) And Chk2 = 1 Then     '財
                If Mt = 1 Then Call Plus_d(663, "■雑気財官印格")
            End If
        End If

        Exit Sub

    End Sub
End Module
