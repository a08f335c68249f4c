''' <summary>
''' The tables, the chart and the results that the reading engine (Module4, Module8) and the
''' key check (Module0) share. Stems are numbered 1 甲 … 9 壬, 0 癸 (a 60-cycle number Mod 10),
''' branches 1 子 … 11 戌, 0 亥 (Mod 12), 60-cycle numbers 1 甲子 … 60 癸亥, elements 1 木 … 5 水.
''' </summary>
Module Module1

#Region "表"

    Public k10x() As String = {"癸", "甲", "乙", "丙", "丁", "戊", "己", "庚", "辛", "壬"}
    Public k12x() As String = {"亥", "子", "丑", "寅", "卯", "辰", "巳", "午", "未", "申", "酉", "戌"}
    '十大主星（星を除く）
    Public a10x() As String = {"玉堂", "貫索", "石門", "鳳閣", "調舒", "禄存", "司禄", "車騎", "牽牛", "龍高"}
    '十二大従星（星を除く）、エネルギー順。0 は 12 と同じ
    Public a12x() As String = {"天将", "天馳", "天極", "天報", "天胡", "天庫", "天印", "天恍", "天堂", "天貴", "天南", "天禄", "天将"}
    ' Index 0 is 水 as well, so that Gogyo(stem / 2) names an even stem's element (癸 is 0).
    Public Gogyo() As String = {"水", "木", "火", "土", "金", "水"}
    '十干の五行（星番号にも同じ組で使う）
    Public GogKan() As Integer = {5, 1, 1, 2, 2, 3, 3, 4, 4, 5}
    '十二支の五行
    Public GogSi() As Integer = {5, 5, 3, 1, 1, 3, 2, 2, 3, 4, 4, 3}

    ' K10(日干, 干): 十大主星 1 貫索(比肩) 2 石門(劫財) 3 鳳閣(食神) 4 調舒(傷官) 5 禄存(偏財)
    ' 6 司禄(正財) 7 車騎(偏官) 8 牽牛(正官) 9 龍高(偏印) 0 玉堂(印綬).
    Public K10(,) As Integer = {{1, 4, 3, 6, 5, 8, 7, 0, 9, 2}, _
        {0, 1, 2, 3, 4, 5, 6, 7, 8, 9}, _
        {9, 2, 1, 4, 3, 6, 5, 8, 7, 0}, _
        {8, 9, 0, 1, 2, 3, 4, 5, 6, 7}, _
        {7, 0, 9, 2, 1, 4, 3, 6, 5, 8}, _
        {6, 7, 8, 9, 0, 1, 2, 3, 4, 5}, _
        {5, 8, 7, 0, 9, 2, 1, 4, 3, 6}, _
        {4, 5, 6, 7, 8, 9, 0, 1, 2, 3}, _
        {3, 6, 5, 8, 7, 0, 9, 2, 1, 4}, _
        {2, 3, 4, 5, 6, 7, 8, 9, 0, 1}}

    ' K12(干, 支): 十二大従星のエネルギー 1 天馳 … 12 天将（長生 9、建禄 11、帝旺 12 …）.
    Public K12(,) As Integer = {{12, 11, 10, 7, 9, 6, 3, 1, 5, 2, 4, 8}, _
        {9, 7, 10, 11, 12, 8, 4, 2, 5, 1, 3, 6}, _
        {2, 4, 8, 12, 11, 10, 7, 9, 6, 3, 1, 5}, _
        {1, 3, 6, 9, 7, 10, 11, 12, 8, 4, 2, 5}, _
        {3, 1, 5, 2, 4, 8, 12, 11, 10, 7, 9, 6}, _
        {1, 3, 6, 9, 7, 10, 11, 12, 8, 4, 2, 5}, _
        {3, 1, 5, 2, 4, 8, 12, 11, 10, 7, 9, 6}, _
        {4, 2, 5, 1, 3, 6, 9, 7, 10, 11, 12, 8}, _
        {7, 9, 6, 3, 1, 5, 2, 4, 8, 12, 11, 10}, _
        {11, 12, 8, 4, 2, 5, 1, 3, 6, 9, 7, 10}}

    ' Zoukan(支, 1..3): 蔵干 1 初元, 2 中元, 3 本元. A branch without 初元 or 中元 repeats its 本元
    ' there (子 卯 酉 hold 本元 only, 午 has no 初元, 亥 no 中元).
    Public Zoukan(,) As Integer = {{0, 1, 9, 9}, _
        {0, 0, 0, 0}, _
        {0, 0, 8, 6}, _
        {0, 5, 3, 1}, _
        {0, 2, 2, 2}, _
        {0, 2, 0, 5}, _
        {0, 5, 7, 3}, _
        {0, 4, 6, 4}, _
        {0, 4, 2, 6}, _
        {0, 5, 9, 7}, _
        {0, 8, 8, 8}, _
        {0, 8, 4, 5}}

    '干合の相手と、干合して変わる干
    Public KANGOAITE() As Integer = {5, 6, 7, 8, 9, 0, 1, 2, 3, 4}
    Public KANGOGO() As Integer = {4, 5, 8, 9, 2, 3, 6, 7, 0, 1}

    '異常干支（41 甲辰・42 乙巳 を含む）
    Public IjyoKan() As Boolean = Family(60, 11, 12, 18, 19, 23, 24, 25, 30, 35, 36, 37, 41, 42, 48, 54)

    ' KK(支, 支): the relation code, the index of Yakusoku's AD labels (1 支合 … 20 庫破).
    Public KK(,) As Integer = {{13, 0, 0, 9, 3, 0, 18, 0, 3, 5, 0, 0}, _
        {0, 0, 1, 0, 12, 3, 0, 4, 17, 3, 6, 0}, _
        {0, 1, 0, 0, 0, 20, 3, 17, 16, 0, 3, 15}, _
        {9, 0, 0, 0, 0, 0, 8, 3, 0, 7, 0, 3}, _
        {3, 12, 0, 0, 0, 5, 0, 6, 3, 0, 4, 1}, _
        {0, 3, 20, 0, 5, 13, 0, 0, 0, 3, 1, 16}, _
        {18, 0, 3, 8, 0, 0, 0, 0, 0, 10, 3, 0}, _
        {0, 4, 17, 3, 6, 0, 0, 13, 19, 0, 0, 3}, _
        {3, 17, 16, 0, 3, 0, 0, 19, 0, 0, 0, 11}, _
        {5, 3, 0, 7, 0, 3, 10, 0, 0, 0, 0, 0}, _
        {0, 6, 3, 0, 4, 1, 3, 0, 0, 0, 13, 5}, _
        {0, 0, 15, 3, 1, 16, 0, 3, 11, 0, 5, 0}}

    ' By KK code: true for the family.
    Public mHAKAI() As Boolean = Family(24, 2, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 20)
    Public mGAI() As Boolean = Family(24, 5, 8, 17)
    Public mTUU() As Boolean = Family(24, 4, 7, 16, 18)
    Public mSIGO() As Boolean = Family(24, 1, 9, 10, 19)
    Public mSANGO() As Boolean = Family(24, 3)
    Public mHA() As Boolean = Family(24, 6, 9, 11, 20)
    Public mKEI() As Boolean = Family(24, 2, 7, 8, 10, 11, 12, 13, 14, 15)

    ' GAIJIGEN's keys: GaijiJj(i) is the 内次元 triple centred on star i.
    Public GaijiJj() As String = {"車騎・玉堂・貫索", "玉堂・貫索・調舒", "龍高・石門・鳳閣", "石門・鳳閣・司禄", "貫索・調舒・禄存", _
                                  "調舒・禄存・牽牛", "鳳閣・司禄・車騎", "司禄・車騎・玉堂", "禄存・牽牛・龍高", "牽牛・龍高・石門"}

    Private Function Family(ByVal last As Integer, ByVal ParamArray members() As Integer) As Boolean()
        Dim f(last) As Boolean
        For Each m In members
            f(m) = True
        Next
        Return f
    End Function

#End Region

#Region "命式"

    ' 1 日（西）, 2 月（中）, 3 年（東）. ko(5) is the month branch's hidden stem in force.
    Public kan(3), ko(5), kp(3), ZoukanIchi(3) As Integer
    ' J(1) 胸 J(2) 右手 J(3) 左手 J(4) 腹 J(5) 頭: 十大主星; J(6..8) 初年 中年 晩年: 十二大従星.
    Public J(8) As Integer
    ' 0, 1: the day pillar's 天中殺 branches; 2, 3: the year pillar's.
    Public Kubou(3) As Integer
    Public Sani_No, Sango_No, sex, Nenkansi As Integer
    '大運: DKo(n), DKp(n) the n-th decade's stem and branch (0: the month's); DNumbers the decade read, 0 for none
    Public DKo(10), DKp(10), DNumbers As Integer
    Public Mem_Start As Integer = -1
    Public KangoYakusoku_Seiritu, Kango_Ari, Sigou_Ari, Hankai_Ari As Boolean
    ' The licensed USB key's id, looked for in each USB disk's PNPDeviceID. None is issued here.
    Public USB_No As String = "LICENSED-KEY-NOT-ISSUED"

#End Region

#Region "結果"

    Public Yakusoku_Count As Integer
    Public Ptm(100) As String
    Public PtmNo(100) As Integer
    Public InsenYakusoku(10), Kaku_Kyoku(10), InsenYakusoku_kaz, Kaku_Kyoku_kaz As Integer
    Public InsenYakusokuz(10), Kaku_Kyokuz(10) As String

#End Region

End Module
