' Maps an input string to fixed labels by substring search. Each function tests the input against
' a key table, returns the label at the matching index, and returns an empty string when no key
' matches.
Partial Module Module4

    Function GAIJIGEN(ByVal A As String) As String
            Dim GNs = _
            New String() {"外次元　車騎・玉堂・貫索", _
                          "外次元　玉堂・貫索・調舒", _
                          "外次元　龍高・石門・鳳閣", _
                          "外次元　石門・鳳閣・司禄", _
                          "外次元　貫索・調舒・禄存", _
                          "外次元　調舒・禄存・牽牛", _
                          "外次元　鳳閣・司禄・車騎", _
                          "外次元　司禄・車騎・玉堂", _
                          "外次元　禄存・牽牛・龍高", _
                          "外次元　牽牛・龍高・石門", _
                          "外次元　車騎・玉堂・貫索"}

        GAIJIGEN = ""
        ' Only keys 0 to 9 are tested, and the loop exits on the first hit, so the earliest
        ' matching key wins.
        For I = 0 To 9
            If A.Contains(GaijiJj(I)) Then
                GAIJIGEN = GNs(I)
                Exit For
            End If
        Next
    End Function
    Function SONOTACH1(ByVal A As String) As String
        Dim Ju1() As String = {"", "北－亥子丑", "東－寅卯辰", "南－巳午未", "西－申酉戌"}
        Dim Ju2() As String = {"", "亥 子 丑　北方三位", "寅 卯 辰　東方三位", _
                               "巳 午 未　南方三位", "申 酉 戌　西方三位"}
        SONOTACH1 = ""
        ' Index 0 is a placeholder. The scan does not stop, so the highest matching key wins:
        ' input holding both 北－亥子丑 and 西－申酉戌 yields the 西方三位 label.
        For I = 1 To 4
            If A.Contains(Ju1(I)) Then SONOTACH1 = Ju2(I)
        Next
    End Function
    Function SONOTACH2(ByVal A As String) As String
        Dim Ju1() As String = {"", "木－亥卯未", "水－申子辰", _
            "金－巳酉丑", "火－寅午戌"}
        Dim Ju2() As String = {"", "亥 卯 未　三合会局", "申 子 辰　三合会局", _
                               "巳 酉 丑　三合会局", "寅 午 戌　三合会局"}
        SONOTACH2 = ""
        ' Same last-match-wins scan as SONOTACH1.
        For I = 1 To 4
            If A.Contains(Ju1(I)) Then SONOTACH2 = Ju2(I)
        Next
    End Function
End Module
