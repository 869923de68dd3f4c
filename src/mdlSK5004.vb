''' <summary>
''' The program's globals: the shared objects and forms, the screen definition arrays, the settings read
''' at start-up, the report tables and the name look-ups.
''' </summary>
Module mdlSK5004
    ''' <summary>
    ''' C_分類 and C_部門 are the MAIN values that gFnc分類名称取得 and gFnc部門名称取得 pass to fncSname名称取得. There
    ''' each becomes the first value of the two-part key searched in gdtbSname.
    ''' </summary>
    Private Const C_分類 As Integer = 5        'SNAME MAIN 分類
    Private Const C_部門 As Integer = 6        'SNAME MAIN 部門

    '-----------------------------------------------
    '共通クラス・マスタ
    '-----------------------------------------------
    Public gobjCommDB As New clsCommDB.mclsCommDB
    Public gobjTenpo As New clsTENPO.mclsTENPO
    Public gobjDbnri As New clsDBNRI.mclsDBNRI
    Public gobjBunri As New clsBUNRI.mclsBUNRI
    Public gobjBumon As New clsBUMON.mclsBUMON
    Public gobjTanto As New clsTANTO.mclsTANTO
    Public gobjSiire As New clsSIIRE.mclsSIIRE
    Public gobjMaker As New clsMAKER.mclsMAKER
    Public gobjSyohn As New clsSYOHN.mclsSYOHN
    Public gobjKmf As New clsKMF.mclsKMF
    Public gobjClass As New clsCLASS.mclsCLASS
    Public gobjSname As New clsSNAME.mclsSNAME
    Public gobjTanakan As New clsTANAKAN.mclsTANAKAN
    Public gobjRegmf As New clsREGMF.mclsREGMF
    Public gobjSystm As New clsSYSTM.mclsSYSTM
    Public gobj日付管理 As New cls日付管理
    ''' <summary>
    ''' These forms are built with New as module fields, as the master objects above are, so their
    ''' constructors run when mdlSK5004 is first used. The program then shares these single
    ''' instances through these names.
    ''' </summary>
    Public gFrmMs_Get As New FrmMs_Get
    Public gFrm集計明細 As New Frm集計明細
    Public gFrmプリント範囲 As New Frmプリント範囲
    ''' <summary>
    ''' New NpgsqlConnection without a connection string only creates the object; nothing here sets
    ''' a connection string or opens it.
    ''' </summary>
    Public mcnnMate As New Npgsql.NpgsqlConnection

    '-----------------------------------------------
    '集計・名称DataTable
    '-----------------------------------------------
    Public gdtbMain As New DataTable
    ''' <summary>
    ''' Both tables start with no columns and no primary key, so their schema has to be added before
    ''' rows go in.
    ''' </summary>
    Public gdtbTenpoTotal As New DataTable
    ''' <summary>
    ''' fncSname名称取得 calls Rows.Find with two values, so this table needs a two-column primary key,
    ''' MAIN first and the code second, before the first name look-up. DataRowCollection.Find throws
    ''' when the table has no primary key.
    ''' </summary>
    Public gdtbSname As New DataTable

    Public Structure ItemData
        Public intTENPO As Integer
        Public intBunri As Integer
        Public intBumon As Integer
        Public decSir_Yos As Decimal
        Public decSir_Ukei As Decimal
        Public decZai_Ukei As Decimal
        Public decUri_Yos As Decimal
        Public decUri As Decimal
        Public decD_Uri As Decimal
        Public decLoss As Decimal
        Public decAra_Kin As Decimal
        Public decZ_Uri As Decimal
    End Structure
    ''' <summary>
    ''' ItemData is a Structure, so copying gItemData into a local variable gives an independent
    ''' copy, and changes made to that copy do not reach this shared value.
    ''' </summary>
    Public gItemData As ItemData

    Public Structure 帳票ヘッダー項目Data
        Public mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5, mstrHeaderNm6 As String
        Public mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10, mstrHeaderNm11, mstrHeaderNm12 As String
        Public mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15, mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18 As String
        Public mstrHeaderNm19, mstrHeaderNm20, mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24 As String
        Public mstrHeaderNm25, mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure

    '-----------------------------------------------
    '画面定義(項目 0:タイトル 1-23:各項目)
    '-----------------------------------------------
    Public gudt項目Data(23) As udt項目Data
    ''' <summary>
    ''' VB array declarations give the upper bound, so gudtCommandData holds six entries (0-5), each
    ''' Box array three (0-2) and gudt帳票ヘッダー項目Data five (0-4). The gudt項目Data(23) above gives 24
    ''' entries: index 0 for the title and 1-23 for the items.
    ''' </summary>
    Public gudtCommandData(5) As udtCommandData
    Public gudtチェックボックス項目Data(2) As udtBox項目Data
    Public gudtラジオボックス項目Data(2) As udtBox項目Data
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目Data

    '-----------------------------------------------
    'プログラム情報
    '-----------------------------------------------
    Public gstrPGMID As String = "SK5004"
    Public gstrName As String = "SK5004"
    Public gstrVER As String
    Public gHeaderTitle As String
    Public gstrAPL_PATH As String
    Public gstrPrinterNm As String
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gblnAllTenpo As Boolean
    Public gintPrintType As Integer            '1:印刷 2:即印刷 3:ＰＤＦ

    '-----------------------------------------------
    '共通設定ファイル
    '-----------------------------------------------
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer

    '-----------------------------------------------
    'ファンクションキー色
    '-----------------------------------------------
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Plum
    Public gcolFＣＳＶ As Color = Color.Black

    ''' <summary>部門名称 of the code from gdtbSname; "" when it has none.</summary>
    Public Function gFnc部門名称取得(ByVal objCd As Object) As String
        ' With objCd 12 the look-up key is {6, 12L}, the row of code 12 under MAIN 6.
        Return fncSname名称取得(C_部門, objCd)
    End Function

    ''' <summary>分類名称 of the code from gdtbSname; "" when it has none.</summary>
    Public Function gFnc分類名称取得(ByVal objCd As Object) As String
        Return fncSname名称取得(C_分類, objCd)
    End Function

    ''' <summary>
    ''' Builds the key {intMain, CLng(objCd)} and finds the row by primary key. CLng turns "007"
    ''' into 7 and Nothing into 0, and throws on DBNull or non-numeric text. It rounds a fraction to
    ''' the nearest whole number with halves going to even, so 12.5 looks up 12.
    ''' </summary>
    Private Function fncSname名称取得(ByVal intMain As Integer, ByVal objCd As Object) As String
        Dim row As DataRow = gdtbSname.Rows.Find(New Object() {intMain, CLng(objCd)})
        ' A code with no row gives "" rather than Nothing, so the result can be shown or joined to
        ' text without a null check.
        If row Is Nothing Then Return ""
        ' CStr throws InvalidCastException when NM holds DBNull, so a row with a null name is not
        ' turned into "" the way a missing row is.
        Return CStr(row("NM"))
    End Function
End Module
