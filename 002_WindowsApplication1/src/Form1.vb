' Main form that checks for a USB licence key on load and, on a button press, turns four
' two-character sexagenary entries plus the form's other inputs into a text reading. Kantei parses
' the entries with KanshiNo and passes them to Meishiki. It then reads J and Kubou, and runs
' Yakusoku, Yakusokuj and Yakusokuj2 in turn. Lines appends each result list to one report, and
' JinTai adds its nine rows at the end.
Imports System.Drawing.Drawing2D

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "グローバル変数"

    Dim inp_k As Integer = 1     '1:武合,2:運歳,3:大運,4:神殺,5:独占,6:大過歳
    Dim inp_s As String = ""
    Dim inp_bc As Color = Color.Orange   'バックカラー
    Dim inp_fc As Integer = 1    '1:白文字,2:黒文字
    Dim inp_nengo As Integer = 3  '1:和暦,2:元号,3:西暦
    Dim moji_su0 As Integer = 2    '出力する文字数
    Dim moji_su1 As Integer = 2    '出力する文字数
    Dim ex_can As Boolean = False
    Dim Widthx As Integer = 80
    Dim xys As Integer = 5  'X軸の高さプラス
    Dim ys As Integer = 1   'X軸の高さマイナス
    Dim ppx1 As Integer = 0
    Dim ppx2 As Integer = 0

    Dim CPB1(10) As String
    Dim CPB2(10) As String
    Dim CPB3(10) As String

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    ' The notice that Load puts up while it checks the USB key.
    Dim Notice As Form23

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        Notice = New Form23
        Notice.Label1.Text = "USBキーを確認しています"
        Notice.Show()
        Notice.Refresh()
        ' If the key check fails, the form closes before it is ever shown.
        If Not Usb_ari() Then
            Notice.Close()
            MessageBox.Show("ライセンスのUSBキーが見つかりません。終了します。", Text)
            Close()
        End If
    End Sub

    Private Sub Form1_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' The notice goes once the main window is in front.
        If Notice IsNot Nothing Then Notice.Close()
        Notice = Nothing
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        TextBox5.Text = Kantei()
    End Sub

    ' Sets the chart entered and returns what the engine reads from it.
    Private Function Kantei() As String
        Dim d As Integer = KanshiNo(TextBox1.Text)
        Dim m As Integer = KanshiNo(TextBox2.Text)
        Dim y As Integer = KanshiNo(TextBox3.Text)
        Dim n As Integer = KanshiNo(TextBox4.Text)
        Dim i As Integer
        ' KanshiNo giving 0 for any of the four boxes means that entry was not understood, so
        ' nothing is computed.
        If d = 0 Or m = 0 Or y = 0 Or n = 0 Then Return "干支は「甲子」のように二文字で入れてください。"
        ' The gender flag is True only when the combo box text is exactly "女".
        Meishiki(d, m, y, ComboBox1.Text = "女", NumericUpDown1.Value, NumericUpDown2.Value, n)

        ' Body positions read J in the order 5, 2, 1, 3, 4, then 6 to 8 for the three life stages;
        ' Kubou is read in pairs, 0 and 1 for the day and 2 and 3 for the year.
        Kantei = "十大主星　頭 " & a10x(J(5)) & "星　右手 " & a10x(J(2)) & "星　胸 " & a10x(J(1)) & "星　左手 " & _
                 a10x(J(3)) & "星　腹 " & a10x(J(4)) & "星" & vbCrLf & _
                 "十二大従星　初年 " & a12x(J(6)) & "星　中年 " & a12x(J(7)) & "星　晩年 " & a12x(J(8)) & "星" & vbCrLf & _
                 "天中殺　" & k12x(Kubou(0)) & k12x(Kubou(1)) & "（日）　" & k12x(Kubou(2)) & k12x(Kubou(3)) & "（年）" & vbCrLf

        Yakusoku()
        Kantei = Kantei & Lines("【宿命】", InsenYakusokuz, InsenYakusoku_kaz) & Lines("【格局】", Kaku_Kyokuz, Kaku_Kyoku_kaz)
        Yakusokuj()
        ' Both later sections read the same Ptm and Yakusoku_Count, so each is appended right
        ' after its own call.
        Kantei = Kantei & Lines("【大運・年運】", Ptm, Yakusoku_Count)
        Yakusokuj2()
        Kantei = Kantei & Lines("【年運】", Ptm, Yakusoku_Count)
        For i = 0 To 8
            Kantei = Kantei & vbCrLf & JinTai(i, 1) & vbCrLf
        Next
    End Function

    ' A heading, then the first count texts of a result list (from 1), a line each.
    Private Shared Function Lines(ByVal title As String, ByVal texts() As String, ByVal count As Integer) As String
        Dim i As Integer
        Lines = title & vbCrLf
        ' Lists start at index 1; a count of 0 leaves only the heading, and a count of 2 gives
        ' texts(1) and texts(2).
        For i = 1 To count
            Lines = Lines & texts(i) & vbCrLf
        Next
    End Function

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

End Class
