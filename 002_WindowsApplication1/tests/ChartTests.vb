' The chart setup and the readings on charts worked out by hand.
Public Class ChartTests

    ' 甲子 日, 戊辰 月, 庚申 年, a man, the 5th day after 節入り: 子 gives 癸, 辰 乙, 申 戊.
    <Fact> Public Sub Meishiki_SetsStarsVoidsAndLuck()
        Meishiki(1, 5, 57, False, 5, 2, 43)
        Assert.Equal({2, 5, 0, 5, 7, 1, 8, 7}, J.Skip(1))
        Assert.Equal({11, 0, 1, 2}, Kubou)
        Assert.Equal({2, 0, 0, 43, 2, -1}, {Sango_No, Sani_No, sex, Nenkansi, DNumbers, Mem_Start})
        ' A man of a 陽 year runs forward: the 2nd decade is 庚午; a woman runs backward to 丙寅.
        Assert.Equal({7, 7}, {DKo(2), DKp(2)})
        Meishiki(1, 5, 57, True, 5, 2, 43)
        Assert.Equal({3, 3, -1}, {DKo(2), DKp(2), sex})
        ' 乙丑 日, 甲子 月, 癸亥 年: 亥子丑, 北方三位; the 10th day after 節入り gives 丑 its 癸.
        Meishiki(2, 1, 60, False, 10, 0, 1)
        Assert.Equal({1, 0, 0}, {Sani_No, Sango_No, ko(5)})
        Assert.Equal(2, ZoukanIchi(1))
    End Sub

    <Fact> Public Sub Readings_FindTheKnownPatterns()
        ' 甲戌 庚辰 甲戌: 日座中殺, 天剋地冲 twice, 律音.
        Meishiki(11, 17, 11, True, 5, 3, 42)
        Yakusoku()
        Assert.Equal({7, 10, 11, 14, 10, 14, 304}, InsenYakusoku.Skip(1).Take(InsenYakusoku_kaz))
        ' 甲辰 乙亥 己未, a man in his 1st decade (甲戌) and a 戊戌 year.
        Meishiki(41, 12, 56, False, 25, 1, 35)
        Yakusoku()
        Assert.Equal({"日居中殺", "甲己 干合 甲→戊 己→己", "中-東 亥-未　半会[木局]", "中 乙亥　異常干支", "中央定位星過多"}, _
                     InsenYakusokuz.Skip(1).Take(InsenYakusoku_kaz))
        Assert.Contains("時墓格 ■大運 Ｃ", EngineTests.Formations())
        Yakusokuj()
        Assert.Equal({"■時墓格"}, Ptm.Skip(1).Take(Yakusoku_Count))
        Yakusokuj2()
        Assert.Equal({"□時墓格"}, Ptm.Skip(1).Take(Yakusoku_Count))
    End Sub

    <Fact> Public Sub JinTai_ReadsEachKindOfPosition()
        Meishiki(1, 5, 57, False, 5, 2, 43)
        Assert.StartsWith("●あなたの本質－甲木" & vbCrLf & "自然界では｢樹木」", JinTai(0, 1))
        Assert.StartsWith("●胸の星－＜石門星＞" & vbCrLf & "あなたは、社交性", JinTai(1, 1))
        Assert.Contains("あなたの恋人との関係は、石門星のあなたが、禄存星の恋人や友人を強く意識し", JinTai(2, 1))
        Assert.StartsWith("初年期(幼少期～20代)－自由な心", JinTai(6, 0))
        Assert.StartsWith("●左足の星－＜天恍星＞", JinTai(8, 1))
    End Sub

End Class
