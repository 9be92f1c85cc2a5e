' Disposes the form's component container and declares the private flags and XML settings-path
' constant that this partial form class holds as state.
Imports System.Math
Imports GrapeCity.Win.MultiRow
Imports GrapeCity.Win.MultiRow.InputMan

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmH0322MT
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is Nothing when no components were added, and managed cleanup runs only
        ' when disposing is True.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Base cleanup runs in both cases.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer


#Region "フィールド"

    ''' <summary>
    ''' The leading backslash lets this be appended directly to a directory path without a trailing
    ''' separator.
    ''' </summary>
    Private Const C_FILE_MyXML As String = "\INI\H0322MT_仕入入力.xml"

    Private mblnChk_Cancel As Boolean   'メッセージボックスでの[いいえ]ボタン選択フラグ
    Private mblnERR_On As Boolean       '入力規則エラーフラグ

    Private mblnFlgUpKey As Boolean     '明細上にて[↑]キー押下フラグ

    Private mXml画面定義 As XmlData     'データ保存用

    Private mblnFlgMrsNG As Boolean     '伝票修正が不可ならばTrue(資料種類=3:売上日報、資料区分=3:返品以外ならば1)
#End Region

End Class
