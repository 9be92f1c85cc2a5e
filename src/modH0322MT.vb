'***********************************************************************************
' 仕入伝票入力 (H0322MT) 共通モジュール
'   グローバル変数・共通型の定義、プログラムの開始 (Sub Main) と初期処理 (fncStartMain)
'***********************************************************************************
Public Module modH0322MT

#Region " 共通型 "
    '処理モード
    Public Enum 処理Mode
        新規 = 1
        変更 = 2
        削除 = 3
    End Enum

    'ヘッダ項目 (Tag と gudt項目 の添字)
    Public Enum KeyCtrl
        区分 = 2
        委託仕入 = 3
        伝票印刷 = 4
        店舗 = 5
        仕入先 = 6
        備考 = 7
        担当者 = 8
        処理日付 = 9
        伝票日付 = 10
        伝票番号 = 11
        発注伝番 = 12
    End Enum

    '画面項目定義 (name,level,init,index,tabstop,focus,newset,memo1,memo2)
    Public Structure 項目
        Public strName As String
        Public intLevel As Integer
        Public intInit As Integer
        Public intIndex As Integer
        Public intTabStop As Integer
        Public intFocus As Integer
        Public strNewSet As String
        Public strMemo1 As String
        Public strMemo2 As String
    End Structure

    '税番号の種類
    Public Enum TaxNo
        ''' <summary>
        ''' GetTaxRate uses this to choose between the product's EffectiveTaxNo1 and EffectiveTaxNoD
        ''' codes.
        ''' </summary>
        No1 = 1
        D = 3
    End Enum

    '税率別の金額集計
    Public Class TaxPrice
        ''' <summary>
        ''' SetTaxPrice keeps one entry per rate and adds amounts into decSumPrice.
        ''' </summary>
        Public decTaxRate As Decimal
        Public decSumPrice As Decimal
    End Class

    '明細行の読込時の値
    Public Structure IniValue
        Public decH_KOSU As Decimal
        Public decNowSIIRE As Decimal
    End Structure
#End Region

#Region " グローバル変数 "
    'DB・マスタ・ダイアログ
    Public gobjCommDB As clsCommDB.mclsCommDB
    ''' <summary>
    ''' This object and the ones that follow are created in fncStartMain and are Nothing until it
    ''' succeeds.
    ''' </summary>
    Public gobjSITZ As clsSITZ.ClsSITZ
    Public gobjHACY As clsHACY.ClsHACY
    Public gobjSYOHN As clsSYOHN.mclsSYOHN
    Public gobjBumon As clsBUMON.mclsBUMON
    Public gobjSiire As clsSIIRE.mclsSIIRE
    Public gobjTanto As clsTANTO.mclsTANTO
    Public gobjTag As clsTAGTR.ClsTAGTR
    Public gobjTaxmf As clsTAXMF.mclsTAXMF
    Public gobj共通TAX As cls共通処理.mcls共通TAX
    Public gobjPassWord As FrmPassWard.frmPassW
    Public gFrmMs_Get As FrmMs_Get.frmMs_Get
    ''' <summary>
    ''' The product picker is created once in fncStartMain and shown again for each search. Its list
    ''' is rebuilt on every showing.
    ''' </summary>
    Public gFrmSyohn_Get As FrmSyohn_Get.frmSyohn_Get
    Public mobjDENP_Get As FrmDENP_Get.frmDENP_Get

    'プログラム情報
    Public gstrAPL_PATH As String = ""
    Public gstrPGMID As String = ""
    Public genmMode As 処理Mode = 処理Mode.新規

    '共通設定 (INI)
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    ''' <summary>
    ''' The 99999 default is replaced by XmlKoteiTenpo in fncStartMain. An empty setting reads as 0
    ''' through Val.
    ''' </summary>
    Public gintIni処理店舗 As Integer = 99999
    Public gintIni端末 As Integer
    Public glngIni担当者 As Long
    Public gintIni担当Level As Integer
    Public gintIni伝票変更Pass As Integer
    Public gintIni伝票削除Pass As Integer
    Public gblnIni実行chk As Boolean
    Public gintIni合計検証 As Integer
    Public gstrIniCSV_WRITE_PATHLast As String = ""

    'システム設定 (SYSTM)
    Public gintJan1Type As Integer
    Public gintJan2Type As Integer
    Public gintJan1Hedda As Integer
    ''' <summary>
    ''' The default of 99 stays in force unless SYSTM has a gintMAX仕入伝票行 row.
    ''' </summary>
    Public gintMAX仕入伝票行 As Integer = 99
    Public gintTabOrder As Integer
    Public gint掛率桁数 As Integer
    Public gint端数処理 As Integer
    Public gintRITU_ROUND As Integer
    ''' <summary>
    ''' A nonzero value makes fncSyohnTenpo map every store to 0 for product reads and writes.
    ''' </summary>
    Public gintSyohnTenpoLock As Integer
    Public gintMakerZero As Integer
    Public gint部門有効 As Integer
    Public gintTagDisable As Integer
    Public gintCheckSDATE As Integer
    Public gintCheckDDATE As Integer
    Public gintCheck差額 As Integer
    Public gintLockDate As Integer
    Public gint委託NonCheck As Integer
    Public gint定価は税抜 As Integer
    ''' <summary>
    ''' These two flags choose between the free-text name and the numbered SNAME code when searching
    ''' for the same product, printing and showing the picker.
    ''' </summary>
    Public gblnColorNameType As Boolean
    Public gblnSizeNameType As Boolean
    Public gblnDDATEtoNDATE As Boolean
    Public gblnDiffSiire As Boolean
    Public gblnDraroTix As Boolean
    Public gblnEnableLockDate_SDate As Boolean
    Public gblnEnableLockDate_DDate As Boolean
    Public gblnSyohnFlag As Boolean
    Public gblnUse As Boolean
    ''' <summary>
    ''' These flags switch the printed cost and quantity formats between whole numbers and two
    ''' decimals.
    ''' </summary>
    Public gbln原価小数桁 As Boolean
    Public gbln数量小数桁 As Boolean
    Public gbln部門名優先 As Boolean
    Public gbln開成商事 As Boolean

    '仕入先の税・端数設定
    Public gintTAXKUBN As Integer
    Public gintTAXCOMP As Integer
    Public gint発注区分 As Integer
    Public gint発注方法 As Integer
    ''' <summary>
    ''' These are passed as the fncRound mode (0 half-up, 1 up, 2 down) when component-line amounts
    ''' are computed.
    ''' </summary>
    Public gintRound原価 As Integer
    Public gintRound売価 As Integer

    '画面・明細
    Public gblnFlgGuidMsg残す As Boolean
    Public gintReadMax As Integer
    ''' <summary>
    ''' The array has 13 elements, 0 to 12, so every KeyCtrl value from 2 to 12 can index it
    ''' directly.
    ''' </summary>
    Public gudt項目(12) As 項目
    Public gudtMeisai() As clsSITZ.ClsSITZ.Data_M
    Public gudtIniValue() As IniValue
    Public gudtGoukei As clsSITZ.ClsSITZ.Data_T
    Public glstLayOut As New List(Of String)

    'マスタテーブル (列 CD, NM)
    Public gdtbTENPO As DataTable
    Public gdtbSIIRE As DataTable
    Public gdtbTANTO As DataTable
    Public gdtbBUMON As DataTable
    Public gdtbMAKER As DataTable
    ''' <summary>
    ''' fncAdd仕入バラ reads the season names from this table by code.
    ''' </summary>
    Public gdtb季節 As DataTable
    ''' <summary>
    ''' subPrintPage looks up colour and size names by code in these tables when the name-type flags
    ''' are off.
    ''' </summary>
    Public gdtbColor As DataTable
    Public gdtbSIZE As DataTable
    Public gdtbCM As DataTable

    '処理モードの色と表示
    Public gcolB新規 As Color = Color.LightCyan
    Public gcolF新規 As Color = Color.Blue
    Public gcolB変更 As Color = Color.LightYellow
    Public gcolF変更 As Color = Color.DarkGreen
    Public gcolB削除 As Color = Color.MistyRose
    Public gcolF削除 As Color = Color.Red
    Public gcolB印字 As Color = Color.Lavender
    Public gcolF印字 As Color = Color.Black
    Public gcolBフリー As Color = SystemColors.Control
    Public gcolFフリー As Color = Color.Black
    Public gstr新規処理 As String = "新規"
    Public gstr変更処理 As String = "変更"
    Public gstr削除処理 As String = "削除"

    'メッセージ
    Public gstrMsg仕入先不一致 As String = "仕入先が伝票の仕入先と一致しません。よろしいですか？"
    Public gstrMsg商品未登録 As String = "商品未登録です。"
    Public gstrMsg部門未登録 As String = "部門未登録です。"
    Public gstrMsg税区分不正 As String = "税区分が正しくありません。"
#End Region

    Public Sub Main()
        ' Visual styles must be enabled before the first form is created.
        Application.EnableVisualStyles()
        Application.Run(New frmH0322MT)
    End Sub

    ''' <summary>
    ''' 共通設定を読み込み、DBに接続して、画面が使うオブジェクトを作成する。False ならプログラムは終了する。
    ''' </summary>
    Public Function fncStartMain() As Boolean
        Try
            ' gobjCommDB must already exist, because the steps below read its Xml初期設定 and
            ' mcnnMate.
            gstrAPL_PATH = Application.StartupPath
            gstrPGMID = "H0322MT"

            With gobjCommDB.Xml初期設定
                ' Val reads the leading number, so "12abc" gives 12 and an empty or non-numeric
                ' value gives 0.
                gintIni会社 = CInt(Val(.XmlKaisya))
                gintIni店舗 = CInt(Val(.XmlTenpo))
                gintIni処理店舗 = CInt(Val(.XmlKoteiTenpo))
                gintIni端末 = CInt(Val(.XmlTanmatu))
                glngIni担当者 = CLng(Val(.Xml担当者))
                gintIni担当Level = CInt(Val(.Xml担当Level))
                gintIni伝票変更Pass = CInt(Val(.Xml変更Pass))
                gintIni伝票削除Pass = CInt(Val(.Xml削除Pass))
                ' Any nonzero number counts as True.
                gblnIni実行chk = (Val(.Xml実行chk) <> 0)
                gintIni合計検証 = CInt(Val(.Xml合計検証))
                gstrIniCSV_WRITE_PATHLast = If(.XmlCSV_WRITE_PATHLast, "")
            End With

            ' The connection is opened only when it is not already open, so repeated calls do not
            ' fail on an open connection.
            If gobjCommDB.mcnnMate.State <> ConnectionState.Open Then
                gobjCommDB.mcnnMate.Open()
            End If
            'システム設定は画面の初期化 (Load) で使うので接続の直後に読む。読めない時のメッセージは Shown の subInitDB が出す
            fncInitDB()

            ' If any constructor here throws, the objects after it stay Nothing and the Catch
            ' returns False.
            gobjSITZ = New clsSITZ.ClsSITZ
            gobjHACY = New clsHACY.ClsHACY
            gobjSYOHN = New clsSYOHN.mclsSYOHN
            gobjBumon = New clsBUMON.mclsBUMON
            gobjSiire = New clsSIIRE.mclsSIIRE
            gobjTanto = New clsTANTO.mclsTANTO
            gobjTag = New clsTAGTR.ClsTAGTR
            gobjTaxmf = New clsTAXMF.mclsTAXMF
            gobj共通TAX = New cls共通処理.mcls共通TAX
            gobjPassWord = New FrmPassWard.frmPassW
            gFrmMs_Get = New FrmMs_Get.frmMs_Get
            gFrmSyohn_Get = New FrmSyohn_Get.frmSyohn_Get
            mobjDENP_Get = New FrmDENP_Get.frmDENP_Get

            Return True
        Catch ex As Exception
            ' A failure at any step, whether reading settings, connecting or creating objects,
            ' shows this message, and the caller ends the program.
            MessageBox.Show("初期処理に失敗しました。" & vbCrLf & ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

End Module
