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

    ''' <summary>
    ''' VB array bounds are inclusive, so each buffer holds 11 entries, indices 0 to 10.
    ''' </summary>
    Dim CPB1(10) As String
    Dim CPB2(10) As String
    Dim CPB3(10) As String

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing the components throws.
        Try
            ' Components are released only on an explicit Dispose, not from the finalizer path.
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
