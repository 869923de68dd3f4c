' Drives a sales-budget trend report. This form is only a host: its Shown handler opens the shared
' range-input dialog gFrmプリント範囲, and the handlers below respond to that dialog's events. Load
' opens or reuses the database connection, hands it to every master-access object, reads the
' screen definition XML into the shared item, check-box, radio and header arrays, and builds two
' DataTables. When the run key is pressed, four data passes fetch purchases, stock, sales and
' previous-year sales through the aggregation form gFrm集計明細. Each pass folds that form's output
' rows into gdtbMain (keyed by store, group and department) and gdtbTenpoTotal (keyed by store),
' adding a row when a key is new and summing when it already exists.
Imports System.Data.OracleClient
Imports System.Xml
Imports System.Xml.Serialization

Public Class mFrmSK5004
    Public mtrnOracle As OracleTransaction
    ''' <summary>
    ''' FormClosed closes the connection only when this flag is True, so a connection that was
    ''' already open at Load is left open for whatever opened it.
    ''' </summary>
    Dim mblnDBOpen As Boolean                                   'Trueの時、クラス内でＤＢのオープンをしている場合

    '***********************************************************************************
    Private mstr画面定義_File As String = "\INI\SK5004_売上予算推移表.xml"                  'XML画面定義ファイル名
    Private mstrXml画面定義_File As String                                                  'XML画面定義ファイル名(FullPath)
    ''' <summary>
    ''' The same encoding is used to read the definition file and to write the default one, so a
    ''' file created by subXML_NoFile reads back unchanged.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS") '文字コード暗黙指定用
    ''' <summary>
    ''' Filled either by deserializing the definition file or by subXML_NoFile; Shown later reads
    ''' its Xmlプリンター field for the header.
    ''' </summary>
    Public mXml画面定義 As XmlData                                                          'XMLデータ取り込み用(画面定義)
    ''' <summary>
    ''' A single serializer for XmlData handles both reading the file and writing the defaults.
    ''' </summary>
    Private serializer As New XmlSerializer(GetType(XmlData))                               'XML設定ファイルアクセス定義
    '-----------------------------------------------
    'Const’宣言
    '-----------------------------------------------
    Const C_F終了 = 1           '終了
    Const C_F中止 = 3           '中止
    Const C_F印刷 = 5           '印刷(表示)
    Const C_F即印刷 = 6         '即印刷
    Const C_FＰＤＦ = 7         'ＰＤＦ
    Const C_FＣＳＶ = 8         'ＣＳＶ
    Const C_F実行 = 12          '実行
    Const C_F担当 = 13          '担当者
    Const C_F設定 = 17          '設定
    '--------------------------------
    '項目のINDEX(INDEX)
    Const C_店舗 = 1        '店舗
    Const C_年月 = 2        '年月
    Const C_日付 = 3        '年月日
    Const C_大分 = 4        '大分類
    Const C_分類 = 5        '分類
    Const C_部門 = 6        '部門
    Const C_仕入先 = 7      '仕入先
    Const C_メーカー = 8    'メーカー
    Const C_商品 = 9        '商品
    Const C_得意先 = 10     '得意先
    Const C_担当者 = 11     '担当者
    Const C_担当者変更 = 91 '担当者変更
    Const C_クラス = 12     'クラス
    Const C_委託 = 13       '委託
    Const C_レポート = 14   'レポート
    Const C_レジ = 15       'レジ
    Const C_品番 = 16       '品番
    Const C_カラー = 17     'カラー
    Const C_サイズ = 18     'サイズ
    Const C_季節 = 19       '季節
    Const C_年月日 = 20     '年月日
    Const C_年月日２ = 21   '年月日
    Const C_年月日３ = 22   '年月日
    Const C_年月日４ = 23   '年月日
    '-------------------
    '項目のINDEX(Flag)
    '-------------------
    Const C_店舗F = 1        '店舗
    Const C_年月F = 3       '年月
    Const C_日付F = 5        '年月日
    Const C_大分F = 7        '大分類
    Const C_分類F = 9        '分類
    Const C_部門F = 11        '部門
    Const C_仕入先F = 13      '仕入先
    Const C_メーカーF = 15    'メーカー
    Const C_商品F = 17     '商品
    Const C_得意先F = 19     '得意先
    Const C_担当者F = 21     '担当者
    Const C_クラスF = 23     'クラス
    Const C_委託F = 25       '委託
    Const C_レポートF = 27   'レポート
    Const C_レジF = 29       'レジ
    Const C_品番F = 31       '品番
    Const C_カラーF = 33     'カラー
    Const C_サイズF = 35     'サイズ
    Const C_季節F = 37       '季節
    Const C_年月日F = 39     '年月日
    Const C_年月日２F = 41   '年月日
    Const C_年月日３F = 43   '年月日
    Const C_年月日４F = 45   '年月日


    '----------------------
    'clsTANAKAN用（項目指定）
    '----------------------
    Const C_店舗T = 2        '店舗
    Const C_年月T = 4       '年月
    Const C_日付T = 6        '年月日
    Const C_大分T = 8        '大分類
    Const C_分類T = 10        '分類
    Const C_部門T = 12        '部門
    Const C_仕入先T = 14      '仕入先
    Const C_メーカーT = 16    'メーカー
    Const C_商品T = 18     '商品
    Const C_得意先T = 20     '得意先
    Const C_担当者T = 22     '担当者
    Const C_クラスT = 24     'クラス
    Const C_委託T = 26       '委託
    Const C_レポートT = 28   'レポート
    Const C_レジT = 30       'レジ
    Const C_品番T = 32       '品番
    Const C_カラーT = 34     'カラー
    Const C_サイズT = 36     'サイズ
    Const C_季節T = 38       '季節
    Const C_年月日T = 40     '年月日
    Const C_年月日２T = 42   '年月日
    Const C_年月日３T = 44   '年月日
    Const C_年月日４T = 46   '年月日

    'raidoButton略称
    '　　　　　　　年月 年月日
    Const C_チェック1 = 1
    Const C_チェック2 = 2
    'raidoButton略称
    '　　　　　　　　期間指定
    Const C_ラジオ1 = 1
    Const C_ラジオ2 = 2
    'Headerタイトル行
    '　　　　　　　　
    Const C_ヘッダー1 = 1
    Const C_ヘッダー2 = 2
    Const C_ヘッダー3 = 3
    Const C_ヘッダー4 = 4

    ''' <summary>
    ''' C_基本 is passed to the aggregation form both as its bar type and as the group number of
    ''' gPara基本(3).
    ''' </summary>
    Const C_基本 = 0
    Const C_バラ = 1
    '-----------------------------------------------
    'クラス変数定義
    '-----------------------------------------------
    Private mdecRec_Cnt As Decimal                 '対象件数(売上)
    Private mdecRec_Cnt_M As Decimal                 '対象件数(前年売上)
    Private mdecRec_Cnt_T As Decimal                 '対象件数(在庫)
    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer
    Private mstrCommand As String
    '-----------------------------------------------
    'プリント範囲ｸﾗｽのインスタンス作成
    '-----------------------------------------------
    <STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New mFrmSK5004)
    End Sub
    Private Sub mFrmSK5004_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '-----------------------------------------------
        '終了処理
        '-----------------------------------------------
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        gobjCommDB.psb共通終了()
        'oracle切断
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If

        ' After these assignments every shared object and form reached through these globals is
        ' Nothing, so no handler may use them once the form has closed.
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjDbnri = Nothing
        gobjBunri = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSiire = Nothing
        gobjMaker = Nothing
        gobjRegmf = Nothing
        gobjSystm = Nothing
        gobjClass = Nothing
        gobjSname = Nothing
        gobjTanakan = Nothing

        gFrmMs_Get = Nothing

        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing

    End Sub

    ''' <summary>
    ''' Start-up runs in a fixed order: common start, connection, settings, screen definition,
    ''' system master, DataTables, then name table. A failure in the common start or in the
    ''' connection shows a message and ends the whole process through End.
    ''' </summary>
    Private Sub mFrmSK5004_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '-----------------------------------------------
        'クラス変数定義
        '-----------------------------------------------
        gstrVER = "Ver " & Me.ProductVersion
        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' pfc共通開始 has to succeed before gobjCommDB.Xml初期設定 is read further down. End stops the
        ' application at once, so no other handler runs after it.
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If
        'DB接続
        If mcnnMate.State = ConnectionState.Closed Then
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            Else
                mcnnMate = gobjCommDB.mcnnMate '共通にコピー
            End If
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        ' Every master object and sub-form gets the same connection, and then the same common
        ' object. This must happen before the system master read and subGetSnameNM below, which go
        ' through these objects.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjDbnri.mcnnMate = gobjCommDB.mcnnMate
        gobjBunri.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjKmf.mcnnMate = gobjCommDB.mcnnMate
        gobjClass.mcnnMate = gobjCommDB.mcnnMate
        gobjSname.mcnnMate = gobjCommDB.mcnnMate
        gobjTanakan.mcnnMate = gobjCommDB.mcnnMate
        gobjRegmf.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        gobjTenpo.mobjcommDB = gobjCommDB
        gobjDbnri.mobjcommDB = gobjCommDB
        gobjBunri.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjRegmf.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjKmf.mobjcommDB = gobjCommDB
        gobjClass.mobjcommDB = gobjCommDB
        gobjSname.mobjcommDB = gobjCommDB
        gobjTanakan.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB


        '-----------------------------------------------
        '初期設定
        'ログインパスは左記を使用 [中央]共通設定ﾏｽﾀに登録 
        '-----------------------------------------------
        gobjCommDB.pfcGetSysdate() 'システム日付を取得する
        gintSTART_Date = gobjCommDB.mintSYSDATE  'システム日付
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time
        ' The settings arrive as strings and are converted with CInt, CLng and CBool. A value that
        ' cannot be converted raises InvalidCastException and stops Load.
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintInt複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル

        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG

        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)
        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)

        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)

        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)

        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gintIni下代表示 = CInt(gobjCommDB.Xml初期設定.Xml下代表示)

        ' Command() returns all command-line arguments as one string. It must be stored before
        ' subXml_画面定義_Read, because the conversion there splits it on commas into gudtCommandData.
        mstrCommand = Command()

        subXml_画面定義_Read()
        If Me.IsDisposed Then Exit Sub   'closed on message 90

        ' The company code must be set as the key before fncシステム_get. The fiscal-start and
        ' closing-day values read here are later given to gobj日付管理 in subプリント実行処理.
        gobjSystm.subシステム_Clear_All() '期首/締日などを取得
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        '-----------------------------------------------
        'DataTable設定
        '-----------------------------------------------
        subMainDataTable_Set()
        subTenpoTotalDataTable_Set()


        '-----------------------------------------------
        '各ｸﾗｽの名称を取得
        '-----------------------------------------------
        subGetSnameNM()
    End Sub

    Private Sub FrmSK5004_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The dialog is driven entirely by these events. Shown fires once per form instance, so
        ' each handler is attached once.
        If Me.IsDisposed Then Exit Sub   'Mono raises Shown even after a Close in Load
        '-----------------------------------------------
        'プリント範囲
        '-----------------------------------------------
        AddHandler gFrmプリント範囲.Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo   'ｲﾍﾞﾝﾄ:Shown
        AddHandler gFrmプリント範囲.Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out            'ｲﾍﾞﾝﾄ:画面出力
        AddHandler gFrmプリント範囲.Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn          'ｲﾍﾞﾝﾄ:文字入力
        AddHandler gFrmプリント範囲.Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost           'ｲﾍﾞﾝﾄ:ﾌｫｰｶｽ離脱
        AddHandler gFrmプリント範囲.Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg       'ｲﾍﾞﾝﾄ:文字変更
        AddHandler gFrmプリント範囲.Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg     'ｲﾍﾞﾝﾄ:ﾗｼﾞｵﾎﾞﾀﾝ
        AddHandler gFrmプリント範囲.Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg     'ｲﾍﾞﾝﾄ:ﾗｼﾞｵﾎﾞﾀﾝ
        AddHandler gFrmプリント範囲.Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg     'ｲﾍﾞﾝﾄ:ﾗｼﾞｵﾎﾞﾀﾝ
        AddHandler gFrmプリント範囲.Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg     'ｲﾍﾞﾝﾄ:ﾁｪｯｸﾎﾞｯｸｽ
        AddHandler gFrmプリント範囲.Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg     'ｲﾍﾞﾝﾄ:ﾁｪｯｸﾎﾞｯｸｽ
        AddHandler gFrmプリント範囲.Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go

        '-----------------------------------------------
        'プリント範囲画面の項目(XML定義より）・Commnadをセット
        '-----------------------------------------------
        With gFrmプリント範囲
            ' The dialog receives the relative definition file name, not the full path.
            .mstr画面定義_File = mstr画面定義_File

            ' Arrays are reference types, so the assignment after each ReDim replaces the resized
            ' array with the very array this form filled. The dialog and this form therefore read
            ' and write the same elements.
            ReDim .gudtCommandData(UBound(gudtCommandData) + 1)
            .gudtCommandData = gudtCommandData

            ReDim .gudtチェックボックス項目Data(UBound(gudtチェックボックス項目Data) + 1)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(UBound(gudtラジオボックス項目Data) + 1)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            '項目Dataテーブルセット
            ReDim .gudt項目Data(UBound(gudt項目Data) + 1)
            .gudt項目Data = gudt項目Data

            ' Row 0 of the item data is the title row. Its Memo1 field holds the report title, for
            ' example "売 上 予 算 推 移 表" in the default definition.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd()
            ' Both full-width and half-width spaces are removed from the title, so the default
            ' title becomes "売上予算推移表", placed after gstrPGMID.
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            ' Header slots 0 to 8 hold the title, program name, version and the labelled store,
            ' terminal and staff codes. Slot 11 holds the printer only when one is configured.
            .CntHP.mcntHP_Init()           'ヘッダー部クリア
            .CntHP.mcntHP_NAME(0) = gHeaderTitle        '処理名称
            .CntHP.mcntHP_NAME(1) = gstrName            'プログラム名称
            .CntHP.mcntHP_NAME(2) = gstrVER             'Version
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")  '店舗ｺｰﾄﾞ
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")  '端末ｺｰﾄﾞ
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")  '担当者ｺｰﾄﾞ
            ' subXML_NoFile writes an empty printer entry, so with the default definition slot 11
            ' stays as mcntHP_Init left it.
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター 'ﾌﾟﾘﾝﾄｺｰﾄﾞ 
            End If
            '↑ＸＭＬ設定ファイルのプリンター設定に変更(2013/11/13)
            .CntHP.mcntHP_Disp()           'ヘッダー部表示

            .CntFP.mcntFP_Init()           'ファンクション初期化

            ' Each key sets four things: enabled flag, key label, button text and colours. Stop
            ' (F3) starts disabled in the panel, while Exit, Run, Display, Print, PDF and CSV
            ' start enabled.
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(C_F終了) = True
            .CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
            .CntFP.mcntFPstrB_NAME(C_F終了) = "終了"
            .CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
            .CntFP.mcntFPcolFColor(C_F終了) = Color.Black
            .CntFP.mcntFPintF_FUNC(C_F中止) = False
            .CntFP.mcntFPstrL_NAME(C_F中止) = "F3"
            .CntFP.mcntFPstrB_NAME(C_F中止) = "中止"
            .CntFP.mcntFPcolBColor(C_F中止) = Color.LightPink
            .CntFP.mcntFPcolFColor(C_F中止) = Color.Red
            .CntFP.mcntFPintF_FUNC(C_F実行) = True
            .CntFP.mcntFPstrL_NAME(C_F実行) = "F12"
            .CntFP.mcntFPstrB_NAME(C_F実行) = "実行"
            .CntFP.mcntFPcolBColor(C_F実行) = Color.WhiteSmoke
            .CntFP.mcntFPcolFColor(C_F実行) = Color.DarkGreen
            .CntFP.mcntFPintF_FUNC(C_F印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F印刷) = "F5"
            .CntFP.mcntFPstrB_NAME(C_F印刷) = "表示"
            .CntFP.mcntFPcolBColor(C_F印刷) = gcolB表示
            .CntFP.mcntFPcolFColor(C_F印刷) = gcolF表示
            .CntFP.mcntFPintF_FUNC(C_F即印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F即印刷) = "F6"
            .CntFP.mcntFPstrB_NAME(C_F即印刷) = "即印字"
            .CntFP.mcntFPcolBColor(C_F即印刷) = gcolB即印字
            .CntFP.mcntFPcolFColor(C_F即印刷) = gcolF即印字
            .CntFP.mcntFPintF_FUNC(C_FＰＤＦ) = True
            .CntFP.mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
            .CntFP.mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ
            .CntFP.mcntFPintF_FUNC(C_FＣＳＶ) = True
            .CntFP.mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
            .CntFP.mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ

            '2013/04/15----
            .CntFP.mcntFPintF_FUNC(C_F担当) = False
            .CntFP.mcntFPstrL_NAME(C_F担当) = "F1 "
            .CntFP.mcntFPstrB_NAME(C_F担当) = "担当者"
            .CntFP.mcntFPcolBColor(C_F担当) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F担当) = Color.Black
            .CntFP.mcntFPintF_FUNC(C_F設定) = False
            .CntFP.mcntFPstrL_NAME(C_F設定) = "F5 "
            .CntFP.mcntFPstrB_NAME(C_F設定) = "設定"
            .CntFP.mcntFPcolBColor(C_F設定) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F設定) = Color.Black
            '---------------

            For intI As Integer = C_店舗 To C_クラスT
                .Fkey(intI) = .CntFP.mcntFPintF_FUNC(intI)

            Next
            ' The argument picks what the panel redraws. In this code 1 follows function-key
            ' changes, 5 follows message changes and 6 follows progress-bar changes.
            .CntFP.cntsubFP_Disp(1)     'ファンクション表示

            ' gFrmプリント範囲_Lost also resets this flag after each focus-lost event, so a cancel lasts
            ' for at most one check.
            .mblnChk_Cancel = False        'ﾁｪｯｸｷｬﾝｾﾙ初期化

            '2013/04/12ーーーー
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")

            .CntHP.mcntHP_Disp()           'ヘッダー部表示


            '2013/04/12ーーーーーーー
            'チェックボックス、ラジオボタンでFunctionキー制御されるため、初期設定が必要。
            'ファンクツョンキー制御が呼ばれる関係でチェックボックス、ラジオボタンの
            '初期表示の前に行う必要あり。
            .Fkey(C_F終了) = True         '終了
            .Fkey(C_F中止) = True         '中止
            .Fkey(C_F印刷) = False        '表示
            .Fkey(C_F即印刷) = False        '表示
            .Fkey(C_FＰＤＦ) = False         'ＰＤＦ
            .Fkey(C_FＣＳＶ) = False         'ＣＳＶ
            .Fkey(C_F実行) = True         '実行
            .Fkey(C_F担当) = True         '担当者
            .Fkey(C_F設定) = True         '設定

            .subFkey_Function()

            'チェックボックス、ラジオボタン初期設定
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm3_Chk = True
            ' The period radio default must be in place before ShowDialog, because the dialog
            ' builds its controls from these arrays when it opens.
            subCommand_処理()

            ' Blocks until the dialog closes. Everything the user does in between arrives through
            ' the event handlers attached above.
            .ShowDialog()

        End With
        '-----------------------------------------------
        '終了処理(次の画面の処理の妨げになるため）
        '-----------------------------------------------
        Me.Enabled = True   'Mono closes no disabled form
        ' Closing this form ends Application.Run in Main, which ends the program.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Chooses the initial option of the period radio group from the first command-line field, but
    ''' only when that group's definition Flag is 1.
    ''' </summary>
    Private Sub subCommand_処理()
        '-----------------------------------------------
        'フレーム指定あり
        '-----------------------------------------------
        With gFrmプリント範囲


            ' Index 2 is the period group (C_ラジオ2). The default definition row has Flag 0, so
            ' without a definition file nothing is pre-selected here.
            Dim i As Integer = 2
            If .gudtラジオボックス項目Data(i).mintFlag = 1 Then
                '初期化
                If gudtCommandData(C_ラジオ1).mstrConnand = Nothing Then
                    .gudtラジオボックス項目Data(i).mblnchkNm6_Chk = True
                ElseIf IsNumeric(gudtCommandData(C_ラジオ1).mstrConnand) Then
                    ' Fields "1" to "6" select that option, so "3" checks option 3. "0", any other
                    ' number and non-numeric text such as "abc" all fall back to option 6.
                    Select Case CInt((gudtCommandData(C_ラジオ1).mstrConnand))
                        Case 0

                            .gudtラジオボックス項目Data(i).mblnchkNm6_Chk = True
                        Case 1
                            .gudtラジオボックス項目Data(i).mblnchkNm1_Chk = True
                        Case 2
                            .gudtラジオボックス項目Data(i).mblnchkNm2_Chk = True
                        Case 3
                            .gudtラジオボックス項目Data(i).mblnchkNm3_Chk = True
                        Case 4
                            .gudtラジオボックス項目Data(i).mblnchkNm4_Chk = True
                        Case 5
                            .gudtラジオボックス項目Data(i).mblnchkNm5_Chk = True
                        Case 6
                            .gudtラジオボックス項目Data(i).mblnchkNm6_Chk = True
                        Case Else
                            .gudtラジオボックス項目Data(i).mblnchkNm6_Chk = True
                    End Select

                Else
                    .gudtラジオボックス項目Data(i).mblnchkNm6_Chk = True
                End If
            End If

        End With
    End Sub

#Region "XML項目定義関連"
    '****************************************************************************
    'ＸＭＬファイルから画面項目定義変換処理
    '****************************************************************************
    Private Sub subXml_画面定義_Read()
        '-----------------------------------------------
        'ＸＭＬファイルを読み込み、項目Dataに変換する
        '-----------------------------------------------

        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
        ' The full path is built from the start path plus the relative name. If the file is
        ' missing, defaults are written to that path and then parsed, so the next start reads the
        ' file instead.
        If System.IO.File.Exists(mstrXml画面定義_File) = True Then
            ' The reader is opened before Try, so both the success path and the Catch can close
            ' it.
            Dim sr01 As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                'XMLdataをFileから読み込み、逆シリアル化する()
                mXml画面定義 = CType(serializer.Deserialize(sr01), XmlData)
                sr01.Close()
                subXml_to_項目Data()
            Catch ex As Exception
                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then  'FK
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                sr01.Close()
                Me.Enabled = True   'Mono closes no disabled form
                Me.Close()
            End Try
        Else
            subXML_NoFile() 'ファイルがない場合 (固定データ)
            subXml_to_項目Data()
        End If
    End Sub

    '****************************************************************************
    'ＸＭＬファイルがない場合の初期データ
    '****************************************************************************
    Private Sub subXML_NoFile()
        ' Xml名称 is never parsed. It documents the column order that every item row follows, which
        ' is why sub各項目定義変換処理 reads Name at position 1, Flag at 2, ToTxtFlag at 12, InitFrom and
        ' InitTo at 13 and 14, and Memo1 at 17.
        mXml画面定義.Xml名称 = "Dummy,Name              ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"

        ' The title row has Flag 1, so subプリント実行処理 calls subMainTable_New_Set. Its Memo1 is the
        ' title that Shown puts in the header and the window caption.
        mXml画面定義.Xmlタイトル = "Dummy,              ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,売 上 予 算 推 移 表                                     ,                  ,"

        ' Flag "0010" converts to 10, so the store item follows the multi-select branches (Flag 10
        ' or 11) in the filter builders. The valid range is 0 to 99999.
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:      ,0010,003,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"

        ' Flag 0 turns an item off: no filter builder adds a condition for it, and its ToTxtFlag
        ' is stored as 0.
        mXml画面定義.Xml年月 = "Dummy,基準年月*:        ,0000,000,0220,0280,0000,0001,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"

        mXml画面定義.Xml日付 = "Dummy,売上対象期間*:    ,0000,001,0220,0332,0000,0001,0900,00000,0002,日付                  ,000000001,0000000000000,0000099999999,0000000007,00000000,売上対象期間を設定してください。                                   ,                  ,"

        mXml画面定義.Xml大分類 = "Dummy,大分類*:        ,0000,004,0220,0234,0000,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"

        mXml画面定義.Xml分類 = "Dummy,分類*:            ,0000,005,0220,0286,0000,0001,0006,00000,0000,分類                  ,000000000,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"

        mXml画面定義.Xml部門 = "Dummy,部門*:            ,0000,006,0220,0336,0000,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"

        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:        ,0000,007,0220,0386,0000,0001,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"


        mXml画面定義.Xmlメーカー = "Dummy,ブランド*:    ,0000,008,0220,0386,0000,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"

        mXml画面定義.Xml商品 = "Dummy,商品*:            ,0000,010,0220,0498,0000,0001,0101,00001,0000,商品　　              ,000000001,0000000000000,0999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"

        mXml画面定義.Xml得意先 = "Dummy,得意先*:        ,0000,012,0220,0554,0000,0001,0022,00001,0000,得意先　              ,000000001,0000000000000,0999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"

        mXml画面定義.Xml担当者 = "Dummy,担当者*:      　,0000,011,0220,0234,0000,0001,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"


        mXml画面定義.Xmlクラス = "Dummy,クラス*:      　,0000,009,0220,0498,0000,0001,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"

        mXml画面定義.Xml委託 = "Dummy,委託:        　   ,0000,019,0220,0554,0000,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"

        mXml画面定義.Xmlレポート = "Dummy,順位:         ,0000,015,0220,0286,0000,0001,0999,00001,0000,レポート　            ,000000000,0000000000000,0000000000999,0000000003,00000001,順位を設定してください。　                      　　       ,                  ,"

        mXml画面定義.Xmlレジ = "Dummy,レジ番号:         ,0000,020,0220,0430,0000,0001,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

        ' The part-number row has a blank InitFrom and a run of z characters as InitTo. This is
        ' why its bounds are kept as strings rather than converted with CLng.
        mXml画面定義.Xml品番 = "Dummy,品番*: 　   　　　,0000,021,0220,0436,0000,0001,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"

        mXml画面定義.Xmlカラー = "Dummy,カラー*:      　,0000,021,0220,0286,0000,0001,0999,00001,0000,カラー　　            ,000000000,0000000000000,0000000000999,0000000003,00000001,カラーを設定してください。　　　　　　　　　　　　     ,                  ,"

        mXml画面定義.Xmlサイズ = "Dummy,サイズ*:    　　,0000,021,0220,0486,0000,0001,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"

        ' Flag 10 puts the season item on the multi-select path, which collects codes from the
        ' season selection form.
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　   ,0010,021,0220,0176,0002,0001,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"

        ' Flag 1 on this row makes Fnc商品ﾏｽﾀﾃﾞｰﾀ取得 add an SSDATE range taken from the 年月日 boxes.
        mXml画面定義.Xml年月日 = "Dummy,仕入対象期間*:  ,0001,001,0220,0228,0003,0001,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000010,00000000,仕入対象期間を設定してください。                                 ,                  ,"

        mXml画面定義.Xml年月日２ = "Dummy,在庫基準日*:  ,0001,001,0220,0305,0005,0001,0900,00000,0002,年月日                ,000000000,0000000000000,0000099999999,0000000010,00000000,在庫基準日を設定してください。                                 ,                  ,"

        mXml画面定義.Xml年月日３ = "Dummy,売上対象期間*:,0001,001,0220,0350,0006,0001,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000010,00000000,売上対象期間を設定してください。                                 ,                  ,"

        ' Flag 1 on this row makes Fnc在庫用TANAKAN_Set add an SSDATE range taken from the 年月日４
        ' boxes.
        mXml画面定義.Xml年月日４ = "Dummy,在庫対象仕入* ,0001,001,0220,0280,0004,0001,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"

        ' Layout of a check or radio row: Dummy, group flag, group caption, X, Y, width, height,
        ' then six blocks of box flag, X, Y and caption. Here box 3 is captioned 店舗合計 and has flag
        ' 1.
        mXml画面定義.Xmlチェック1 = "Dummy,0,プリント店舗,270,420,590,062,1,152,024,個別店舗,1,304,024,事業部合計,1,456,024,店舗合計,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"

        mXml画面定義.Xmlチェック2 = "Dummy,0,プリント店舗,222,400,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"

        mXml画面定義.Xmlラジオ1 = "　Dummy,1,ﾍﾞｽﾄ・ﾜｰｽﾄ  ,270,490,590,062,1,152,024,ﾍﾞｽﾄ    ,1,388,024,ﾜｰｽﾄ    ,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"


        ' Group flag 0 means subCommand_処理 leaves this period group alone. All six options have
        ' flag 1.
        mXml画面定義.Xmlラジオ2 = "　Dummy,0,期間指定    ,030,114,220,300,1,060,040,日 次   ,1,060,080,週      ,1,060,120,月　次  ,1,060,160,４半期  ,1,060,200,年　次  ,1,060,240,期間指定,"

        ' Header rows give captions 1 to 30 at field positions 1 to 30. The trailing commas pad
        ' each row so that Split returns at least 31 elements, which the header parser needs.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,ｱｲﾃﾑ区分,仕入予算,仕入（上代）,仕予算比,仕構成比,在庫（上代）,在構成比,売上予算（上代）,実売,売予算比,売構成比,ﾛｽ,ﾛｽ率,粗利率,前年比,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,    ,        ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,部門,部門名称,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"


        'プリンターの指定については、クライアント側に設定ファイル内に格納され、XMLファイル側にはなし(2013/11/13)
        mXml画面定義.Xmlプリンター = ""

        ' False means overwrite, not append, so the defaults create the file, or replace it if one
        ' appeared since the existence check.
        Dim sr01 As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(sr01, mXml画面定義)
        sr01.Close()


    End Sub

    ''' <summary>
    ''' Splits every definition row on commas and parses it into its slot: the title into item row
    ''' 0, and each item, check group, radio group and header row into the index named by its
    ''' constant. Each row must have enough fields, or the parser for that row raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        Dim lngI As Long
        Dim strHead画面 As String
        Dim sary_画面() As String
        Dim strRecord() As String


        '基本情報変換処理
        '-----------------------------------------------
        gudt項目Data(0).mintHome = 14     'Home指定 Max_length
        sary_画面 = Split(mXml画面定義.Xmlタイトル, ",")
        sub各項目定義変換処理(sary_画面, 0)
        '↑ここまで

        sary_画面 = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(sary_画面, C_店舗)

        sary_画面 = Split(mXml画面定義.Xml年月, ",")
        sub各項目定義変換処理(sary_画面, C_年月)

        sary_画面 = Split(mXml画面定義.Xml日付, ",")
        sub各項目定義変換処理(sary_画面, C_日付)

        sary_画面 = Split(mXml画面定義.Xml大分類, ",")
        sub各項目定義変換処理(sary_画面, C_大分)

        sary_画面 = Split(mXml画面定義.Xml分類, ",")
        sub各項目定義変換処理(sary_画面, C_分類)

        sary_画面 = Split(mXml画面定義.Xml部門, ",")
        sub各項目定義変換処理(sary_画面, C_部門)

        sary_画面 = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(sary_画面, C_仕入先)


        sary_画面 = Split(mXml画面定義.Xmlメーカー, ",")
        sub各項目定義変換処理(sary_画面, C_メーカー)

        sary_画面 = Split(mXml画面定義.Xml商品, ",")
        sub各項目定義変換処理(sary_画面, C_商品)

        sary_画面 = Split(mXml画面定義.Xml得意先, ",")
        sub各項目定義変換処理(sary_画面, C_得意先)


        sary_画面 = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(sary_画面, C_担当者)


        sary_画面 = Split(mXml画面定義.Xmlクラス, ",")
        sub各項目定義変換処理(sary_画面, C_クラス)

        sary_画面 = Split(mXml画面定義.Xml委託, ",")
        sub各項目定義変換処理(sary_画面, C_委託)

        sary_画面 = Split(mXml画面定義.Xmlレポート, ",")
        sub各項目定義変換処理(sary_画面, C_レポート)

        sary_画面 = Split(mXml画面定義.Xmlレジ, ",")
        sub各項目定義変換処理(sary_画面, C_レジ)

        sary_画面 = Split(mXml画面定義.Xml品番, ",")
        sub各項目定義変換処理(sary_画面, C_品番)

        sary_画面 = Split(mXml画面定義.Xmlカラー, ",")
        sub各項目定義変換処理(sary_画面, C_カラー)

        sary_画面 = Split(mXml画面定義.Xmlサイズ, ",")
        sub各項目定義変換処理(sary_画面, C_サイズ)


        sary_画面 = Split(mXml画面定義.Xml季節, ",")
        sub各項目定義変換処理(sary_画面, C_季節)


        sary_画面 = Split(mXml画面定義.Xml年月日, ",")
        sub各項目定義変換処理(sary_画面, C_年月日)


        sary_画面 = Split(mXml画面定義.Xml年月日２, ",")
        sub各項目定義変換処理(sary_画面, C_年月日２)

        sary_画面 = Split(mXml画面定義.Xml年月日３, ",")
        sub各項目定義変換処理(sary_画面, C_年月日３)

        sary_画面 = Split(mXml画面定義.Xml年月日４, ",")
        sub各項目定義変換処理(sary_画面, C_年月日４)

        'チェックボックスデーター変換処理
        '-----------------------------------------------
        sary_画面 = Split(mXml画面定義.Xmlチェック1, ",")
        subチェックボックス定義変換処理(sary_画面, C_チェック1)

        sary_画面 = Split(mXml画面定義.Xmlチェック2, ",")
        subチェックボックス定義変換処理(sary_画面, C_チェック2)


        'ラジオボックスデーター変換処理
        '-----------------------------------------------
        sary_画面 = Split(mXml画面定義.Xmlラジオ1, ",")
        subラジオボックス定義変換処理(sary_画面, C_ラジオ1)

        sary_画面 = Split(mXml画面定義.Xmlラジオ2, ",")
        subラジオボックス定義変換処理(sary_画面, C_ラジオ2)

        '帳票ヘッダーデーター変換処理
        '-----------------------------------------------
        sary_画面 = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        sub帳票ヘッダー項目定義変換処理(sary_画面, C_ヘッダー1)

        sary_画面 = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        sub帳票ヘッダー項目定義変換処理(sary_画面, C_ヘッダー2)

        sary_画面 = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        sub帳票ヘッダー項目定義変換処理(sary_画面, C_ヘッダー3)

        sary_画面 = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        sub帳票ヘッダー項目定義変換処理(sary_画面, C_ヘッダー4)

        'プリンター設定
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        'Command用変換処理
        'Commandを分割
        sary_画面 = Split(mstrCommand, ",")
        ' Split of an empty command line gives one empty element, so only slot 1 is written, with
        ' "".
        subＣｏｍｍａｎｄ項目定義変換処理(sary_画面)


    End Sub


    ''' <summary>
    ''' Command用変換処理
    ''' </summary>
    ''' <param name="strData">分割されたCSV文字列配列変数</param>
    ''' <remarks></remarks>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)

        Dim i As Integer

        ' Only the first five fields are used, and they go to slots 1 to 5. Extra fields are
        ' ignored, and slots for missing fields are not written.
        For i = 0 To strData.GetUpperBound(0)
            Select Case i

                Case 0  '実行１
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1  '実行２
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2  'ヘッダータイトル１
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3  'ヘッダータイトル２
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4  'ヘッダータイトル３
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next i

    End Sub

    ''' <summary>
    ''' Header caption n comes from field n for n = 1 to 30. The named constants only supply the
    ''' positions, from C_店舗 = 1 through C_レジT = 30.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(C_店舗)
            .mstrHeaderNm2 = strData(C_年月)
            .mstrHeaderNm3 = strData(C_日付)
            .mstrHeaderNm4 = strData(C_大分)
            .mstrHeaderNm5 = strData(C_分類)
            .mstrHeaderNm6 = strData(C_部門)
            .mstrHeaderNm7 = strData(C_仕入先)
            .mstrHeaderNm8 = strData(C_メーカー)
            .mstrHeaderNm9 = strData(C_商品)
            .mstrHeaderNm10 = strData(C_得意先)
            .mstrHeaderNm11 = strData(C_担当者)
            .mstrHeaderNm12 = strData(C_クラス)
            .mstrHeaderNm13 = strData(C_委託)
            .mstrHeaderNm14 = strData(C_レポート)
            .mstrHeaderNm15 = strData(C_レジ)
            .mstrHeaderNm16 = strData(C_品番)
            .mstrHeaderNm17 = strData(C_カラー)
            .mstrHeaderNm18 = strData(C_サイズ)
            .mstrHeaderNm19 = strData(C_季節)
            .mstrHeaderNm20 = strData(C_年月日)
            .mstrHeaderNm21 = strData(C_年月日２)
            .mstrHeaderNm22 = strData(C_年月日３)
            .mstrHeaderNm23 = strData(C_年月日４)
            .mstrHeaderNm24 = strData(C_クラスT)
            .mstrHeaderNm25 = strData(C_委託F)
            .mstrHeaderNm26 = strData(C_委託T)
            .mstrHeaderNm27 = strData(C_レポートF)
            .mstrHeaderNm28 = strData(C_レポートT)
            .mstrHeaderNm29 = strData(C_レジF)
            .mstrHeaderNm30 = strData(C_レジT)

        End With
    End Sub

    ''' <summary>
    ''' Converts one check-group row into flag, caption and geometry values using the layout
    ''' described in subXML_NoFile. CBool accepts the numeric strings "1" and "0", and CInt fails on
    ''' blank coordinates.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudtチェックボックス項目Data(intI)
            .mintFlag = CInt(strData(C_店舗)) '1
            .mstrGbxNm = strData(C_年月)
            .mintLocationX = CInt(strData(C_日付))
            .mintLocationY = CInt(strData(C_大分))
            .mintSizeWidth = CInt(strData(C_分類))
            .mintSizeHeight = CInt(strData(C_部門))
            .mblnchkNm1Flag = CBool(strData(C_仕入先))
            .mintchkNm1_X = CInt(strData(C_メーカー))
            .mintchkNm1_Y = CInt(strData(C_商品))
            .mstrchkNm1 = strData(C_得意先)
            .mblnchkNm2Flag = CBool(strData(C_担当者))
            .mintchkNm2_X = CInt(strData(C_クラス))
            .mintchkNm2_Y = CInt(strData(C_委託))
            .mstrchkNm2 = strData(C_レポート)
            .mblnchkNm3Flag = CBool(strData(C_レジ))
            .mintchkNm3_X = CInt(strData(C_品番))
            .mintchkNm3_Y = CInt(strData(C_カラー))
            .mstrchkNm3 = strData(C_サイズ)
            .mblnchkNm4Flag = CBool(strData(C_季節))
            .mintchkNm4_X = CInt(strData(C_年月日))
            .mintchkNm4_Y = CInt(strData(C_年月日２))
            .mstrchkNm4 = strData(C_年月日３)
            .mblnchkNm5Flag = CBool(strData(C_年月日４))
            .mintchkNm5_X = CInt(strData(C_クラスT))
            .mintchkNm5_Y = CInt(strData(C_委託F))
            .mstrchkNm5 = strData(C_委託T)
            .mblnchkNm6Flag = CBool(strData(C_レポートF))
            .mintchkNm6_X = CInt(strData(C_レポートT))
            .mintchkNm6_Y = CInt(strData(C_レジF))
            .mstrchkNm6 = strData(C_レジT)

        End With
    End Sub

    ''' <summary>
    ''' Radio rows use exactly the same 30-field layout as check rows, so the conversion is the same
    ''' apart from the target array.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudtラジオボックス項目Data(intI)
            .mintFlag = CInt(strData(C_店舗)) '1
            .mstrGbxNm = strData(C_年月)
            .mintLocationX = CInt(strData(C_日付))
            .mintLocationY = CInt(strData(C_大分))
            .mintSizeWidth = CInt(strData(C_分類))
            .mintSizeHeight = CInt(strData(C_部門))
            .mblnchkNm1Flag = CBool(strData(C_仕入先))
            .mintchkNm1_X = CInt(strData(C_メーカー))
            .mintchkNm1_Y = CInt(strData(C_商品))
            .mstrchkNm1 = strData(C_得意先)
            .mblnchkNm2Flag = CBool(strData(C_担当者))
            .mintchkNm2_X = CInt(strData(C_クラス))
            .mintchkNm2_Y = CInt(strData(C_委託))
            .mstrchkNm2 = strData(C_レポート)
            .mblnchkNm3Flag = CBool(strData(C_レジ))
            .mintchkNm3_X = CInt(strData(C_品番))
            .mintchkNm3_Y = CInt(strData(C_カラー))
            .mstrchkNm3 = strData(C_サイズ)
            .mblnchkNm4Flag = CBool(strData(C_季節))
            .mintchkNm4_X = CInt(strData(C_年月日))
            .mintchkNm4_Y = CInt(strData(C_年月日２))
            .mstrchkNm4 = strData(C_年月日３)
            .mblnchkNm5Flag = CBool(strData(C_年月日４))
            .mintchkNm5_X = CInt(strData(C_クラスT))
            .mintchkNm5_Y = CInt(strData(C_委託F))
            .mstrchkNm5 = strData(C_委託T)
            .mblnchkNm6Flag = CBool(strData(C_レポートF))
            .mintchkNm6_X = CInt(strData(C_レポートT))
            .mintchkNm6_Y = CInt(strData(C_レジF))
            .mstrchkNm6 = strData(C_レジT)

        End With

    End Sub


    ''' <summary>
    ''' Converts one item row into its slot of gudt項目Data using the column order shown in Xml名称.
    ''' Position 2 is the Flag: 0 is off, 1 is a From/To range, and 10 or 11 is a multi-select list.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudt項目Data(intI)
            .mstrName = strData(C_店舗)
            .mintFlag = CInt(strData(C_年月)) '1
            .mintKey = CInt(strData(C_日付))
            .mintPosX = CInt(strData(C_大分))
            .mintPosY = CInt(strData(C_分類))
            .mintIndex = CInt(strData(C_部門))
            .mintTabStop = CInt(strData(C_仕入先))
            .mintHome = CInt(strData(C_メーカー))
            .mintOrder = CInt(strData(C_商品))
            .mintNoteFlag = CInt(strData(C_得意先))
            .mstrNoteContents = strData(C_担当者)
            ' ToTxtFlag is kept only for Flag 1. For off items and multi-select items it is forced
            ' to 0, so only range items can open a To box.
            If .mintFlag = 1 Then
                .mintToTxtFlag = CInt(strData(C_クラス))
            Else
                .mintToTxtFlag = 0
            End If
            ' Part numbers are alphanumeric, so their bounds stay as trimmed strings. Every other
            ' item converts its bounds with CLng, which fails on a blank field.
            If intI = C_品番 Then
                .mstrInitFrom = strData(C_委託).Trim
                .mstrInitTo = strData(C_レポート).Trim
            Else
                .mlngInitFrom = CLng(strData(C_委託))
                .mlngInitTo = CLng(strData(C_レポート))
            End If
            .mintNnsMaxByte = CInt(strData(C_レジ))
            .mintCopyFlag = CInt(strData(C_品番))
            .mstrMemo1 = strData(C_カラー)
            .mstrMemo2 = strData(C_サイズ)

        End With
    End Sub

    ''' <summary>
    ''' XmlSerializer writes each public field as an element named after the field. Renaming a field
    ''' therefore stops existing definition files from filling it.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String

        Public Xmlタイトル As String

        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xml品番 As String
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String
        Public Xml年月日 As String
        Public Xml年月日２ As String
        Public Xml年月日３ As String
        Public Xml年月日４ As String

        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String

        '帳票ヘッダー　2013/06/12
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String

        Public Xmlプリンター As String

    End Structure

#End Region

    ''' <summary>
    ''' Builds the name lookup table gdtbSname and fills it from the name master for the configured
    ''' company.
    ''' </summary>
    Private Sub subGetSnameNM()
        '-----------------------------------------------
        'Sname名称取得
        '-----------------------------------------------
        Dim strKey As String = ""
        Dim mclData(1) As DataColumn

        '-----------------------------------------------
        'Sname名称取得
        '-----------------------------------------------
        '指定されたコード(CodeC)配列をリターンする
        '-----------------------------------------------
        With gobjSname
            .mintKaisya = gintIni会社
            ' MAIN and SUB together form the primary key, so rows can be looked up with a
            ' two-value Rows.Find, and a duplicate MAIN/SUB pair cannot be added.
            mclData(0) = gdtbSname.Columns.Add("MAIN", GetType(Integer))
            mclData(1) = gdtbSname.Columns.Add("SUB", GetType(Long))
            gdtbSname.PrimaryKey = mclData
            gdtbSname.Columns.Add("NM", GetType(String))
            ' The fill runs after the key and NM column exist, so the loaded rows are checked
            ' against that key.
            .fncSQL_DataTable_Index_Get(gdtbSname)
        End With

    End Sub
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer) 'FrmControlData表示用ｲﾍﾞﾝﾄ
        Select Case e

            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Runs once the dialog is visible, and sets up the stock-date (２) and sales-period (３) boxes.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()
        '-----------------------------------------------
        'GoなのでShow後に行う処理を実行します。
        '-----------------------------------------------
        With gFrmプリント範囲
            ' Hides radio group 1, which holds the best/worst choice in the default definition.
            .gbox_rbn_1.Visible = False
            ' Both boxes of each date pair get the same limits, so From and To accept the same
            ' values.
            .txt年月日２From.NnsMaxValue = 22222222
            .txt年月日２From.NnsMinValue = 1
            .txt年月日２To.NnsMaxValue = 22222222
            .txt年月日２To.NnsMinValue = 1

            ' "####/##/##" inserts slashes into the eight-digit system date: yyyymmdd becomes
            ' yyyy/mm/dd. This is the form that later code strips back to digits with Replace.
            .txt年月日２From.Text = Format(gintSTART_Date, "####/##/##")

            '↑移動(2013/10/06)
            .txt年月日３From.NnsMaxValue = 22222222
            .txt年月日３From.NnsMinValue = 1
            .txt年月日３To.NnsMaxValue = 22222222
            .txt年月日３To.NnsMinValue = 1

            .txt年月日３From.Text = Format(gintSTART_Date, "####/##/##")           '移動(2013/10/06)
            .txt年月日３To.Text = Format(gintSTART_Date, "####/##/##")

            '-----------------------------------------------

        End With

        ' With processing store 99999, the focus moves only when the store item is multi-select
        ' (Flag 10 or 11). With any fixed processing store it always moves to the purchase-date
        ' From box.
        If gintIni処理店舗 = 99999 Then
            If gudt項目Data(C_店舗).mintFlag = 10 Or gudt項目Data(C_店舗).mintFlag = 11 Then
                gFrmプリント範囲.txt年月日From.Focus()
                gFrmプリント範囲.txt年月日From.SelectAll()
            End If
        Else
            gFrmプリント範囲.txt年月日From.Focus()
            gFrmプリント範囲.txt年月日From.SelectAll()
        End If

    End Sub

    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        With gFrmプリント範囲
            Select Case e

                Case Else
            End Select
        End With
    End Sub

    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        ' The dialog can raise this event after FormClosed has set the globals to Nothing. The
        ' guard stops the handler from touching a released form.
        If gFrmプリント範囲 Is Nothing Then
            Exit Sub
        End If
        '-----------------------------------------------
        'フォーカスlost時のｲﾍﾞﾝﾄ
        '-----------------------------------------------
        With gFrmプリント範囲
            If .mblnChk_Cancel = False Then
                Select Case e

                    Case Else
                End Select
            End If
            ' The reset runs whether or not the check was skipped, so each cancel request covers a
            ' single focus-lost event.
            .mblnChk_Cancel = False     'ﾁｪｯｸｷｬﾝｾﾙ初期化

        End With

    End Sub

    ''' <summary>
    ''' The radio and check handlers receive the button number but act on no value. The report reads
    ''' the dialog's state directly instead, for example chk1_3 in subプリント実行処理.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        'raddioButton変更
        Select Case e
            Case 1

            Case 2

            Case 3
            Case 4
            Case 5
        End Select

    End Sub

    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        'raddioButton変更

        Select Case e
            Case 1

            Case 2

            Case 3
            Case 4
            Case 5
        End Select

    End Sub
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        'raddioButton変更

        Select Case e
            Case 1

            Case 2

            Case 3
            Case 4
            Case 5
        End Select

    End Sub

    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        'CheckBox On WAR用
        Select Case e
            Case 1

            Case 2

            Case 3
            Case 4
            Case 5
        End Select

    End Sub

    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        'CheckBox not WAR用
        Select Case e
            Case 1

            Case 2

            Case 3
            Case 4
            Case 5
        End Select

    End Sub

    Public Sub gFrmプリント範囲_Disp_New_Go()
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '　機能：プリント範囲の画面を再表示後処理
        '　引数：なし
        '　戻値：なし
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '2012/01/02----
        If gintIni処理店舗 = 99999 Then
            ' The same conditions as in ShownGo decide whether anything happens. With processing
            ' store 99999 and a store Flag other than 10 or 11, neither the focus nor the date
            ' defaults are reset.
            If gudt項目Data(C_店舗).mintFlag = 10 Or gudt項目Data(C_店舗).mintFlag = 11 Then
                gFrmプリント範囲.txt年月日From.Focus()
                gFrmプリント範囲.txt年月日From.SelectAll()

                gFrmプリント範囲.txt年月日２From.NnsMaxValue = 22222222
                gFrmプリント範囲.txt年月日２From.NnsMinValue = 1
                gFrmプリント範囲.txt年月日２To.NnsMaxValue = 22222222
                gFrmプリント範囲.txt年月日２To.NnsMinValue = 1

                gFrmプリント範囲.txt年月日３From.NnsMaxValue = 22222222
                gFrmプリント範囲.txt年月日３From.NnsMinValue = 1
                gFrmプリント範囲.txt年月日３To.NnsMaxValue = 22222222
                gFrmプリント範囲.txt年月日３To.NnsMinValue = 1

                ' When the dialog is shown again, the stock-date From and both sales-period boxes
                ' go back to the system date.
                gFrmプリント範囲.txt年月日２From.Text = Format(gintSTART_Date, "####/##/##")           '移動(2013/10/06)
                gFrmプリント範囲.txt年月日３From.Text = Format(gintSTART_Date, "####/##/##")
                gFrmプリント範囲.txt年月日３To.Text = Format(gintSTART_Date, "####/##/##")
            End If
        Else
            gFrmプリント範囲.txt年月日From.Focus()
            gFrmプリント範囲.txt年月日From.SelectAll()

            gFrmプリント範囲.txt年月日２From.NnsMaxValue = 22222222
            gFrmプリント範囲.txt年月日２From.NnsMinValue = 1
            gFrmプリント範囲.txt年月日２To.NnsMaxValue = 22222222
            gFrmプリント範囲.txt年月日２To.NnsMinValue = 1

            gFrmプリント範囲.txt年月日３From.NnsMaxValue = 22222222
            gFrmプリント範囲.txt年月日３From.NnsMinValue = 1
            gFrmプリント範囲.txt年月日３To.NnsMaxValue = 22222222
            gFrmプリント範囲.txt年月日３To.NnsMinValue = 1

            gFrmプリント範囲.txt年月日２From.Text = Format(gintSTART_Date, "####/##/##")           '移動(2013/10/06)
            gFrmプリント範囲.txt年月日３From.Text = Format(gintSTART_Date, "####/##/##")
            gFrmプリント範囲.txt年月日３To.Text = Format(gintSTART_Date, "####/##/##")

        End If

    End Sub

#Region "DataTableのセット"
    Private Sub subMainDataTable_Set()
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '　機能：DataTableのセット(表示用)
        '　引数：なし
        '　戻値：なし
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        gdtbMain.Clear() 'データクリア
        ' TENPO, BUNRI and BUMON form the primary key, so subRowData_Syori can find the running
        ' total for a store, group and department with one Rows.Find.
        Dim myCol(2) As DataColumn
        '主キー作成
        myCol(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))   '店舗コード 
        myCol(1) = gdtbMain.Columns.Add("BUNRI", GetType(Integer))   '事業部
        myCol(2) = gdtbMain.Columns.Add("BUMON", GetType(Integer))   '部門
        ' Key defaults of 0 give a new row a valid key even before its values are set.
        gdtbMain.Columns("TENPO").DefaultValue = 0                   '店舗コード 
        gdtbMain.Columns("BUNRI").DefaultValue = 0                   '事業部
        gdtbMain.Columns("BUMON").DefaultValue = 0                   '部門

        gdtbMain.PrimaryKey = myCol
        '通常項目作成
        gdtbMain.Columns.Add("SIR_YOS", GetType(Decimal))     '仕予算項目作成(2013/10/09)
        gdtbMain.Columns("SIR_YOS").DefaultValue = 0       '仕予算(2013/10/09)
        gdtbMain.Columns.Add("SIR_UKEI", GetType(Decimal))     '仕入金額項目作成
        gdtbMain.Columns("SIR_UKEI").DefaultValue = 0       '仕入金額
        gdtbMain.Columns.Add("ZAI_UKEI", GetType(Decimal))     '在庫金額項目作成
        gdtbMain.Columns("ZAI_UKEI").DefaultValue = 0       '在庫金額
        gdtbMain.Columns.Add("URI_YOS", GetType(Decimal))      '売上予算項目作成
        gdtbMain.Columns("URI_YOS").DefaultValue = 0        '売上予算
        gdtbMain.Columns.Add("URI", GetType(Decimal))          '売上金額項目作成
        gdtbMain.Columns("URI").DefaultValue = 0            '売上金額
        gdtbMain.Columns.Add("D_URI", GetType(Decimal))          '売上値引項目作成
        gdtbMain.Columns("D_URI").DefaultValue = 0            '売上値引
        gdtbMain.Columns.Add("LOSS", GetType(Decimal))          'ロス項目作成
        gdtbMain.Columns("LOSS").DefaultValue = 0            'ロス
        gdtbMain.Columns.Add("ARA_KIN", GetType(Decimal))          '荒利項目作成
        gdtbMain.Columns("ARA_KIN").DefaultValue = 0            '荒利
        gdtbMain.Columns.Add("Z_URI", GetType(Decimal))          '前年項目作成
        gdtbMain.Columns("Z_URI").DefaultValue = 0            '前年
    End Sub

    ''' <summary>
    ''' Per-store totals with TENPO as the only key. It holds purchases, stock and sales but no
    ''' previous-year figure.
    ''' </summary>
    Private Sub subTenpoTotalDataTable_Set()
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '　機能：DataTableのセット(表示用)
        '　引数：なし
        '　戻値：なし
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        gdtbTenpoTotal.Clear() 'データクリア
        Dim myCol(0) As DataColumn
        '主キー作成
        myCol(0) = gdtbTenpoTotal.Columns.Add("TENPO", GetType(Integer))   '店舗コード 
        gdtbTenpoTotal.Columns("TENPO").DefaultValue = 0                   '店舗コード 

        gdtbTenpoTotal.PrimaryKey = myCol
        '通常項目作成
        gdtbTenpoTotal.Columns.Add("SIR_UKEI", GetType(Decimal))     '仕入金額項目作成
        gdtbTenpoTotal.Columns("SIR_UKEI").DefaultValue = 0       '仕入金額
        gdtbTenpoTotal.Columns.Add("ZAI_UKEI", GetType(Decimal))     '在庫金額項目作成
        gdtbTenpoTotal.Columns("ZAI_UKEI").DefaultValue = 0       '在庫金額

        gdtbTenpoTotal.Columns.Add("URI", GetType(Decimal))          '売上金額項目作成
        gdtbTenpoTotal.Columns("URI").DefaultValue = 0            '売上金額

    End Sub

    ''' <summary>
    ''' Folds every output row of the aggregation form into gdtbMain. Type 1 is purchases, 2 is
    ''' stock, 3 is sales and 4 is previous-year sales. Any other value does nothing, and an empty
    ''' output table adds nothing.
    ''' </summary>
    Private Sub subdtbData_To_dtbMain_Syori(ByVal Type As Integer)
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '　機能：DataTableのデータを集計DataTableに集計する
        '　引数：なし
        '　戻値：なし
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim intROWCNT As Integer 'DataTable用
        Dim intI As Integer 'DataTable用
        Dim myRow As DataRow
        With gFrm集計明細
            Select Case Type
                Case 1
                    intROWCNT = .gudtOutTable_1.Rows.Count
                    For intI = 0 To intROWCNT - 1
                        myRow = .gudtOutTable_1.Rows(intI)
                        Call subRowData_Syori(1, myRow)
                    Next
                Case 2
                    intROWCNT = .gudtOutTable_1.Rows.Count
                    For intI = 0 To intROWCNT - 1
                        myRow = .gudtOutTable_1.Rows(intI)
                        Call subRowData_Syori(2, myRow)
                    Next
                Case 3
                    intROWCNT = .gudtOutTable_1.Rows.Count
                    For intI = 0 To intROWCNT - 1
                        myRow = .gudtOutTable_1.Rows(intI)
                        Call subRowData_Syori(3, myRow)
                    Next
                Case 4
                    intROWCNT = .gudtOutTable_1.Rows.Count
                    For intI = 0 To intROWCNT - 1
                        myRow = .gudtOutTable_1.Rows(intI)
                        Call subRowData_Syori(4, myRow)
                    Next

            End Select
        End With


    End Sub


    Private Sub subRowData_Syori(ByVal intTYpe As Integer, ByVal dROW As DataRow)
        Dim darySearchData(2) As Object    '検索用配列変数
        gItemData.intTENPO = CInt(dROW("GTENPO"))
        gItemData.intBunri = CInt(dROW("GBUNRI"))
        gItemData.intBumon = CInt(dROW("GBUMON"))
        ' For purchases and sales the group is taken again from the department master, and set to
        ' 0 when the lookup fails. Stock and previous-year rows keep GBUNRI as delivered.
        If intTYpe = 1 Or intTYpe = 3 Then
            ' A new one-element array is assigned for each row, so the lookup key starts fresh
            ' every time.
            gobjBumon.mudtBUMON = New clsBUMON.mclsBUMON.Data(0) {}
            With gobjBumon
                .mudtBUMON(0).mintKAISYA = gintIni会社
                .mudtBUMON(0).mintCD = CInt(dROW("GBUMON"))
                '事業部取得
                If gobjBumon.fnc部門_get() = False Then
                    gItemData.intBunri = 0
                Else
                    gItemData.intBunri = .mudtBUMON(0).mintGRUP
                End If

            End With
        End If
        ' Only the fields for this type are refreshed. gItemData keeps the other fields from
        ' earlier rows, but subMain_Update reads only the fields of the type it is given.
        Select Case intTYpe
            Case 1
                gItemData.decSir_Yos = CDec(dROW("YOS_B_DKEI"))
                gItemData.decSir_Ukei = CDec(dROW("SIRALL_UKEI"))
            Case 2
                gItemData.decZai_Ukei = CDec(dROW("TOT1_UKEI"))
            Case 3
                gItemData.decUri_Yos = CDec(dROW("YOS_B_URKEI"))
                gItemData.decUri = CDec(dROW("URIALL_URKEI"))
                gItemData.decLoss = CDec(dROW("URIALL_UNEBIK"))
                gItemData.decAra_Kin = CDec(dROW("URIALL_SORI"))
                gItemData.decD_Uri = CDec(dROW("URIALL_DKEI"))
            Case 4
                gItemData.decZ_Uri = CDec(dROW("URIALL_URKEI"))
        End Select
        '全店を集計
        If gblnAllTenpo = True Then
            ' When merging all stores, every row is keyed to store 99999. For example, store 1 and
            ' store 2 sales for department 10 in group 2 both add into the row (99999, 2, 10).
            gItemData.intTENPO = 99999
        End If
        Dim myRow As DataRow
        darySearchData(0) = gItemData.intTENPO
        darySearchData(1) = gItemData.intBunri
        darySearchData(2) = gItemData.intBumon
        ' A matching key updates the existing total. Two sales rows for store 1, group 2,
        ' department 10 worth 500 and 300 therefore end as one row with URI 800.
        myRow = gdtbMain.Rows.Find(darySearchData)
        If myRow Is Nothing Then
            Call subMain_Insert(intTYpe)
        Else
            Call subMain_Update(intTYpe, myRow)
        End If

    End Sub

    Private Sub subMain_Insert(ByVal intType As Integer)
        Dim myRow As DataRow = gdtbMain.NewRow
        myRow("TENPO") = gItemData.intTENPO
        myRow("BUNRI") = gItemData.intBunri
        myRow("BUMON") = gItemData.intBumon
        myRow("SIR_YOS") = 0       '仕予算追加(2013/10/09)
        myRow("SIR_UKEI") = 0
        myRow("ZAI_UKEI") = 0
        myRow("URI_YOS") = 0
        myRow("URI") = 0
        myRow("LOSS") = 0
        myRow("D_URI") = 0
        myRow("ARA_KIN") = 0
        myRow("Z_URI") = 0
        ' The key and zeroed measures are set first, then the current values are added, and only
        ' then is the row added to the table. The new row therefore enters with its first values
        ' in place and a complete key.
        Call subMain_Update(intType, myRow)
        gdtbMain.Rows.Add(myRow)    'データセットにレコードを追加します。
    End Sub

    ''' <summary>
    ''' Adds the values for one type into the row. Type 1 adds purchase budget and amount, 2 adds
    ''' stock, 3 adds sales budget, sales, loss, margin and discount, and 4 adds previous-year
    ''' sales.
    ''' </summary>
    Private Sub subMain_Update(ByVal intType As Integer, ByVal rowFind As DataRow)
        Select Case intType
            Case 1
                rowFind("SIR_YOS") = CDec(rowFind("SIR_YOS")) + gItemData.decSir_Yos       '仕予算(2013/10/09)
                rowFind("SIR_UKEI") = CDec(rowFind("SIR_UKEI")) + gItemData.decSir_Ukei
            Case 2
                rowFind("ZAI_UKEI") = CDec(rowFind("ZAI_UKEI")) + gItemData.decZai_Ukei
            Case 3
                rowFind("URI_YOS") = CDec(rowFind("URI_YOS")) + gItemData.decUri_Yos
                rowFind("URI") = CDec(rowFind("URI")) + gItemData.decUri
                rowFind("LOSS") = CDec(rowFind("LOSS")) + gItemData.decLoss
                rowFind("ARA_KIN") = CDec(rowFind("ARA_KIN")) + gItemData.decAra_Kin
                rowFind("D_URI") = CDec(rowFind("D_URI")) + gItemData.decD_Uri
            Case 4
                rowFind("Z_URI") = CDec(rowFind("Z_URI")) + gItemData.decZ_Uri
        End Select
    End Sub

    ''' <summary>
    ''' Same walk as subdtbData_To_dtbMain_Syori, but into the per-store table and only for types 1
    ''' to 3.
    ''' </summary>
    Private Sub subdtbData_To_dtbTenpoTotal_Syori(ByVal Type As Integer)
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '　機能：DataTableのデータを集計DataTableに集計する
        '　引数：なし
        '　戻値：なし
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim intROWCNT As Integer 'DataTable用
        Dim intI As Integer 'DataTable用
        Dim myRow As DataRow
        With gFrm集計明細
            Select Case Type
                Case 1
                    intROWCNT = .gudtOutTable_1.Rows.Count
                    For intI = 0 To intROWCNT - 1
                        myRow = .gudtOutTable_1.Rows(intI)
                        Call subRowData_Syori_TenpoTotal(1, myRow)
                    Next
                Case 2
                    intROWCNT = .gudtOutTable_1.Rows.Count
                    For intI = 0 To intROWCNT - 1
                        myRow = .gudtOutTable_1.Rows(intI)
                        Call subRowData_Syori_TenpoTotal(2, myRow)
                    Next
                Case 3
                    intROWCNT = .gudtOutTable_1.Rows.Count
                    For intI = 0 To intROWCNT - 1
                        myRow = .gudtOutTable_1.Rows(intI)
                        Call subRowData_Syori_TenpoTotal(3, myRow)
                    Next

            End Select
        End With


    End Sub

    ''' <summary>
    ''' Keys only by store, or by 99999 when all stores are merged. Each type copies the one measure
    ''' the store table keeps.
    ''' </summary>
    Private Sub subRowData_Syori_TenpoTotal(ByVal intTYpe As Integer, ByVal dROW As DataRow)
        Dim darySearchData(0) As Object    '検索用配列変数
        gItemData.intTENPO = CInt(dROW("GTENPO"))
        Select Case intTYpe
            Case 1
                gItemData.decSir_Ukei = CDec(dROW("SIRALL_UKEI"))
            Case 2
                gItemData.decZai_Ukei = CDec(dROW("TOT1_UKEI"))
            Case 3
                gItemData.decUri = CDec(dROW("URIALL_URKEI"))
        End Select
        '全店を集計
        If gblnAllTenpo = True Then
            gItemData.intTENPO = 99999
        End If
        Dim myRow As DataRow
        darySearchData(0) = gItemData.intTENPO
        myRow = gdtbTenpoTotal.Rows.Find(darySearchData)
        If myRow Is Nothing Then
            Call subTenpoTotal_Insert(intTYpe)
        Else
            Call subTenpoTotal_Update(intTYpe, myRow)
        End If

    End Sub

    ''' <summary>
    ''' Same order as subMain_Insert: zero the measures, add the values, then add the row to the
    ''' table.
    ''' </summary>
    Private Sub subTenpoTotal_Insert(ByVal intType As Integer)
        Dim myRow As DataRow = gdtbTenpoTotal.NewRow
        myRow("TENPO") = gItemData.intTENPO
        myRow("SIR_UKEI") = 0
        myRow("ZAI_UKEI") = 0
        myRow("URI") = 0
        Call subTenpoTotal_Update(intType, myRow)
        gdtbTenpoTotal.Rows.Add(myRow)    'データセットにレコードを追加します。
    End Sub

    Private Sub subTenpoTotal_Update(ByVal intType As Integer, ByVal rowFind As DataRow)
        Select Case intType
            Case 1
                rowFind("SIR_UKEI") = CDec(rowFind("SIR_UKEI")) + gItemData.decSir_Ukei
            Case 2
                rowFind("ZAI_UKEI") = CDec(rowFind("ZAI_UKEI")) + gItemData.decZai_Ukei
            Case 3
                rowFind("URI") = CDec(rowFind("URI")) + gItemData.decUri
        End Select
    End Sub
#End Region




    ''' <summary>
    ''' Purchase pass. It resets the aggregation parameters through the common setup, turns on the
    ''' purchase and stock detail sets, limits the run to the purchase-date range, runs the
    ''' aggregation modally, and folds the result into both tables as type 1.
    ''' </summary>
    Public Sub sub仕入関連ﾃﾞｰﾀ取得()
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '　機能：仕入ﾃﾞｰﾀ取得処理
        '　引数：なし
        '　戻値：なし
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '-----------------------------------------------
        '計算用ﾃﾞｰﾀ作成処理
        '-----------------------------------------------

        With gFrmプリント範囲

            'TANAKANは作成済み
            'I = 在庫集計
            'G = 売上集計

            '集計明細画面ﾃﾞｰﾀ設定
            sub集計明細_共通項目作成()                    '共通宣言

            '作成中表示(ﾒｯｾｰｼﾞ表示)
            .CntFP.mcntFPintPbar(1) = 2
            ' Progress value 2 marks a pass in progress and 3 marks it finished. subプリント実行処理 sets
            ' 1 before the first pass and 6 after the last.
            .CntFP.cntsubFP_Disp(6)

            With gFrm集計明細
                ' This is set after sub集計明細_共通項目作成, because subPara_new inside it resets the
                ' parameters. Anything set before that call would be lost.
                .gblnTanaJanFlag = True      '1:Iﾃﾞｰﾀ取得 2002.01.31 Add
                .gPara明細(2).blnGetFlag = True
                .gPara明細(3).blnGetFlag = True

                ' The work data is identified by the configured store and terminal, which are the
                ' same values Fnc商品ﾏｽﾀﾃﾞｰﾀ取得 passes to clsTANAKAN_SUB.
                .gintTanaTenpo = gintIni店舗
                .gintTanaTNMTNO = gintIni端末

                ' The text is inserted into the generated SQL as an Oracle optimizer hint naming
                ' the index to use.
                .gParaヒント(6).strHinto = " /*+ INDEX(sitzm PK_SITZM) */ " '2013/09/13

                .gPara取得(C_レポートF).blnGetFlag = True               ' SQL　GROUP BY　KAISYA, TENPO, BUNRI,KATA, SSDATE
                .gPara取得(53).blnGetFlag = True               ' SQL　GROUP BY　KAISYA, TENPO, TDATE

                ' Stripping the slashes turns "yyyy/mm/dd" into the number yyyymmdd for the date
                ' range of parameter 1.
                .gPara基本(1).lngFrom = CLng(Replace(gFrmプリント範囲.txt年月日From.Text, "/", "")) '2012/01/02
                .gPara基本(1).lngTo = CLng(Replace(gFrmプリント範囲.txt年月日To.Text, "/", "")) '2012/01/02

                '集計明細画面表示
                .ShowDialog()

                ' The output table is read after ShowDialog returns, so the aggregation form has
                ' to leave its result in gudtOutTable_1 when it closes.
                mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count

            End With
            subdtbData_To_dtbMain_Syori(1) '仕入タイプ
            subdtbData_To_dtbTenpoTotal_Syori(1) '仕入タイプ
            '2001/12/03　Add  作成終了表示（メッセージ表示）
            .CntFP.mcntFPintPbar(1) = 3
            .CntFP.cntsubFP_Disp(6)

        End With


    End Sub

    ''' <summary>
    ''' Handles a function key pressed in the dialog; e is the key constant. Only Settings, Exit and
    ''' Run act here, and other keys only clear the progress bar and the message.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        Dim printObj As New mFrmRptPrint                        'ﾌﾟﾘﾝﾄ処理ｸﾗｽｲﾝｽﾀﾝｽ化
        Dim lngMCallData As Long
        Dim mrpt集計表 As New mFrmSK5004_売上予算推移表
        Dim objFrm設定 As FrmSK5004_設定 'クラスのインスタンス作成
        'プリントクラスのインスタンス作成（変数定義後に記述のこと）
        With gFrmプリント範囲

            ' Every key press first clears the progress bar and the message line, so a finished or
            ' failed run does not stay on screen.
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)     '実行ファンクション表示点滅解除

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            Select Case e
                ' The settings form is modal and is disposed before the panel is redrawn.
                Case C_F設定
                    '設定画面呼び出し
                    objFrm設定 = New FrmSK5004_設定
                    objFrm設定.ShowDialog()
                    objFrm設定.Dispose()
                    objFrm設定 = Nothing
                    .CntFP.cntsubFP_Disp(1)

                ' The staff code chosen in the dialog is copied out before it closes. FormClosed
                ' then saves it as the five-digit code.
                Case C_F終了
                    glngIni担当者 = .glngIni担当者
                    Call .Close()
                    Call Me.Close()

                Case C_F実行

                    ' The run goes ahead only when the dialog reports no input error. The report
                    ' form created at the top is shown only when at least one data row was
                    ' fetched.
                    If fnc実行条件チェック() = True Then
                        Call subプリント実行処理()  'プリントメイン
                        If mdecRec_Cnt > 0 Then
                            'ﾌﾟﾚﾋﾞｭｰ表示
                            mrpt集計表.ShowDialog()
                            mrpt集計表.Dispose()
                            mrpt集計表 = Nothing
                        End If
                    End If

            End Select

        End With
        e = 0

    End Sub

    ''' <summary>
    ''' Returns False when the dialog's error flag is set, after putting message 17 in the panel if
    ''' it can be fetched. Otherwise it returns True.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '　機能：実行キー押下後のチェック
        '　引数：なし
        '　戻値：なし
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim blnchk As Boolean = True    '(True = 正常終了, False = 異常終了)

        With gFrmプリント範囲

            If .mblnERR_On = True Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1 'InPutDataに誤りがあります。
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                blnchk = False

                Return blnchk
            End If
        End With
        Return blnchk   '(True = 正常終了, False = 異常終了)

    End Function
    ''' <summary>
    ''' Previous-year sales pass. It uses the sales-period range shifted back one year, which
    ''' subプリント実行処理 stores in gobj日付管理, and folds the result into gdtbMain only, as type 4.
    ''' </summary>
    Public Sub sub前年売上関連ﾃﾞｰﾀ取得()
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '　機能：前年売上ﾃﾞｰﾀ取得処理
        '　引数：なし
        '　戻値：なし
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        '-----------------------------------------------
        '計算用ﾃﾞｰﾀ作成処理
        '-----------------------------------------------
        With gFrmプリント範囲 'プリント選択画面(集計用)

            'TANAKANは作成済み
            'I = 在庫集計
            'G = 売上集計

            '集計明細画面ﾃﾞｰﾀ設定
            sub集計明細_共通項目作成()

            '作成中表示(ﾒｯｾｰｼﾞ表示)
            .CntFP.mcntFPintPbar(1) = 2
            .CntFP.cntsubFP_Disp(6)

            With gFrm集計明細
                .gblnTanaJanFlag = False      '1:Iﾃﾞｰﾀ取得 2002.01.31 Add
                .gPara明細(4).blnGetFlag = True '売上
                .gParaヒント(4).strHinto = " /*+ INDEX(urtzm PK_URTZM) */ " '2013/08/20
                .gPara取得(51).blnGetFlag = True '日付

                ' These bounds are valid only after subプリント実行処理 has set mintStartDate and
                ' mintEndDate for the current run.
                .gPara基本(1).lngFrom = gobj日付管理.mintStartDate      '日付From 2012/01/02
                .gPara基本(1).lngTo = gobj日付管理.mintEndDate

                ' C_サイズF (35) is used here only as an index of gPara基本. It adds the 年月日４ range as
                ' a second date condition.
                .gPara基本(C_サイズF).blnWhereFlag = True      '日付From
                .gPara基本(C_サイズF).lngFrom = CLng(Replace(gFrmプリント範囲.txt年月日４From.Text, "/", "")) '2012/01/02
                .gPara基本(C_サイズF).lngTo = CLng(Replace(gFrmプリント範囲.txt年月日４To.Text, "/", "")) '2012/01/02


                '集計明細画面表示
                .ShowDialog()

                mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count

            End With

            subdtbData_To_dtbMain_Syori(4) '前年売上タイプ
            '2001/12/03　Add  作成終了表示（メッセージ表示）
            .CntFP.mcntFPintPbar(1) = 3
            .CntFP.cntsubFP_Disp(6)


        End With
    End Sub

    ''' <summary>
    ''' Stock pass. It first rebuilds the work data with Fnc在庫用TANAKAN_Set and ignores that call's
    ''' result, then runs the aggregation for the stock detail set and folds the result into both
    ''' tables as type 2.
    ''' </summary>
    Public Sub sub在庫関連ﾃﾞｰﾀ取得()
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '　機能：在庫ﾃﾞｰﾀ取得処理
        '　引数：なし
        '　戻値：なし
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        '-----------------------------------------------
        '日付関連処理
        '-----------------------------------------------
        '年度開始日(INTGER)付け取得
        With gFrmプリント範囲
            Call Fnc在庫用TANAKAN_Set()
            '-----------------------------------------------
            '計算用ﾃﾞｰﾀ作成処理
            '-----------------------------------------------
            'TANAKANは作成済み
            'I = 在庫集計
            'G = 売上集計

            '集計明細画面ﾃﾞｰﾀ設定
            sub集計明細_共通項目作成()           '共通宣言

            '作成中表示(ﾒｯｾｰｼﾞ表示)
            .CntFP.mcntFPintPbar(1) = 2
            .CntFP.cntsubFP_Disp(6)

            With gFrm集計明細
                .gblnTanaJanFlag = True      '1:Iﾃﾞｰﾀ取得 2002.01.31 Add
                ' The common setup turns the date condition of parameter 1 on, and the stock pass
                ' turns it off again.
                .gPara基本(1).blnWhereFlag = False
                .gPara明細(3).blnGetFlag = True           '在庫集計

                .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ " '2013/08/20
                .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_3) */ " '2013/08/20
                .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_3) */ " '2013/08/20

                ' C_年月日２F (41) serves only as an index into gPara取得.
                .gPara取得(C_年月日２F).blnGetFlag = True               ' SQL　GROUP BY　KAISYA, TENPO, BUNRI,KATA, SSDATE
                .gPara取得(1).blnGetFlag = True
                '2012/01/11-----------------
                .gPara取得(1).intTotal41 = 1
                .gPara取得(7).blnGetFlag = True
                .gPara取得(7).intTotal41 = 1
                .gPara取得(8).blnGetFlag = True
                .gPara取得(8).intTotal41 = 1
                .gPara取得(9).blnGetFlag = True
                .gPara取得(9).intTotal41 = 1
                .gPara取得(10).blnGetFlag = True
                .gPara取得(10).intTotal41 = 1
                .gPara取得(11).blnGetFlag = True
                .gPara取得(11).intTotal41 = -1
                .gPara取得(12).blnGetFlag = True
                .gPara取得(12).intTotal41 = 1
                '---------------------------

                .gPara基本(1).lngFrom = CLng(Replace(gFrmプリント範囲.txt年月日２From.Text, "/", "")) '2012/01/02
                .gPara基本(1).lngTo = CLng(Replace(gFrmプリント範囲.txt年月日２From.Text, "/", "")) '2012/01/02

                '集計明細画面表示
                .ShowDialog()

                mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count

            End With
            ' Stock rows keep the group delivered in GBUNRI, because subRowData_Syori looks up the
            ' group only for types 1 and 3.
            subdtbData_To_dtbMain_Syori(2) '在庫タイプ
            subdtbData_To_dtbTenpoTotal_Syori(2) '在庫タイプ
            '2001/12/03　Add  作成終了表示（メッセージ表示）
            .CntFP.mcntFPintPbar(1) = 3
            .CntFP.cntsubFP_Disp(6)

        End With
    End Sub
    ''' <summary>
    ''' Builds SQL condition fragments for store, season and the 年月日４ purchase dates, then has
    ''' clsTANAKAN_SUB prepare the work data with them. The result of fncTANAKAN_SUB_SET is this
    ''' function's return value.
    ''' </summary>
    Private Function Fnc在庫用TANAKAN_Set() As Boolean

        Fnc在庫用TANAKAN_Set = True

        Dim strACCOUNTWhere As String
        Dim strKISETUWhere As String
        Dim strHATSODTWhere As String
        Dim clsTANAKAN As clsTANAKAN_SUB
        Dim str売来Where As String = ""
        Dim str季節Where As String = ""
        Dim strSQLWhere As String = ""
        Dim iX As Integer
        Dim intTENPOMAX As Integer
        Dim intKisetuMax As Integer
        Dim i As Integer
        Dim j As Integer

        '-----------------------------------------------
        '開発仕入の場合(期間指定)
        '年月、伝票日付、日付2項目を使用し日付条件を作成
        '-----------------------------------------------
        strACCOUNTWhere = ""
        strKISETUWhere = ""
        strHATSODTWhere = ""

        ' With store Flag 0 no store clause is added. With Flag 10 or 11 the selected codes form
        ' an IN list. Otherwise the clause comes either from the dialog boxes or from the fixed
        ' processing store.
        If gudt項目Data(C_店舗).mintFlag <> 0 Then
            If gudt項目Data(C_店舗).mintFlag = 10 Or _
              gudt項目Data(C_店舗).mintFlag = 11 Then
                intTENPOMAX = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max
                ' The list starts with 0 so it stays valid SQL when nothing is selected. If stores
                ' 3 and 7 are selected it becomes " AND TENPO IN (0,3,7)".
                str売来Where = " AND TENPO IN (0"
                With gFrmプリント範囲
                    For iX = 0 To intTENPOMAX - 1
                        If .gFrm店舗選択.mudtTENPO_SET(iX).blnTSEL = True Then
                            str売来Where = str売来Where & "," & .gFrm店舗選択.mudtTENPO_SET(iX).intCd
                        End If
                    Next
                End With
                str売来Where = str売来Where & ")"
            Else
                ' Only a processing store of 99999 lets the dialog boxes choose the store.
                ' ToTxtFlag 0 gives an equality and 1 gives a BETWEEN over From and To.
                If gintIni処理店舗 = 99999 Then
                    If gudt項目Data(C_店舗).mintToTxtFlag = 0 Then
                        str売来Where = " AND TENPO = " & gFrmプリント範囲.txt店舗From.Text
                    ElseIf gudt項目Data(C_店舗).mintToTxtFlag = 1 Then
                        str売来Where = " AND TENPO BETWEEN " & gFrmプリント範囲.txt店舗From.Text & " AND " & gFrmプリント範囲.txt店舗To.Text
                    End If
                Else
                    str売来Where = " AND TENPO = " & gintIni処理店舗
                End If
            End If
        End If

        ' Season follows the same pattern, except that a non-list season always comes from the
        ' dialog boxes.
        If gudt項目Data(C_季節).mintFlag <> 0 Then
            If gudt項目Data(C_季節).mintFlag = 10 Or _
              gudt項目Data(C_季節).mintFlag = 11 Then
                intKisetuMax = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max
                str季節Where = " AND KISETU IN (0"
                With gFrmプリント範囲
                    For j = 0 To intKisetuMax - 1
                        If .gFrm季節選択.mudtKISETU_SET(j).blnSEL = True Then
                            str季節Where = str季節Where & "," & .gFrm季節選択.mudtKISETU_SET(j).intCd
                        End If
                    Next
                End With
                str季節Where = str季節Where & ")"
            Else
                If gudt項目Data(C_季節).mintToTxtFlag = 0 Then
                    str季節Where = " AND KISETU = " & gFrmプリント範囲.txt季節From.Text
                ElseIf gudt項目Data(C_季節).mintToTxtFlag = 1 Then
                    str季節Where = " AND KISETU BETWEEN " & gFrmプリント範囲.txt季節From.Text & " AND " & gFrmプリント範囲.txt季節To.Text
                End If
            End If
        End If
        '条件指定あり(開発仕入の場合のみ)

        If gudt項目Data(C_年月日４).mintFlag = 1 Then
            ' A range of exactly 0 to 99999999 means the user wants all dates, so no SSDATE clause
            ' is added.
            If CInt(Replace(gFrmプリント範囲.txt年月日４From.Text, "/", "")) = 0 And _
            CInt(Replace(gFrmプリント範囲.txt年月日４To.Text, "/", "")) = 99999999 Then
                '　Where条件なし(クリア)スルー
            Else
                strSQLWhere = " AND SSDATE BETWEEN " & Replace(gFrmプリント範囲.txt年月日４From.Text, "/", "") & _
                " AND " & Replace(gFrmプリント範囲.txt年月日４To.Text, "/", "")
            End If
        End If

        ' Company, store and terminal identify whose work data is built. The start path is passed
        ' along with the three fragments.
        clsTANAKAN = New clsTANAKAN_SUB
        With clsTANAKAN
            .mintKAISYA = gintIni会社
            .mintTENPO = gintIni店舗
            .mintTNMTNO = gintIni端末
            Fnc在庫用TANAKAN_Set = .fncTANAKAN_SUB_SET(gstrAPL_PATH, str売来Where, str季節Where, strSQLWhere)

        End With
        clsTANAKAN = Nothing

    End Function

    ''' <summary>
    ''' Sales pass. It turns on the sales, discount, margin and one more detail set, uses the
    ''' sales-period range plus the 年月日４ range, and folds the result into both tables as type 3.
    ''' </summary>
    Public Sub sub売上関連ﾃﾞｰﾀ取得()
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '　機能：売上ﾃﾞｰﾀ取得処理
        '　引数：なし
        '　戻値：なし
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        '-----------------------------------------------
        '計算用ﾃﾞｰﾀ作成処理
        '-----------------------------------------------
        With gFrmプリント範囲 'プリント選択画面(集計用)

            'TANAKANは作成済み
            'I = 在庫集計
            'G = 売上集計

            '集計明細画面ﾃﾞｰﾀ設定
            sub集計明細_共通項目作成()                    '共通宣言

            '作成中表示(ﾒｯｾｰｼﾞ表示)
            .CntFP.mcntFPintPbar(1) = 2
            .CntFP.cntsubFP_Disp(6)

            With gFrm集計明細
                .gblnTanaJanFlag = False      '1:Iﾃﾞｰﾀ取得 2002.01.31 Add


                ' Detail set 4 is shared with the previous-year pass, which uses it with the
                ' shifted dates.
                .gPara明細(4).blnGetFlag = True           '売上集計
                .gPara明細(7).blnGetFlag = True           '値引集計
                .gPara明細(11).blnGetFlag = True           '荒利額
                .gPara明細(2).blnGetFlag = True

                .gParaヒント(4).strHinto = " /*+ INDEX(urtzm PK_URTZM) */ " '2013/08/20
                .gPara取得(51).blnGetFlag = True '日付

                .gPara取得(C_レポートF).blnGetFlag = True

                ' The sales period comes from the 年月日３ boxes, the same boxes that subプリント実行処理
                ' shifts back one year for the previous-year pass.
                .gPara基本(1).lngFrom = CLng(Replace(gFrmプリント範囲.txt年月日３From.Text, "/", "")) '2012/01/02
                .gPara基本(1).lngTo = CLng(Replace(gFrmプリント範囲.txt年月日３To.Text, "/", "")) '2012/01/02

                .gPara基本(C_サイズF).blnWhereFlag = True      '日付From
                .gPara基本(C_サイズF).lngFrom = CLng(Replace(gFrmプリント範囲.txt年月日４From.Text, "/", "")) '2012/01/02
                .gPara基本(C_サイズF).lngTo = CLng(Replace(gFrmプリント範囲.txt年月日４To.Text, "/", "")) '2012/01/02

                '集計明細画面表示
                .ShowDialog()

                mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count
            End With
            subdtbData_To_dtbMain_Syori(3) '売上タイプ
            subdtbData_To_dtbTenpoTotal_Syori(3) '売上タイプ
            '2001/12/03　Add  作成終了表示（メッセージ表示）
            .CntFP.mcntFPintPbar(1) = 3
            .CntFP.cntsubFP_Disp(6)

        End With
    End Sub
    ''' <summary>
    ''' Resets the aggregation form's parameters and applies the settings every pass shares: store,
    ''' classification and department filters built from the dialog. Callers must run it before
    ''' setting their own parameters.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()


        With gFrm集計明細
            'set前処理
            .subPara_new()

            '共通項目の宣言
            .gintDataTableNo = 1            'DATATABLEのTYPE
            ' 0 selects item-level data according to the comment; the group numbers set below give
            ' store, classification and department groups 0, 1 and 2.
            .gintBaraType = C_基本          'バーコード 0:品単位

            .gblnFrmDisp = True

            .gintTanaDate = 0               '年度開始日(INTGER)付け取得
            'マスター項目(商品)

            .gblnTanaJanFlag = True
            '集計明細画面の表示位置を最前面にする
            .WindowState = FormWindowState.Normal
            ' Groups for parameters 3 (store), 5 (classification) and 6 (department).
            .gPara基本(3).intGroup = C_基本
            .gPara基本(5).intGroup = 1
            .gPara基本(6).intGroup = 2
            'マスター取得設定

            ' ================== 店舗 ============================
            If gudt項目Data(C_店舗).mintFlag <> 0 Then

                ' For a range store item, all stores (From 0 and To at least 99999) means no
                ' condition. With a fixed processing store, the range is that single store.
                If gudt項目Data(C_店舗).mintFlag = 10 Or _
                  gudt項目Data(C_店舗).mintFlag = 11 Then
                    '範囲指定複数あり
                    Call sub店舗_範囲_To_集計()
                Else
                    If gintIni処理店舗 = 99999 Then
                        '店舗Fromが0で店舗Toが最大値
                        If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                            .gPara基本(3).blnWhereFlag = False
                        Else
                            .gPara基本(3).blnWhereFlag = True            'SQL-WHERE条件化する
                            .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                            .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                        End If
                    Else
                        .gPara基本(3).blnWhereFlag = True            'SQL-WHERE条件化する
                        .gPara基本(3).lngFrom = gintIni処理店舗
                        .gPara基本(3).lngTo = gintIni処理店舗
                    End If
                End If
            End If

            ' The date condition of parameter 1 is on for every pass. Only the stock pass switches
            ' it off afterwards.
            .gPara基本(1).blnWhereFlag = True

            '2013/02/15--------------
            ' ================== 大分類 ============================
            If gudt項目Data(C_大分).mintFlag = 1 Then
                ' The same rule applies to every range item below: From 0 with To at or above the
                ' item's maximum means no condition, and any other pair becomes a where range. For
                ' example, department 0 to 9999 is unfiltered, while 10 to 20 filters to 10
                ' through 20.
                If CLng(gFrmプリント範囲.txt大分類From.Text) = 0 And CLng(gFrmプリント範囲.txt大分類To.Text) >= 9999 Then
                    '　Where条件なし(クリア)スルー
                Else
                    .gPara基本(4).blnWhereFlag = True
                    .gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
                    .gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類To.Text)
                End If
            End If

            ' ================== 分類 ============================
            If gudt項目Data(C_分類).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt分類From.Text) = 0 And CLng(gFrmプリント範囲.txt分類To.Text) >= 9999 Then
                    '　Where条件なし(クリア)スルー
                Else
                    .gPara基本(5).blnWhereFlag = True
                    .gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                    .gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類To.Text)
                End If
            End If
            '----------------------------------------------------------
            ' ================== 部門 ============================
            If gudt項目Data(C_部門).mintFlag <> 0 Then

                If gudt項目Data(C_部門).mintFlag = 10 Or _
                  gudt項目Data(C_部門).mintFlag = 11 Then
                    '範囲指定複数あり
                    Call sub部門_範囲_To_集計()
                Else
                    'パラメーターセット
                    If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                        '　Where条件なし(クリア)スルー
                    Else
                        .gPara基本(6).blnWhereFlag = True
                        .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                        .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)
                    End If
                End If
            End If

            ' ================== 仕入先 ============================
            If gudt項目Data(C_仕入先).mintFlag <> 0 Then
                If gudt項目Data(C_仕入先).mintFlag = 10 Or _
                    gudt項目Data(C_仕入先).mintFlag = 11 Then
                    '範囲指定複数あり
                    Call sub仕入先_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt仕入先From.Text) = 0 And CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then
                        '　Where条件なし(クリア)スルー
                    Else
                        .gPara基本(7).blnWhereFlag = True
                        .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                        .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先To.Text)
                    End If
                End If
            End If

            ' ================== メーカー/ブランド ========================

            If gudt項目Data(C_メーカー).mintFlag <> 0 Then
                If gudt項目Data(C_メーカー).mintFlag = 10 Or _
                    gudt項目Data(C_メーカー).mintFlag = 11 Then
                    '範囲指定複数あり
                    Call subメーカー_範囲_To_集計()             '２０１２　
                Else
                    If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
                        '　Where条件なし(クリア)スルー
                    Else
                        .gPara基本(8).blnWhereFlag = True
                        .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                        .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーTo.Text)
                    End If
                End If
            End If


            ' ================== クラス ========================
            If gudt項目Data(C_クラス).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0 And CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then
                    '　Where条件なし(クリア)スルー
                Else
                    .gPara基本(9).blnWhereFlag = True
                    .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                    .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスTo.Text)
                End If
            End If

            ' ================== 商品 ========================
            If gudt項目Data(C_商品).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt商品From.Text) = 0 And CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then
                    '　Where条件なし(クリア)スルー
                Else
                    .gPara基本(10).blnWhereFlag = True
                    .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                    .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品To.Text)
                End If
            End If

            ' ================== 担当者(バイヤーコード) ========================
            If gudt項目Data(C_担当者).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt担当者From.Text) = 0 And CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then
                    '　Where条件なし(クリア)スルー
                Else
                    .gPara基本(11).blnWhereFlag = True
                    .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                    .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者To.Text)
                End If
            End If

            ' ================== 得意先 ========================
            If gudt項目Data(C_得意先).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt得意先From.Text) = 0 And CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
                    '　Where条件なし(クリア)スルー
                Else
                    .gPara基本(12).blnWhereFlag = True
                    .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                    .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先To.Text)
                End If
            End If

            ' ================== 委託 ========================
            If gudt項目Data(C_委託).mintFlag = 1 Then
                ' Unlike the other items, consignment skips its condition only when To is exactly
                ' 999999999.
                If CLng(gFrmプリント範囲.txt委託From.Text) = 0 And CLng(gFrmプリント範囲.txt委託To.Text) = 999999999 Then
                    '　Where条件なし(クリア)スルー
                Else
                    .gPara基本(19).blnWhereFlag = True
                    .gPara基本(19).lngFrom = CLng(gFrmプリント範囲.txt委託From.Text)
                    .gPara基本(19).lngTo = CLng(gFrmプリント範囲.txt委託To.Text)
                End If
            End If

            ' ================== レポート ========================
            If gudt項目Data(C_レポート).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtレポートFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレポートTo.Text) >= 9999 Then
                    '　Where条件なし(クリア)スルー
                Else
                    .gPara基本(15).blnWhereFlag = True
                    .gPara基本(15).lngFrom = CLng(gFrmプリント範囲.txtレポートFrom.Text)
                    .gPara基本(15).lngTo = CLng(gFrmプリント範囲.txtレポートTo.Text)
                End If
            End If

            ' ================== レジ ========================
            If gudt項目Data(C_レジ).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtレジFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999 Then
                    '　Where条件なし(クリア)スルー
                Else
                    .gPara基本(20).blnWhereFlag = True
                    .gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                    .gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジTo.Text)
                End If
            End If

            ' ================== 品番 ============================
            If gudt項目Data(C_品番).mintFlag = 1 Then
                ' Part numbers are compared as strings and go into gstrHINBANFrom and
                ' gstrHINBANTo, not into the numeric bounds. Parameter C_委託T (26) only carries the
                ' flag.
                If gFrmプリント範囲.txt品番From.Text = "" And gFrmプリント範囲.txt品番to.Text >= "zzzzzzzzzzzzzzz" Then
                    '　Where条件なし(クリア)スルー
                Else
                    .gPara基本(C_委託T).blnWhereFlag = True
                    .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                    .gstrHINBANTo = gFrmプリント範囲.txt品番to.Text
                End If
            End If

            'Add End 2003.09.30

            ' ================== カラー ============================
            If gudt項目Data(C_カラー).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtカラーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtカラーTo.Text) >= 999 Then
                    '　Where条件なし(クリア)スルー
                Else
                    ' Colour uses parameter 27 (C_レポートF), size uses 28 (C_レポートT) and season uses
                    ' 29 (C_レジF). These constants act only as index values.
                    .gPara基本(C_レポートF).blnWhereFlag = True
                    .gPara基本(C_レポートF).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                    .gPara基本(C_レポートF).lngTo = CLng(gFrmプリント範囲.txtカラーTo.Text)
                End If
            End If


            ' ================== サイズ ============================
            If gudt項目Data(C_サイズ).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtサイズFrom.Text) = 0 And CLng(gFrmプリント範囲.txtサイズTo.Text) >= 999 Then
                    '　Where条件なし(クリア)スルー
                Else
                    .gPara基本(C_レポートT).blnWhereFlag = True
                    .gPara基本(C_レポートT).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                    .gPara基本(C_レポートT).lngTo = CLng(gFrmプリント範囲.txtサイズTo.Text)
                End If
            End If


            ' ================== 季節 ============================
            If gudt項目Data(C_季節).mintFlag <> 0 Then

                If gudt項目Data(C_季節).mintFlag = 10 Or _
                  gudt項目Data(C_季節).mintFlag = 11 Then
                    '範囲指定複数あり
                    Call sub季節_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And CLng(gFrmプリント範囲.txt季節To.Text) >= 999 Then
                        '　Where条件なし(クリア)スルー
                    Else
                        .gPara基本(C_レジF).blnWhereFlag = True
                        .gPara基本(C_レジF).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                        .gPara基本(C_レジF).lngTo = CLng(gFrmプリント範囲.txt季節To.Text)
                    End If
                End If
            End If

            '------------------------------------------------
        End With
    End Sub
    ''' <summary>
    ''' Copies the stores ticked in the store selection form into the aggregation form as a list,
    ''' and turns the store condition on.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()
        Dim i As Integer
        Dim j As Integer
        Dim intIndex As Integer
        Dim intTENPOMAX As Integer

        'TENPO選択されていた場合
        intTENPOMAX = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

        With gFrm集計明細
            j = -1

            .gPara基本(3).blnWhereFlag = True    'SQLのWhere条件に入れる

            ' ReDim with upper bound -1 gives an empty array, so no code from an earlier run is
            ' left over.
            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0

            .mblnTenpoFree = True               '店舗フリーフラグ　True:選択 False:未選択

            ' Selected codes are packed in order. With entries 0 to 4 and entries 1 and 3 ticked,
            ' the array holds two codes and the count is 2. With nothing ticked, the condition is
            ' on but the list is empty.
            For i = 0 To intTENPOMAX - 1
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(i).blnTSEL = True Then
                    j = j + 1
                    intIndex = j + 1
                    .mintTENPO_Free_MAX = intIndex

                    ReDim Preserve .mudtTENPO_SET(j)
                    .mudtTENPO_SET(j) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(i).intCd
                End If
            Next

        End With

    End Sub


    ''' <summary>
    ''' Same packing as the store list, for departments, using parameter 6.
    ''' </summary>
    Private Sub sub部門_範囲_To_集計()
        Dim i As Integer
        Dim j As Integer
        Dim intIndex As Integer
        Dim intBumonMax As Integer
        'BUMON選択されていた場合
        intBumonMax = gFrmプリント範囲.gFrm部門選択.mintBumon_Max

        With gFrm集計明細
            j = -1
            .gPara基本(6).blnWhereFlag = True    'SQLのWhere条件に入れる

            ReDim .mudtBUMON_SET(-1)
            .mintBUMON_Free_MAX = 0

            .mblnBumonFree = True               '部門フリーフラグ　True:選択 False:未選択

            For i = 0 To intBumonMax - 1
                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(i).blnBSEL = True Then
                    j = j + 1
                    intIndex = j + 1
                    .mintBUMON_Free_MAX = intIndex

                    ReDim Preserve .mudtBUMON_SET(j)
                    .mudtBUMON_SET(j) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(i).intCd
                End If

            Next

        End With

    End Sub

    ''' <summary>
    ''' Same packing for suppliers, using parameter 7.
    ''' </summary>
    Private Sub sub仕入先_範囲_To_集計()
        Dim i As Integer
        Dim j As Integer
        Dim intIndex As Integer
        Dim intSiireMax As Integer
        'Siire選択されていた場合
        intSiireMax = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max

        With gFrm集計明細
            j = -1
            .gPara基本(7).blnWhereFlag = True    'SQLのWhere条件に入れる

            ReDim .mudtSIIRE_SET(-1)
            .mintSIIRE_Free_MAX = 0


            .mblnSiireFree = True               '仕入先フリーフラグ　True:選択 False:未選択

            For i = 0 To intSiireMax - 1
                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(i).blnSEL = True Then
                    j = j + 1
                    intIndex = j + 1
                    .mintSIIRE_Free_MAX = intIndex

                    ReDim Preserve .mudtSIIRE_SET(j)
                    .mudtSIIRE_SET(j) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(i).intCd
                End If

            Next

        End With

    End Sub
    '２０１２　メーカー範囲
    Private Sub subメーカー_範囲_To_集計()
        ' Same packing for makers, using parameter 8.
        Dim i As Integer
        Dim j As Integer
        Dim intIndex As Integer
        Dim intMakerMax As Integer
        'Maker選択されていた場合
        intMakerMax = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max

        With gFrm集計明細
            j = -1
            .gPara基本(8).blnWhereFlag = True    'SQLのWhere条件に入れる

            ReDim .mudtMAKER_SET(-1)
            .mintMAKER_Free_MAX = 0

            .mblnMakerFree = True               'メーカーフリーフラグ　True:選択 False:未選択

            For i = 0 To intMakerMax - 1
                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(i).blnSEL = True Then
                    j = j + 1
                    intIndex = j + 1
                    .mintMAKER_Free_MAX = intIndex

                    ReDim Preserve .mudtMAKER_SET(j)
                    .mudtMAKER_SET(j) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(i).intCd
                End If

            Next

        End With

    End Sub

    ''' <summary>
    ''' Same packing for seasons, using parameter C_レジF (29).
    ''' </summary>
    Private Sub sub季節_範囲_To_集計()
        Dim i As Integer
        Dim j As Integer
        Dim intIndex As Integer
        Dim intSeasonMax As Integer
        'Season選択されていた場合
        intSeasonMax = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max

        With gFrm集計明細
            j = -1
            .gPara基本(C_レジF).blnWhereFlag = True    'SQLのWhere条件に入れる

            ReDim .mudtKISETU_SET(-1)
            .mintKISETU_Free_MAX = 0

            .mblnKisetuFree = True               '季節フリーフラグ　True:選択 False:未選択

            For i = 0 To intSeasonMax - 1
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(i).blnSEL = True Then
                    j = j + 1
                    intIndex = j + 1
                    .mintKISETU_Free_MAX = intIndex

                    ReDim Preserve .mudtKISETU_SET(j)
                    .mudtKISETU_SET(j) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(i).intCd
                End If

            Next

        End With

    End Sub

    ''' <summary>
    ''' Runs the whole report. It clears both tables, sets up the date manager including the
    ''' previous-year range, runs the purchase, stock, sales and previous-year passes in that order,
    ''' then keeps only valid departments and sorts gdtbMain by store, group and department.
    ''' </summary>
    Private Sub subプリント実行処理()
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '　機能：プリント処理
        '　引数：なし
        '　戻値：なし
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim strSortkey As String = "TENPO , BUNRI , BUMON "
        Dim mblnチェック As Boolean
        Dim mrow As DataRow
        Dim mdtb As DataTable
        Dim i As Integer    '店舗set用カウンタ
        Dim dtb As DataTable
        Dim dtv As DataView

        With gFrmプリント範囲
            ' Progress slot 0 holds the total of 6 steps and slot 1 the current step. Message 37
            ' is shown while the run is in progress.
            .CntFP.mcntFPintPbar(0) = 6
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)
            With gobjCommDB
                If .FncGET_MSG(37, 37) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            ' The report totals depend on this flag: subRowData_Syori and
            ' subRowData_Syori_TenpoTotal sum all stores under 99999 when it is True, else each
            ' store keeps its own rows. Shown pre-checks box 3 of check group 1.
            gblnAllTenpo = gFrmプリント範囲.chk1_3.Checked
            ' Clear removes rows but keeps the columns and keys, so the tables are ready for the
            ' new passes.
            gdtbMain.Clear()
            gdtbTenpoTotal.Clear()
            ' gobj日付管理 needs the week start, fiscal start and closing day before its range methods
            ' are called below.
            gobj日付管理.mint週開始 = gintIni週開始曜日
            gobj日付管理.mint期首 = gint期首
            gobj日付管理.mint締日 = gint締日
            ' Both sales-period bounds move back one year. AddYears turns 29 February into 28
            ' February.
            Dim Ymd３From As Date = CType(.txt年月日３From.Text, Date)
            Ymd３From = Ymd３From.AddYears(-1)
            Dim Ymd３To As Date = CType(.txt年月日３To.Text, Date)
            Ymd３To = Ymd３To.AddYears(-1)
            ' CStr of a Date uses the current culture's short date format, and with a zero time
            ' part only the date is written. The digits come out as yyyymmdd only when that format
            ' is year/month/day with slashes.
            gobj日付管理.mintStartDate = CInt(Replace(CStr(Ymd３From), "/", ""))
            gobj日付管理.mintEndDate = CInt(Replace(CStr(Ymd３To), "/", ""))
            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()
            mdecRec_Cnt = 0     'Dec型０セット
            '-----------------------------------------------
            'MainTable作り
            '-----------------------------------------------
            If gudt項目Data(0).mintFlag = 1 Then
                ' The title row's Flag (1 in the default definition) decides whether the store
                ' clause is prepared.
                gobjBumon.mintKaisya = gintIni会社
                subMainTable_New_Set()
            End If
            ' Purchases run only when the work data for the purchase dates was built. The stock,
            ' sales and previous-year passes always run, and each adds its row count to
            ' mdecRec_Cnt.
            If Fnc商品ﾏｽﾀﾃﾞｰﾀ取得() Then
                sub仕入関連ﾃﾞｰﾀ取得()
            End If
            sub在庫関連ﾃﾞｰﾀ取得()
            sub売上関連ﾃﾞｰﾀ取得()
            sub前年売上関連ﾃﾞｰﾀ取得()
            .CntFP.mcntFPintPbar(1) = 6
            .CntFP.cntsubFP_Disp(6)
            '-----------------------------------------------
            '有効な部門のみ残し、店舗・事業部・部門順に並べ替え
            '-----------------------------------------------
            i = 0
            ' Clone copies the columns and primary key but no rows. Only departments that pass
            ' fncBumon_Check are imported into it.
            mdtb = gdtbMain.Clone
            For i = 0 To gdtbMain.Rows.Count - 1
                mrow = gdtbMain.Rows(i)
                gobjBumon.mintKaisya = gintIni会社
                gobjBumon.mintCd = CInt(mrow("BUMON"))

                mblnチェック = gobjBumon.fncBumon_Check()
                If mblnチェック = True Then
                    mdtb.ImportRow(mrow)
                End If

            Next
            gdtbMain.Clear()
            ' gdtbMain now refers to the filtered table, so later code sees only valid
            ' departments.
            gdtbMain = mdtb
            dtv = gdtbMain.DefaultView
            dtb = gdtbMain.Clone
            ' Sorting the DefaultView and importing its rows into a fresh clone stores the rows in
            ' store, group, department order. The report can then read them directly in that
            ' order.
            dtv.Sort = strSortkey
            For Each dtrv As DataRowView In dtv
                dtb.ImportRow(dtrv.Row)
            Next
            gdtbMain.Clear()
            gdtbMain = dtb

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            ' The count includes rows fetched before the department check, so it can be above zero
            ' even when gdtbMain ends up empty.
            If mdecRec_Cnt = 0 Then                           '２０１２　
                With gobjCommDB
                    If .FncGET_MSG(15, 15) = True Then  '対象データは存在しません!!(NotFoundMsg) 151
                        MsgBox(.mstrMsg_1)
                    End If
                End With

                ' With no data, focus goes back to the first usable input: the store box if it is
                ' enabled, otherwise the date box.
                If .txt店舗From.Enabled = True Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                End If

                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)
                '----------------------------
            End If

        End With

    End Sub

    ''' <summary>
    ''' Builds store, season and purchase-date (年月日) fragments with the same rules as
    ''' Fnc在庫用TANAKAN_Set and prepares the work data. Its result decides whether the purchase pass
    ''' runs.
    ''' </summary>
    Private Function Fnc商品ﾏｽﾀﾃﾞｰﾀ取得() As Boolean

        Fnc商品ﾏｽﾀﾃﾞｰﾀ取得 = True

        Dim strACCOUNTWhere As String
        Dim strKISETUWhere As String
        Dim strHATSODTWhere As String
        Dim clsTANAKAN As clsTANAKAN_SUB
        Dim str売来Where As String = ""
        Dim str季節Where As String = ""
        Dim strSQLWhere As String = ""
        Dim iX As Integer
        Dim intTENPOMAX As Integer
        Dim intKisetuMax As Integer
        Dim i As Integer
        Dim j As Integer

        '-----------------------------------------------
        '開発仕入の場合(期間指定)
        '年月、伝票日付、日付2項目を使用し日付条件を作成
        '-----------------------------------------------
        strACCOUNTWhere = ""
        strKISETUWhere = ""
        strHATSODTWhere = ""

        If gudt項目Data(C_店舗).mintFlag <> 0 Then
            If gudt項目Data(C_店舗).mintFlag = 10 Or _
              gudt項目Data(C_店舗).mintFlag = 11 Then
                intTENPOMAX = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max
                str売来Where = " AND TENPO IN (0"
                With gFrmプリント範囲
                    For iX = 0 To intTENPOMAX - 1
                        If .gFrm店舗選択.mudtTENPO_SET(iX).blnTSEL = True Then
                            str売来Where = str売来Where & "," & .gFrm店舗選択.mudtTENPO_SET(iX).intCd
                        End If
                    Next
                End With
                str売来Where = str売来Where & ")"
            Else
                If gintIni処理店舗 = 99999 Then
                    If gudt項目Data(C_店舗).mintToTxtFlag = 0 Then
                        str売来Where = " AND TENPO = " & gFrmプリント範囲.txt店舗From.Text
                    ElseIf gudt項目Data(C_店舗).mintToTxtFlag = 1 Then
                        str売来Where = " AND TENPO BETWEEN " & gFrmプリント範囲.txt店舗From.Text & " AND " & gFrmプリント範囲.txt店舗To.Text
                    End If
                Else
                    str売来Where = " AND TENPO = " & gintIni処理店舗
                End If
            End If
        End If

        If gudt項目Data(C_季節).mintFlag <> 0 Then
            If gudt項目Data(C_季節).mintFlag = 10 Or _
              gudt項目Data(C_季節).mintFlag = 11 Then
                intKisetuMax = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max
                str季節Where = " AND KISETU IN (0"
                With gFrmプリント範囲
                    For j = 0 To intKisetuMax - 1
                        If .gFrm季節選択.mudtKISETU_SET(j).blnSEL = True Then
                            str季節Where = str季節Where & "," & .gFrm季節選択.mudtKISETU_SET(j).intCd
                        End If
                    Next
                End With
                str季節Where = str季節Where & ")"
            Else
                If gudt項目Data(C_季節).mintToTxtFlag = 0 Then
                    str季節Where = " AND KISETU = " & gFrmプリント範囲.txt季節From.Text
                ElseIf gudt項目Data(C_季節).mintToTxtFlag = 1 Then
                    str季節Where = " AND KISETU BETWEEN " & gFrmプリント範囲.txt季節From.Text & " AND " & gFrmプリント範囲.txt季節To.Text
                End If
            End If
        End If
        '条件指定あり(開発仕入の場合のみ)

        If gudt項目Data(C_年月日).mintFlag = 1 Then
            ' A range of exactly 0 to 99999999 adds no date clause. Any other pair becomes an
            ' SSDATE BETWEEN over the digits left after removing the slashes.
            If CInt(Replace(gFrmプリント範囲.txt年月日From.Text, "/", "")) = 0 And _
            CInt(Replace(gFrmプリント範囲.txt年月日To.Text, "/", "")) = 99999999 Then
                '　Where条件なし(クリア)スルー
            Else
                strSQLWhere = " AND SSDATE BETWEEN " & Replace(gFrmプリント範囲.txt年月日From.Text, "/", "") & _
                " AND " & Replace(gFrmプリント範囲.txt年月日To.Text, "/", "")
            End If
        End If

        clsTANAKAN = New clsTANAKAN_SUB
        With clsTANAKAN
            .mintKAISYA = gintIni会社
            .mintTENPO = gintIni店舗
            .mintTNMTNO = gintIni端末
            ' The return value comes straight from fncTANAKAN_SUB_SET.
            Fnc商品ﾏｽﾀﾃﾞｰﾀ取得 = .fncTANAKAN_SUB_SET(gstrAPL_PATH, str売来Where, str季節Where, strSQLWhere)

        End With
        clsTANAKAN = Nothing

    End Function

    ''' <summary>
    ''' Builds a store condition on A.CD from the dialog, either as a range or as a list of ticked
    ''' stores.
    ''' </summary>
    Private Sub subMainTable_New_Set()


        Dim i As Integer
        Dim j As Integer
        Dim strTENPOWhere As String = ""    '店舗Where
        Dim strSIIREWhere As String = ""    '季節Where
        Dim intCNT As Integer

        With gFrmプリント範囲

            If gudt項目Data(C_店舗).mintFlag = 1 Then
                'DBテーブルの段階で警戒
                If gintIni処理店舗 = 99999 Then
                    strTENPOWhere = " AND A.CD BETWEEN  " & CInt(gFrmプリント範囲.txt店舗From.Text) & " AND " & CInt(gFrmプリント範囲.txt店舗To.Text)
                Else
                    ' With a fixed processing store, both bounds come from the store From box, so
                    ' the range covers a single store.
                    strTENPOWhere = " AND A.CD BETWEEN  " & CInt(gFrmプリント範囲.txt店舗From.Text) & " AND " & CInt(gFrmプリント範囲.txt店舗From.Text)
                End If
            Else

                intCNT = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

                If gudt項目Data(C_店舗).mintFlag = 10 Or _
                       gudt項目Data(C_店舗).mintFlag = 11 Then
                    strTENPOWhere = " AND A.CD IN ( 0 "
                    For i = 0 To intCNT - 1
                        If .gFrm店舗選択.mudtTENPO_SET(i).blnTSEL = True Then  '店舗チェック
                            ' "####" writes the code without leading zeros, so store 0042 is added
                            ' to the list as 42.
                            strTENPOWhere = strTENPOWhere & "," & Format(.gFrm店舗選択.mudtTENPO_SET(i).intCd, "####")
                        End If
                    Next
                    strTENPOWhere = strTENPOWhere & " ) "
                End If
            End If

            '----------------------------------------------------------
        End With
    End Sub


End Class
