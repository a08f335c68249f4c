''' <summary>
''' 命式: sets the chart that the reading engine reads (Module1's 命式) from one chart's 干支 and
''' choices.
''' </summary>
Module Module2

    ' 節入りから何日目までが初元（列 0）・中元（列 1）か、支ごとに。以後は本元。
    Private ZoukanHi(,) As Integer = {{12, 12}, {0, 0}, {9, 12}, {7, 14}, {0, 0}, {9, 12}, _
                                      {5, 14}, {0, 19}, {9, 12}, {10, 13}, {0, 0}, {9, 12}}

    ''' <summary>
    ''' A 干支 such as "甲子" as its 60-cycle number, or 0 when it is none.
    ''' </summary>
    Public Function KanshiNo(ByVal s As String) As Integer
        Dim n As Integer
        s = Trim(s)
        If Len(s) <> 2 Then Return 0
        For n = 1 To 60
            If k10x(n Mod 10) & k12x(n Mod 12) = s Then Return n
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Sets the chart: day, month and year as 60-cycle numbers; days, the day count from the
    ''' month's 節入り (the day of 節入り is 1), which picks each branch's hidden stem; decade, the
    ''' 大運 decade read (0 for none); year_read, the 60-cycle number of the year read.
    ''' </summary>
    Public Sub Meishiki(ByVal day As Integer, ByVal month As Integer, ByVal year As Integer, ByVal woman As Boolean, _
                        ByVal days As Integer, ByVal decade As Integer, ByVal year_read As Integer)
        Dim i, n, way As Integer
        kan(1) = day
        kan(2) = month
        kan(3) = year
        For i = 1 To 3
            ko(i) = kan(i) Mod 10
            kp(i) = kan(i) Mod 12
            ZoukanIchi(i) = 3
            If days <= ZoukanHi(kp(i), 1) Then ZoukanIchi(i) = 2
            If days <= ZoukanHi(kp(i), 0) Then ZoukanIchi(i) = 1
        Next
        ko(5) = Zoukan(kp(2), ZoukanIchi(2))

        '人体星図: 胸 月支, 右手 年支, 左手 日支の蔵干; 腹 月干, 頭 年干; 初年 年支, 中年 月支, 晩年 日支
        J(1) = K10(ko(1), ko(5))
        J(2) = K10(ko(1), Zoukan(kp(3), ZoukanIchi(3)))
        J(3) = K10(ko(1), Zoukan(kp(1), ZoukanIchi(1)))
        J(4) = K10(ko(1), ko(2))
        J(5) = K10(ko(1), ko(3))
        J(6) = K12(ko(1), kp(3))
        J(7) = K12(ko(1), kp(2))
        J(8) = K12(ko(1), kp(1))

        ' 天中殺: the two branches that follow the ten days from the 甲 of the day's (and the year's)
        ' ten; 甲子 to 癸酉 leave 戌 and 亥.
        For i = 0 To 1
            n = kan(1 + 2 * i)
            n = (n - (n - 1) Mod 10) Mod 12
            Kubou(2 * i) = (n + 10) Mod 12
            Kubou(2 * i + 1) = (n + 11) Mod 12
        Next

        ' 方三位: three branches of one season (亥子丑 are 0 to 2); 三合会局: three a third apart.
        Sani_No = 0
        Sango_No = 0
        If kp(1) <> kp(2) And kp(2) <> kp(3) And kp(1) <> kp(3) Then
            If kp(1) \ 3 = kp(2) \ 3 And kp(1) \ 3 = kp(3) \ 3 Then Sani_No = kp(1) \ 3 + 1
            If kp(1) Mod 4 = kp(2) Mod 4 And kp(1) Mod 4 = kp(3) Mod 4 Then Sango_No = kp(1) Mod 4 + 1
        End If

        sex = 0
        If woman Then sex = -1
        Nenkansi = year_read
        DNumbers = decade
        Mem_Start = -1

        ' 大運: forward from the month pillar for a man of a 陽 year or a woman of a 陰 year, else
        ' backward, one step a decade. Index 0, read when no decade is, is the month pillar itself.
        way = -1
        If (ko(3) Mod 2 = 1) = Not woman Then way = 1
        For i = 0 To 10
            n = ((kan(2) - 1 + i * way) Mod 60 + 60) Mod 60 + 1
            DKo(i) = n Mod 10
            DKp(i) = n Mod 12
        Next
    End Sub

End Module
