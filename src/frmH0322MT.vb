Imports System.Math
Imports GrapeCity.Win.MultiRow
Imports GrapeCity.Win.MultiRow.InputMan

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmH0322MT
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing when the designer adds no container-owned component. The
        ' disposing check keeps managed objects untouched on the finalizer path.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths, so the form's own window and child controls are
        ' still released.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtKaiseiDummy As System.Windows.Forms.TextBox
    Friend WithEvents btn全取消 As Button
    Friend WithEvents btn全解除 As Button
    Friend WithEvents lbl全行Guid As Label
    Friend WithEvents lbl消費税２ As Label
    Friend WithEvents lbl消費税１ As Label
    Friend WithEvents lbl税率２ As Label
    Friend WithEvents lbl税率１ As Label
    Friend WithEvents lblTitle消費税２ As Label
    Friend WithEvents lblTitle消費税１ As Label

#Region "フィールド"

    Private Const C_FILE_MyXML As String = "\INI\H0322MT_仕入入力.xml"

    ''' <summary>
    ''' Both arrays are declared without a size, so they are Nothing until assigned; indexing
    ''' them before that throws NullReferenceException.
    ''' </summary>
    Private mblnFkeyUse() As Boolean    'ファンクションキーの使用(表示)フラグ

    Private mblnChk_Cancel As Boolean   'メッセージボックスでの[いいえ]ボタン選択フラグ
    Private mblnERR_On As Boolean       '入力規則エラーフラグ

    Private mblnFlgUpKey As Boolean     '明細上にて[↑]キー押下フラグ

    Private mctrlKey() As Control       'ヘッダフォーカス制御用

    Private mXml画面定義 As XmlData     'データ保存用
    ''' <summary>
    ''' Long rather than Integer, because a slip total above 2,147,483,647 would overflow an
    ''' Integer.
    ''' </summary>
    Private mlng総合計額 As Long     '見積り、請求時の総合計金額

    Private mblnDoubleAction As Boolean '２重処理ガード用フラグ
    ''' <summary>
    ''' Until assigned, this reads ConnectionState.Closed, the enum's zero value.
    ''' </summary>
    Private mIniCnnState As ConnectionState 'INIファイルコネクト状態

    Private mblnModeASP As Boolean      '実行モード 　True・・・ASP  False・・・AccessDirect

    Private mintReadDenp As Integer     '日付フォーカス遷移時(readonly)時の当日取得フラグ
    Private mstrNextFocus As String     'ヘッダー項目でのエンターキーに対する遷移先制御用

    Private mblnFlgMrsNG As Boolean     '伝票修正が不可ならばTrue(資料種類=3:売上日報、資料区分=3:返品以外ならば1)
    ''' <summary>
    ''' Decimal keeps tax amounts exact in base ten. For example, 0.1 + 0.2 is exactly 0.3 here,
    ''' which Double cannot guarantee.
    ''' </summary>
    Private mdecOldTax As Decimal       '消費税計算を変えて試算した場合を想定してライン間の転記を控えておく。

    Private mintMaxGyo As Integer
#End Region

End Class
