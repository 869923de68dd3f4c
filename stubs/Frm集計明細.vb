' Stand-in for the maker's aggregation engine Frm集計明細 (a shared library that can't be had here).
' Each time it is shown it sums the movements that gPara明細 asks for into gudtOutTable_1, one row per
' (GTENPO, GBUNRI, GBUMON), with each gPara基本 slot the program sets as a condition, and closes itself.
' It reads the views of stubs/db/schema.sql.
Imports clsCommDB

Public Structure udtPara基本
    Public blnWhereFlag As Boolean
    Public lngFrom As Long
    Public lngTo As Long
    Public intGroup As Integer
End Structure

Public Structure udtPara明細
    Public blnGetFlag As Boolean
End Structure

Public Structure udtPara取得
    Public blnGetFlag As Boolean
    Public intTotal41 As Integer
End Structure

Public Structure udtParaヒント
    Public strHinto As String
End Structure

Public Class Frm集計明細
    Inherits Form
    Private Const C_在庫 As Integer = 41
    ''' <summary>The column that each gPara基本 slot limits.</summary>
    Private Shared ReadOnly mstrColumn As New Dictionary(Of Integer, String) From {
        {1, "DDATE"}, {3, "TENPO"}, {4, "DBNRI"}, {5, "BUNRI"}, {6, "BUMON"}, {7, "SIIRE"}, {8, "MAKER"}, {9, "CLASS"},
        {10, "JAN"}, {11, "TANTO"}, {12, "TOKUI"}, {19, "ITAKU"}, {20, "REGNO"}, {26, "HINBAN"}, {27, "COLOR"},
        {28, "SIZE"}, {29, "KISETU"}, {35, "SSDATE"}}
    Private Shared ReadOnly mstrAmount() As String = {"YOS_B_DKEI", "SIRALL_UKEI", "TOT1_UKEI", "YOS_B_URKEI",
        "URIALL_URKEI", "URIALL_UNEBIK", "URIALL_SORI", "URIALL_DKEI"}

    Public gcnnMate As NpgsqlConnection
    Public gudtOutTable_1 As New DataTable
    Public gPara基本(60) As udtPara基本
    Public gPara明細(60) As udtPara明細
    Public gPara取得(60) As udtPara取得
    Public gParaヒント(60) As udtParaヒント
    Public gblnTanaJanFlag As Boolean
    Public gintTanaTenpo As Integer
    Public gintTanaTNMTNO As Integer
    Public gintTanaDate As Integer
    Public gintDataTableNo As Integer
    Public gintBaraType As Integer
    Public gblnFrmDisp As Boolean
    Public gstrHINBANFrom As String
    Public gstrHINBANTo As String
    Public mblnTenpoFree As Boolean, mudtTENPO_SET() As Integer = {}, mintTENPO_Free_MAX As Integer
    Public mblnBumonFree As Boolean, mudtBUMON_SET() As Integer = {}, mintBUMON_Free_MAX As Integer
    Public mblnSiireFree As Boolean, mudtSIIRE_SET() As Integer = {}, mintSIIRE_Free_MAX As Integer
    Public mblnMakerFree As Boolean, mudtMAKER_SET() As Integer = {}, mintMAKER_Free_MAX As Integer
    Public mblnKisetuFree As Boolean, mudtKISETU_SET() As Integer = {}, mintKISETU_Free_MAX As Integer

    Public Sub New()
        Me.Text = "集計中"
        Me.ClientSize = New Size(240, 40)
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

    ''' <summary>Clears every parameter and code set before a new fetch.</summary>
    Public Sub subPara_new()
        ReDim gPara基本(60), gPara明細(60), gPara取得(60), gParaヒント(60)
        mblnTenpoFree = False : mudtTENPO_SET = {} : mintTENPO_Free_MAX = 0
        mblnBumonFree = False : mudtBUMON_SET = {} : mintBUMON_Free_MAX = 0
        mblnSiireFree = False : mudtSIIRE_SET = {} : mintSIIRE_Free_MAX = 0
        mblnMakerFree = False : mudtMAKER_SET = {} : mintMAKER_Free_MAX = 0
        mblnKisetuFree = False : mudtKISETU_SET = {} : mintKISETU_Free_MAX = 0
        gstrHINBANFrom = "" : gstrHINBANTo = ""
    End Sub

    ''' <summary>Each ShowDialog runs the fetch once it is shown (Shown itself comes only on the first).</summary>
    Private Sub Frm集計明細_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then Me.BeginInvoke(New MethodInvoker(AddressOf sub集計))
    End Sub

    Private Sub sub集計()
        gudtOutTable_1 = New DataTable
        gudtOutTable_1.PrimaryKey = {gudtOutTable_1.Columns.Add("GTENPO", GetType(Integer)),
            gudtOutTable_1.Columns.Add("GBUNRI", GetType(Integer)), gudtOutTable_1.Columns.Add("GBUMON", GetType(Integer))}
        For Each strCol As String In mstrAmount
            gudtOutTable_1.Columns.Add(strCol, GetType(Decimal)).DefaultValue = 0D
        Next
        If gPara明細(2).blnGetFlag Then subSum("V_YOSAN", "SUM(B_DKEI) AS YOS_B_DKEI, SUM(B_URKEI) AS YOS_B_URKEI", "", New List(Of Object))
        If gPara明細(3).blnGetFlag And gPara取得(C_在庫).blnGetFlag Then
            ' stock as of gPara基本(1).lngTo: each movement kind k that is asked for, with its sign intTotal41
            Dim strKbn As String = ""
            For k As Integer = 1 To 40
                If gPara取得(k).blnGetFlag Then strKbn = strKbn & " WHEN " & k & " THEN " & gPara取得(k).intTotal41
            Next
            Dim lstPara As New List(Of Object)
            Dim strDate As String = " AND DDATE <= " & fncPara(lstPara, gPara基本(1).lngTo)
            subSum("V_IDOTZ", "SUM(UKEI * CASE KBN" & strKbn & " ELSE 0 END) AS TOT1_UKEI", strDate, lstPara)
        ElseIf gPara明細(3).blnGetFlag Then
            subSum("V_SITZM", "SUM(UKEI) AS SIRALL_UKEI", "", New List(Of Object))
        End If
        Dim strUri As String = ""
        If gPara明細(4).blnGetFlag Then strUri = strUri & ", SUM(URKEI) AS URIALL_URKEI, SUM(DKEI) AS URIALL_DKEI"
        If gPara明細(7).blnGetFlag Then strUri = strUri & ", SUM(UNEBIK) AS URIALL_UNEBIK"
        If gPara明細(11).blnGetFlag Then strUri = strUri & ", SUM(SORI) AS URIALL_SORI"
        If strUri <> "" Then subSum("V_URTZM", strUri.Substring(2), "", New List(Of Object))
        Me.Close()
    End Sub

    Private Shared Function fncPara(ByVal lstPara As List(Of Object), ByVal objValue As Object) As String
        lstPara.Add(objValue)
        Return "@p" & (lstPara.Count - 1)
    End Function

    ''' <summary>The condition of slot n on column strCol: the slot's code set as an IN list, or its range.</summary>
    Private Function fncCondition(ByVal n As Integer, ByVal strCol As String, ByVal lstPara As List(Of Object)) As String
        Dim intSet() As Integer = Nothing
        Select Case n
            Case 3 : If mblnTenpoFree Then intSet = mudtTENPO_SET
            Case 6 : If mblnBumonFree Then intSet = mudtBUMON_SET
            Case 7 : If mblnSiireFree Then intSet = mudtSIIRE_SET
            Case 8 : If mblnMakerFree Then intSet = mudtMAKER_SET
            Case 29 : If mblnKisetuFree Then intSet = mudtKISETU_SET
            Case 26 : Return " AND HINBAN BETWEEN " & fncPara(lstPara, gstrHINBANFrom) & " AND " & fncPara(lstPara, gstrHINBANTo)
        End Select
        If intSet Is Nothing Then
            Return " AND " & strCol & " BETWEEN " & fncPara(lstPara, gPara基本(n).lngFrom) & " AND " & fncPara(lstPara, gPara基本(n).lngTo)
        End If
        If intSet.Length = 0 Then Return " AND 1 = 0"
        Dim strIn As New List(Of String)
        For Each intCd As Integer In intSet
            strIn.Add(fncPara(lstPara, CLng(intCd)))
        Next
        Return " AND " & strCol & " IN (" & String.Join(",", strIn) & ")"
    End Function

    ''' <summary>Sums one view by store, 分類 and 部門 and adds the sums to gudtOutTable_1.</summary>
    Private Sub subSum(ByVal strView As String, ByVal strSum As String, ByVal strWhere As String, ByVal lstPara As List(Of Object))
        Dim dtbCol As DataTable = mclsCommDB.fncSelect(gcnnMate, "SELECT * FROM " & strView & " LIMIT 0")
        For Each kv As KeyValuePair(Of Integer, String) In mstrColumn
            If gPara基本(kv.Key).blnWhereFlag AndAlso dtbCol.Columns.Contains(kv.Value) Then
                strWhere = strWhere & fncCondition(kv.Key, kv.Value, lstPara)
            End If
        Next
        If gblnTanaJanFlag AndAlso dtbCol.Columns.Contains("JAN") Then
            strWhere = strWhere & " AND (TENPO, JAN) IN (SELECT STENPO, JAN FROM TANAKAN WHERE TENPO = " &
                fncPara(lstPara, gintTanaTenpo) & " AND TNMTNO = " & fncPara(lstPara, gintTanaTNMTNO) & ")"
        End If
        Dim dtb As DataTable = mclsCommDB.fncSelect(gcnnMate, "SELECT TENPO AS GTENPO, BUNRI AS GBUNRI, BUMON AS GBUMON, " & strSum &
            " FROM " & strView & " WHERE 1 = 1" & strWhere & " GROUP BY TENPO, BUNRI, BUMON ORDER BY TENPO, BUNRI, BUMON", lstPara.ToArray)
        For Each row As DataRow In dtb.Rows
            Dim objKey() As Object = {row(0), row(1), row(2)}
            Dim rowOut As DataRow = gudtOutTable_1.Rows.Find(objKey)
            If rowOut Is Nothing Then
                rowOut = gudtOutTable_1.Rows.Add(objKey)
            End If
            For i As Integer = 3 To dtb.Columns.Count - 1
                rowOut(dtb.Columns(i).ColumnName.ToUpper) = CDec(row(i))
            Next
        Next
    End Sub
End Class

''' <summary>Rebuilds this terminal's TANAKAN from the product master with the program's WHERE fragments.</summary>
Public Class clsTANAKAN_SUB
    Public mintKAISYA As Integer
    Public mintTENPO As Integer
    Public mintTNMTNO As Integer

    Public Function fncTANAKAN_SUB_SET(ByVal strPath As String, ByVal strTenpoWhere As String, ByVal strKisetuWhere As String, ByVal strSQLWhere As String) As Boolean
        Dim objCommDB As New mclsCommDB With {.mstrPATH = strPath}
        If Not objCommDB.pfc共通開始(Nothing) OrElse Not objCommDB.pfcDBOpen() Then Return False
        Using cnn As NpgsqlConnection = objCommDB.mcnnMate
            mclsCommDB.fncExecute(cnn, "DELETE FROM TANAKAN WHERE KAISYA = @p0 AND TENPO = @p1 AND TNMTNO = @p2", mintKAISYA, mintTENPO, mintTNMTNO)
            mclsCommDB.fncExecute(cnn, "INSERT INTO TANAKAN (KAISYA, TENPO, TNMTNO, STENPO, JAN) SELECT @p0, @p1, @p2, TENPO, JAN FROM SYOHN WHERE KAISYA = @p0" &
                                  strTenpoWhere & strKisetuWhere & strSQLWhere, mintKAISYA, mintTENPO, mintTNMTNO)
        End Using
        Return True
    End Function
End Class

''' <summary>The date range of a print: week start, period start, closing day and the from/to dates (yyyymmdd).</summary>
Public Class cls日付管理
    Public mint週開始 As Integer
    Public mint期首 As Integer
    Public mint締日 As Integer
    Public mintStartDate As Integer
    Public mintEndDate As Integer

    ''' <summary>True when mintStartDate..mintEndDate is a range of valid dates.</summary>
    Public Function Fnc日付範囲取得() As Boolean
        Dim dteFrom, dteTo As Date
        Return Date.TryParseExact(CStr(mintStartDate), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, dteFrom) AndAlso
            Date.TryParseExact(CStr(mintEndDate), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, dteTo) AndAlso dteFrom <= dteTo
    End Function

    ''' <summary>True when the months of mintStartDate..mintEndDate are in order.</summary>
    Public Function Fnc年月範囲取得() As Boolean
        Return mintStartDate \ 100 <= mintEndDate \ 100
    End Function
End Class

''' <summary>The maker's master look-up form: only the shared connection is handed to it.</summary>
Public Class FrmMs_Get
    Public mcnnMate As NpgsqlConnection
End Class
