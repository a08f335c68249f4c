' The reading engine's tables and routines, on charts set the program's way (Module2.Meishiki).
Public Class EngineTests

    ' What Yakusoku left in its formation list this time.
    Friend Shared Function Formations() As String()
        Return Kaku_Kyokuz.Skip(1).Take(Kaku_Kyoku_kaz).ToArray()
    End Function

    <Fact> Public Sub Stars_FollowTheDayStem()
        ' 甲 against 甲 … 癸: 貫索 石門 鳳閣 調舒 禄存 司禄 車騎 牽牛 龍高 玉堂; 癸 against 甲: 調舒.
        Dim stars(9) As Integer
        For s = 1 To 10
            stars(s - 1) = K10(1, s Mod 10)
        Next
        Assert.Equal({1, 2, 3, 4, 5, 6, 7, 8, 9, 0}, stars)
        Assert.Equal(4, K10(0, 1))
        ' 甲: 長生 亥 天貴, 建禄 寅 天禄, 帝旺 卯 天将; 乙 runs backward: 長生 午, 建禄 卯.
        Assert.Equal({9, 11, 12, 9, 11}, {K12(1, 0), K12(1, 3), K12(1, 4), K12(2, 7), K12(2, 4)})
        ' 寅: 戊 丙 甲; 丑: 癸 辛 己.
        Assert.Equal({5, 3, 1, 0, 8, 6}, {Zoukan(3, 1), Zoukan(3, 2), Zoukan(3, 3), Zoukan(2, 1), Zoukan(2, 2), Zoukan(2, 3)})
    End Sub

    <Fact> Public Sub Relations_FallIntoTheirFamilies()
        ' 子丑 支合, 子午 冲, 子未 害, 申子 半会, 子酉 破, 子卯 刑, 午午 自刑, 子寅 nothing.
        Assert.True(mSIGO(KK(1, 2)) And mTUU(KK(1, 7)) And mGAI(KK(1, 8)) And mSANGO(KK(9, 1)))
        Assert.True(mHA(KK(1, 10)) And mKEI(KK(1, 4)) And KK(7, 7) = 13)
        Assert.Equal(0, KK(1, 3))
        Assert.True(mHAKAI(KK(1, 7)) And Not mHAKAI(KK(1, 2)))
        ' 甲己 → 戊 己, 丁壬 → 乙 甲.
        Assert.Equal({6, 5, 6, 9, 2, 1}, {KANGOAITE(1), KANGOGO(1), KANGOGO(6), KANGOAITE(4), KANGOGO(4), KANGOGO(9)})
        ' 異常干支: 甲戌, 庚子, 甲辰, 乙巳; not 甲子.
        Assert.True(IjyoKan(11) And IjyoKan(37) And IjyoKan(41) And IjyoKan(42) And Not IjyoKan(1))
    End Sub

    ' 甲戌 戊辰 己未: every stem and branch but the day's is 財 (土), so the day follows it.
    <Fact> Public Sub Yakusoku_FindsAJuukakuAndItsBreak()
        Meishiki(11, 5, 56, False, 15, 0, 35)
        Yakusoku()
        Assert.Contains("従財格（干5・支3） Ａ++", Formations())
        ' 己丑 in the year: 甲 has 天南 (10) in 丑, strong enough to break it.
        Meishiki(11, 5, 26, False, 15, 0, 35)
        Yakusoku()
        Assert.Contains("従財格【破格】（干5・支3） Ａ+", Formations())
        ' A month stem of 丙 (火) fails the stems' test.
        Meishiki(11, 53, 56, False, 15, 0, 35)
        Yakusoku()
        Assert.DoesNotContain(Formations(), Function(k) k.StartsWith("従財格"))
        ' 己卯 in the year: 卯 is 木, but its 支合 with 戌 makes 土, so it counts.
        Meishiki(11, 5, 16, False, 15, 0, 35)
        Yakusoku()
        Assert.Contains("従財格【破格】（干4・支3） Ａ+", Formations())
        ' 己巳 in the year: 巳 is 火, which 従財格 lets in nowhere and 従生財格 lets in.
        Meishiki(11, 5, 6, False, 15, 0, 35)
        Yakusoku()
        Assert.DoesNotContain(Formations(), Function(k) k.StartsWith("従財格"))
        Assert.Contains("従生財格（干4・支2） Ａ++", Formations())
    End Sub

    <Fact> Public Sub Yakusoku_SplitsPatternsFromRankedFormations()
        Meishiki(1, 5, 57, False, 5, 2, 43)
        Yakusoku()
        Assert.Equal({1, 123, 123, 123, 16}, InsenYakusoku.Skip(1).Take(InsenYakusoku_kaz))
        Assert.Equal("申 子 辰　三合会局", InsenYakusokuz(5))
        Assert.Equal({544, 684, 685, 698}, Kaku_Kyoku.Skip(1).Take(Kaku_Kyoku_kaz))
        Assert.Equal({"水性地支一気格（干0・支3） Ｃ", "乱命局 Ｄ", "破財局 Ｄ", "法官局 Ｂ"}, Formations())
    End Sub

    ' 準鳳蘭局: one star in the centre, the south and the north, and to the east and the west neither
    ' the group it rules nor the one that rules it; a formation, ranked.
    <Fact> Public Sub Yakusoku_JunHouranKeepsOutTheGroupsAtOddsWithTheCentre()
        ' 甲戌 戊辰 戊午: 禄存 three times, 調舒 and 禄存 across.
        Meishiki(11, 5, 55, False, 20, 0, 1)
        Yakusoku()
        Assert.Contains("準鳳蘭局 Ｂ", Formations())
        ' 甲子 壬申 壬寅: 龍高 rules 鳳閣 to the east; 甲子 辛丑 辛未: 牽牛 rules 石門 to the east.
        For Each c In {({1, 9, 39}), ({1, 38, 8})}
            Meishiki(c(0), c(1), c(2), False, 11, 0, 1)
            Yakusoku()
            Assert.DoesNotContain("準鳳蘭局", Ptm.Skip(1).Take(Yakusoku_Count))
        Next
    End Sub

    <Fact> Public Sub Keys_NameTheirFormations()
        Assert.Equal("外次元　玉堂・貫索・調舒", GAIJIGEN("内次元　玉堂・貫索・調舒"))
        Assert.Equal("外次元　車騎・玉堂・貫索", GAIJIGEN("内次元　車騎・玉堂・貫索"))
        Assert.Equal("亥 子 丑　北方三位", SONOTACH1("北－亥子丑"))
        Assert.Equal("亥 卯 未　三合会局", SONOTACH2("木－亥卯未"))
        Assert.Equal("寅 午 戌　三合会局", SONOTACH2("火－寅午戌"))
        Assert.Equal({"", "", ""}, {GAIJIGEN("鳳閣"), SONOTACH1("亥子丑"), SONOTACH2("木")})
    End Sub

End Class
