''' <summary>
''' Shows a purchase, stock and sales budget report in a multi-row grid and exports the same figures
''' by function key as print, immediate print, PDF or CSV. The grid has one line for each row of
''' gdtbMain, a category subtotal line after each run of equal BUNRI, and a store total line after
''' each run of equal TENPO. When the form is shown it fills the header and function panels, builds
''' the store caption from the selection held on gFrmプリント範囲, then walks gdtbMain once. During that
''' walk mRow_Main and the three subﾃﾞｰﾀ設定 routines write each grid line, while the mdecBunri and
''' mdecTenpo fields carry the running sums. Every 構成比 ratio divides by the store's row in
''' gdtbTenpoTotal, found by TENPO, and gHeaderTitle, set when the form is shown, names the CSV and
''' PDF files. The CSV export zeroes the mdecTenpo fields and sums them over every row of every
''' store for its single TOTAL line.
''' </summary>
Public Class mFrmSK5004_売上予算推移表
    '終了
    Private Const C_F終了 As Integer = 1
    '中止
    Private Const C_F中止 As Integer = 3
    '印刷
    Private Const C_F印刷 As Integer = 5
    '即印刷
    Private Const C_F即印刷 As Integer = 6
    'ＰＤＦ
    Private Const C_FＰＤＦ As Integer = 7
    'ＣＳＶ
    Private Const C_FＣＳＶ As Integer = 8
    Private Const C_F実行 As Integer = 12

    ''' <summary>
    ''' Index into gFrmプリント範囲.gudt項目Data that selects the store-range item read by 店舗表示処理.
    ''' </summary>
    Private Const C_店舗 As Integer = 1

    ''' <summary>
    ''' Current source row, shared with the subﾃﾞｰﾀ設定 routines, which read their figures, names and
    ''' store key from it rather than from a parameter. Before a subtotal or total line is written
    ''' it is pointed back at the previous row, so those lines take the name and store of the group
    ''' being closed.
    ''' </summary>
    Private mRow_Main As DataRow

    ''' <summary>
    ''' Store-level running sums, one per value column. The grid fill restarts them at each store's
    ''' first row, while fncCSV_Write_Item zeroes them once and then sums them over all rows.
    ''' </summary>
    Private mdecTenpo_Sir_Yos As Decimal = 0
    Private mdecTenpo_Sir_Ukei As Decimal = 0
    Private mdecTenpo_Zai_Ukei As Decimal = 0
    Private mdecTenpo_Uri_Yos As Decimal = 0
    Private mdecTenpo_Uri As Decimal = 0
    Private mdecTenpo_D_Uri As Decimal = 0
    Private mdecTenpo_Loss As Decimal = 0
    Private mdecTenpo_Ara_Kin As Decimal = 0
    Private mdecTenpo_Z_Uri As Decimal = 0

    ''' <summary>
    ''' Category-level running totals. They restart from the row that opens a category or store.
    ''' </summary>
    Private mdecBunri_Sir_Yos As Decimal = 0
    Private mdecBunri_Sir_Ukei As Decimal = 0
    Private mdecBunri_Zai_Ukei As Decimal = 0
    Private mdecBunri_Uri_Yos As Decimal = 0
    Private mdecBunri_Uri As Decimal = 0
    Private mdecBunri_D_Uri As Decimal = 0
    Private mdecBunri_Loss As Decimal = 0
    Private mdecBunri_Ara_Kin As Decimal = 0
    Private mdecBunri_Z_Uri As Decimal = 0


    Private Sub mFrmSK5004_売上予算推移表_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode >= System.Windows.Forms.Keys.F1 And e.KeyCode <= System.Windows.Forms.Keys.F24 Then
            ' Keys.F1 has code 112, so subtracting 111 turns F1 to F24 into 1 to 24, matching the
            ' C_F constants; F5 gives 116 - 111 = 5, which is C_F印刷.
            Me.CntFP.cntFkey_Down_Chk(CInt(e.KeyCode) - 111)
        End If
    End Sub

    Private Sub FrmSK5004_売上予算推移表_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Memo of item 0 becomes the report title, which the CSV and PDF routines later reuse for
        ' the dialog title and file name.
        gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
        ' Header slots 0 to 8 alternate labels and values, and mcntHP_Disp draws them once all are
        ' set.
        Me.CntHP.mcntHP_Init()
        Me.CntHP.mcntHP_NAME(0) = gHeaderTitle
        Me.CntHP.mcntHP_NAME(1) = gstrName
        Me.CntHP.mcntHP_NAME(2) = gstrVER
        Me.CntHP.mcntHP_NAME(3) = "店舗番号:"
        Me.CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
        Me.CntHP.mcntHP_NAME(5) = "端末番号:"
        Me.CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
        Me.CntHP.mcntHP_NAME(7) = "担当者:"
        Me.CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
        Me.CntHP.mcntHP_Disp()

        Me.CntFP.mcntFP_Init()
        ' Each key gets an enabled flag, an "F" & number label, a caption and two colours; 中止 is
        ' set up but left disabled.
        Me.CntFP.mcntFPintF_FUNC(0) = True
        '終了
        Me.CntFP.mcntFPintF_FUNC(C_F終了) = True
        Me.CntFP.mcntFPstrL_NAME(C_F終了) = "F" & C_F終了
        Me.CntFP.mcntFPstrB_NAME(C_F終了) = "終了"
        Me.CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
        Me.CntFP.mcntFPcolFColor(C_F終了) = Color.Black
        '中止
        Me.CntFP.mcntFPintF_FUNC(C_F中止) = False
        Me.CntFP.mcntFPstrL_NAME(C_F中止) = "F" & C_F中止
        Me.CntFP.mcntFPstrB_NAME(C_F中止) = "中止"
        Me.CntFP.mcntFPcolBColor(C_F中止) = Color.LightPink
        Me.CntFP.mcntFPcolFColor(C_F中止) = Color.Red
        '印刷
        Me.CntFP.mcntFPintF_FUNC(C_F印刷) = True
        Me.CntFP.mcntFPstrL_NAME(C_F印刷) = "F" & C_F印刷
        Me.CntFP.mcntFPstrB_NAME(C_F印刷) = "印刷"
        Me.CntFP.mcntFPcolBColor(C_F印刷) = gcolB表示
        Me.CntFP.mcntFPcolFColor(C_F印刷) = gcolF表示
        '即印刷
        Me.CntFP.mcntFPintF_FUNC(C_F即印刷) = True
        Me.CntFP.mcntFPstrL_NAME(C_F即印刷) = "F" & C_F即印刷
        Me.CntFP.mcntFPstrB_NAME(C_F即印刷) = "即印刷"
        Me.CntFP.mcntFPcolBColor(C_F即印刷) = gcolB即印字
        Me.CntFP.mcntFPcolFColor(C_F即印刷) = gcolF即印字
        'ＰＤＦ
        Me.CntFP.mcntFPintF_FUNC(C_FＰＤＦ) = True
        Me.CntFP.mcntFPstrL_NAME(C_FＰＤＦ) = "F" & C_FＰＤＦ
        Me.CntFP.mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
        Me.CntFP.mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
        Me.CntFP.mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ
        'ＣＳＶ
        Me.CntFP.mcntFPintF_FUNC(C_FＣＳＶ) = True
        Me.CntFP.mcntFPstrL_NAME(C_FＣＳＶ) = "F" & C_FＣＳＶ
        Me.CntFP.mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
        Me.CntFP.mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
        Me.CntFP.mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ

        ' Draws the function panel once all key settings above are in place.
        Me.CntFP.cntsubFP_Disp(C_F終了)

        ' The store caption is set before the grid is filled; the grid stays hidden until the fill
        ' finishes.
        Call 店舗表示処理()

        Call 売上予算推移表表示処理()

    End Sub

    ''' <summary>
    ''' Builds the store caption from the range item on gFrmプリント範囲. Flag 1 gives the From name, or
    ''' "From～To" when mintToTxtFlag is 1. Flags 10 and 11 list the selected stores instead, and any
    ''' other flag leaves the caption empty. For example, with flag 1 and mintToTxtFlag 1, From "A店"
    ''' and To "C店" give "A店～C店".
    ''' </summary>
    Private Sub 店舗表示処理()
        Dim intI As Integer
        Dim strCd As String = ""
        Dim strNM As String = ""
        With gFrmプリント範囲
            ' Flag 1 and flags 10 or 11 cannot hold at once, so at most one of the two blocks adds
            ' text.
            If .gudt項目Data(C_店舗).mintFlag = 1 Then
                If .gudt項目Data(C_店舗).mintToTxtFlag = 1 Then
                    strNM = strNM & gFrmプリント範囲.lbl店舗NmFrom.Text & "～" & gFrmプリント範囲.lbl店舗NmTo.Text
                Else
                    strNM = strNM & gFrmプリント範囲.lbl店舗NmFrom.Text
                End If
            End If

            If .gudt項目Data(C_店舗).mintFlag = 10 Or .gudt項目Data(C_店舗).mintFlag = 11 Then
                ' Flags 10 and 11 list every selected store name followed by a comma, so the text keeps a
                ' trailing comma. strCd is built but not shown.
                For intI = 0 To gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max - 1
                    If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL = True Then
                        strCd = strCd & Format(gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).intCd, "####0") & ","
                        strNM = strNM & gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).strTNM.Trim & ","
                    End If
                Next
            End If
        End With

        ' An empty string here clears the caption when the flag matches neither block.
        Me.lbl店舗NmFrom.Text = strNM

    End Sub

    ''' <summary>
    ''' Walks gdtbMain once and writes grid lines with intRow, which runs ahead of the source index
    ''' by the subtotal and total lines already inserted. For rows (T1,B1), (T1,B1), (T1,B2),
    ''' (T2,B1) the grid gets data 0 and 1, subtotal B1 at 2, data 3, subtotal B2 at 4, total T1 at
    ''' 5, data 6, subtotal 7 and total 8. That is 4 data + 3 store/category pairs + 2 stores = 9
    ''' lines, the MaxMRows formula below. The counts agree only when rows come grouped by TENPO,
    ''' then BUNRI.
    ''' </summary>
    Private Sub 売上予算推移表表示処理()
        ' intRecCNT marks whether the first row has been seen, so the kept keys are seeded only
        ' once.
        Dim intI As Integer = 0
        Dim intRecCNT As Integer = 0
        ' Store and category of the group currently open; a change in either decides which lines
        ' are closed before the next data line.
        Dim intKeep_Tenpo As Integer = 0
        Dim intKeep_Bumon As Integer = 0
        Dim intRow As Integer = 0

        ' Each data row, then a subtotal row after each category and a total row after each store.
        Me.mrs売上予算推移表.MaxMRows = gdtbMain.Rows.Count + gdtbMain.DefaultView.ToTable(True, "TENPO", "BUNRI").Rows.Count + gdtbMain.DefaultView.ToTable(True, "TENPO").Rows.Count

        'Visibleをfalse
        Me.mrs売上予算推移表.Visible = False

        ' Each pass writes exactly one data line, plus a subtotal, or a subtotal and a total,
        ' placed before it when a group closes.
        For intI = 0 To gdtbMain.Rows.Count - 1
            mRow_Main = gdtbMain.Rows(intI)

            ' Seeding from the first row sends it into the same-group branch, so the sums start
            ' from the field values, which are zero when the form has just been created.
            If intRecCNT = 0 Then
                intKeep_Tenpo = mRow_Main("TENPO")
                intKeep_Bumon = mRow_Main("BUNRI")
                intRecCNT = 1
            End If

            ' Same store and category: the data line is written and its figures are added to both
            ' the category and the store sums.
            If intKeep_Tenpo = CInt(mRow_Main("TENPO")) And intKeep_Bumon = CInt(mRow_Main("BUNRI")) Then
                Call subﾃﾞｰﾀ設定＿Normal(intRow)
                mdecBunri_Sir_Yos += CDec(mRow_Main("SIR_YOS"))
                mdecBunri_Sir_Ukei += CDec(mRow_Main("SIR_UKEI"))
                mdecBunri_Zai_Ukei += CDec(mRow_Main("ZAI_UKEI"))
                mdecBunri_Uri_Yos += CDec(mRow_Main("URI_YOS"))
                mdecBunri_Uri += CDec(mRow_Main("URI"))
                mdecBunri_D_Uri += CDec(mRow_Main("D_URI"))
                mdecBunri_Loss += CDec(mRow_Main("LOSS"))
                mdecBunri_Ara_Kin += CDec(mRow_Main("ARA_KIN"))
                mdecBunri_Z_Uri += CDec(mRow_Main("Z_URI"))
                mdecTenpo_Sir_Yos += CDec(mRow_Main("SIR_YOS"))
                mdecTenpo_Sir_Ukei += CDec(mRow_Main("SIR_UKEI"))
                mdecTenpo_Zai_Ukei += CDec(mRow_Main("ZAI_UKEI"))
                mdecTenpo_Uri_Yos += CDec(mRow_Main("URI_YOS"))
                mdecTenpo_Uri += CDec(mRow_Main("URI"))
                mdecTenpo_D_Uri += CDec(mRow_Main("D_URI"))
                mdecTenpo_Loss += CDec(mRow_Main("LOSS"))
                mdecTenpo_Ara_Kin += CDec(mRow_Main("ARA_KIN"))
                mdecTenpo_Z_Uri += CDec(mRow_Main("Z_URI"))
            ElseIf intKeep_Tenpo = CInt(mRow_Main("TENPO")) And intKeep_Bumon <> CInt(mRow_Main("BUNRI")) Then
                ' The subtotal closes the previous row's category.
                mRow_Main = gdtbMain.Rows(intI - 1)
                ' The subtotal takes intRow and the new data line the next index. The category
                ' sums then restart from this row (assigned, not added), while the store sums keep
                ' adding.
                Call subﾃﾞｰﾀ設定＿Bunri(intRow)
                intRow = intRow + 1
                mRow_Main = gdtbMain.Rows(intI)
                Call subﾃﾞｰﾀ設定＿Normal(intRow)
                mdecBunri_Sir_Yos = CDec(mRow_Main("SIR_YOS"))
                mdecBunri_Sir_Ukei = CDec(mRow_Main("SIR_UKEI"))
                mdecBunri_Zai_Ukei = CDec(mRow_Main("ZAI_UKEI"))
                mdecBunri_Uri_Yos = CDec(mRow_Main("URI_YOS"))
                mdecBunri_Uri = CDec(mRow_Main("URI"))
                mdecBunri_D_Uri = CDec(mRow_Main("D_URI"))
                mdecBunri_Loss = CDec(mRow_Main("LOSS"))
                mdecBunri_Ara_Kin = CDec(mRow_Main("ARA_KIN"))
                mdecBunri_Z_Uri = CDec(mRow_Main("Z_URI"))
                mdecTenpo_Sir_Yos += CDec(mRow_Main("SIR_YOS"))
                mdecTenpo_Sir_Ukei += CDec(mRow_Main("SIR_UKEI"))
                mdecTenpo_Zai_Ukei += CDec(mRow_Main("ZAI_UKEI"))
                mdecTenpo_Uri_Yos += CDec(mRow_Main("URI_YOS"))
                mdecTenpo_Uri += CDec(mRow_Main("URI"))
                mdecTenpo_D_Uri += CDec(mRow_Main("D_URI"))
                mdecTenpo_Loss += CDec(mRow_Main("LOSS"))
                mdecTenpo_Ara_Kin += CDec(mRow_Main("ARA_KIN"))
                mdecTenpo_Z_Uri += CDec(mRow_Main("Z_URI"))
                ' Records the new category so the following rows of it fall into the first branch.
                intKeep_Bumon = mRow_Main("BUNRI")
            ElseIf intKeep_Tenpo <> CInt(mRow_Main("TENPO")) Then
                ' A store change closes both groups, whether or not BUNRI also changed. The
                ' subtotal and total go at intRow and intRow + 1, with mRow_Main on the previous
                ' row so their name and gdtbTenpoTotal lookup use the old store. The new data line
                ' goes at intRow + 2, and both sets of sums restart from it.
                mRow_Main = gdtbMain.Rows(intI - 1)
                Call subﾃﾞｰﾀ設定＿Bunri(intRow)
                Call subﾃﾞｰﾀ設定＿Tenpo(intRow + 1)
                intRow = intRow + 2
                mRow_Main = gdtbMain.Rows(intI)
                Call subﾃﾞｰﾀ設定＿Normal(intRow)

                mdecTenpo_Sir_Yos = CDec(mRow_Main("SIR_YOS"))
                mdecTenpo_Sir_Ukei = CDec(mRow_Main("SIR_UKEI"))
                mdecTenpo_Zai_Ukei = CDec(mRow_Main("ZAI_UKEI"))
                mdecTenpo_Uri_Yos = CDec(mRow_Main("URI_YOS"))
                mdecTenpo_Uri = CDec(mRow_Main("URI"))
                mdecTenpo_D_Uri = CDec(mRow_Main("D_URI"))
                mdecTenpo_Loss = CDec(mRow_Main("LOSS"))
                mdecTenpo_Ara_Kin = CDec(mRow_Main("ARA_KIN"))
                mdecTenpo_Z_Uri = CDec(mRow_Main("Z_URI"))
                mdecBunri_Sir_Yos = CDec(mRow_Main("SIR_YOS"))
                mdecBunri_Sir_Ukei = CDec(mRow_Main("SIR_UKEI"))
                mdecBunri_Zai_Ukei = CDec(mRow_Main("ZAI_UKEI"))
                mdecBunri_Uri_Yos = CDec(mRow_Main("URI_YOS"))
                mdecBunri_Uri = CDec(mRow_Main("URI"))
                mdecBunri_D_Uri = CDec(mRow_Main("D_URI"))
                mdecBunri_Loss = CDec(mRow_Main("LOSS"))
                mdecBunri_Ara_Kin = CDec(mRow_Main("ARA_KIN"))
                mdecBunri_Z_Uri = CDec(mRow_Main("Z_URI"))
                intKeep_Bumon = mRow_Main("BUNRI")
                intKeep_Tenpo = mRow_Main("TENPO")
            End If
            ' Moves past the data line written in whichever branch ran.
            intRow = intRow + 1
        Next

        ' The last category's subtotal and the last store's total follow the last row, if any.
        If gdtbMain.Rows.Count > 0 Then
            ' mRow_Main still holds the last source row here, so the final subtotal's category
            ' name and both gdtbTenpoTotal lookups use the last category and store. With no rows,
            ' MaxMRows is 0 and nothing is written.
            Call subﾃﾞｰﾀ設定＿Bunri(intRow)
            intRow = intRow + 1
            Call subﾃﾞｰﾀ設定＿Tenpo(intRow)
        End If

        ' The grid was hidden while the lines were written and is shown again only after the last
        ' total.
        Me.mrs売上予算推移表.Visible = True

    End Sub

    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        Dim objrpt As mFrmRptPrint
        Dim intRET As Integer

        ' Close is requested for F1, but the handler does not return here; the code below still
        ' runs for every key.
        Select Case e
            Case C_F終了
                Me.Close()
        End Select

        objrpt = New mFrmRptPrint

        With gobjCommDB
            ' Message 37 is put on the function panel for every key before the chosen action
            ' starts.
            If .FncGET_MSG(37, 37) Then
                CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        CntFP.cntsubFP_Disp(C_F印刷)

        Select Case e
            Case C_F印刷
                ' The window image is captured while this form is still active, before the modal
                ' print form opens. gintPrintType then records the output for the print form: 1
                ' for 印刷, 2 for 即印刷 and 3 for ＰＤＦ.
                Call subScreenImage_Get()
                gintPrintType = 1
                objrpt.ShowDialog()
                objrpt.Dispose()
                objrpt = Nothing
                Exit Select

            Case C_F即印刷
                Call subScreenImage_Get()
                gintPrintType = 2
                objrpt.ShowDialog()
                objrpt.Dispose()
                objrpt = Nothing
                Exit Select

            Case C_FＰＤＦ
                Call subScreenImage_Get()
                With gobjCommDB
                    If .FncGET_MSG(28, 28) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(C_F印刷)
                ' The report form opens only when the PDF file dialog returns status 0; any other
                ' status has already shown its message and ends here.
                intRET = subPDFFile_Out()
                If intRET = 0 Then
                    gintPrintType = 3
                    objrpt.ShowDialog()
                    objrpt.Dispose()
                    objrpt = Nothing
                End If
                Exit Select

            Case C_FＣＳＶ
                ' The CSV path writes the table figures directly and takes no screen image.
                Call subＣＳＶ書出処理()
                Exit Select
        End Select

        e = 0

    End Sub

    ''' <summary>
    ''' Sends Alt+PrintScreen, waits for it, then reads the clipboard. It saves a bitmap to
    ''' ScreenImage.bmp in the current directory when gintSYS_TYPE is 0, and under
    ''' LOCALUSER\&lt;user id&gt;\ otherwise. If the clipboard holds no bitmap, nothing is written
    ''' and any earlier file stays as it was.
    ''' </summary>
    Private Sub subScreenImage_Get()
        System.Windows.Forms.SendKeys.SendWait("%{PRTSC}")
        ' クリップボードにコピーされた画像を取り出し
        Dim d As IDataObject
        d = Clipboard.GetDataObject()
        'Bitmap形式かどうか調べる
        If d IsNot Nothing AndAlso d.GetDataPresent(DataFormats.Bitmap) Then   'Mono: Nothing on an empty clipboard
            Dim bmp As Bitmap = CType(d.GetData(DataFormats.Bitmap), Bitmap)
            If gobjCommDB.gintSYS_TYPE = 0 Then
                bmp.Save("ScreenImage.bmp", System.Drawing.Imaging.ImageFormat.Bmp)
            Else
                bmp.Save("LOCALUSER" & "\" & gobjCommDB.gstrUSER_ID & "\" & "ScreenImage.bmp", System.Drawing.Imaging.ImageFormat.Bmp)
            End If
            ' Releases the bitmap once the file is written; the clipboard keeps its own copy.
            bmp.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Sets the title, start folder, default name and filter on gobjCommDB, then lets
    ''' pfcCSV_Write_Main run the save dialog and report a status. Status 0 writes the file; 1, 2
    ''' and anything else show messages 21, 22 and 20. The name drops both full-width and half-width
    ''' spaces from the title, so the title "売上 予算" with program id "X1" gives "売上予算_X1.csv".
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim strFileName As String
        Dim intStatus As Integer

        With gobjCommDB
            If .FncGET_MSG(26, 26) Then
                CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        CntFP.cntsubFP_Disp(C_F印刷)

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"

        ' When gintIniCSV_WRITE_Last is 1, the dialog starts in the folder of the last successful
        ' export instead of the configured one.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
        gobjCommDB.pfcCSV_Write_Main()
        strFileName = gobjCommDB.mstrCSV_Write_File_Name
        intStatus = gobjCommDB.mintCSV_Write_Status

        Select Case intStatus
            Case 0
                ' Header lines first, then data lines; a failure in either has already shown
                ' message 20, so only full success reaches message 27.
                If fncCSV_Write_Head() = True Then
                    If fncCSV_Write_Item() = True Then
                        With gobjCommDB
                            If .FncGET_MSG(27, 27) Then
                                CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        CntFP.cntsubFP_Disp(C_F印刷)
                        ' Stored only after every line was written, so a failed export does not
                        ' change the folder that later exports start from.
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    End If
                End If

            Case 1
                With gobjCommDB
                    If .FncGET_MSG(21, 21) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(C_F印刷)

            Case 2
                With gobjCommDB
                    If .FncGET_MSG(22, 22) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(C_F印刷)

            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(C_F印刷)

        End Select

    End Sub

    ''' <summary>
    ''' Writes three header lines in order: the title line, the store line, then the column titles.
    ''' The first write passes False and each later write passes True. Any failed write shows
    ''' message 20 in a message box and returns False, which stops the export before data lines.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim strTitleWrite_DATA_H As String = ""

        ' The title line already ends in vbNewLine; for the title "売上予算" and id "X1" it reads
        ' "売上予算(X1)" followed by a line break.
        strTitleWrite_DATA_H = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbNewLine
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strTitleWrite_DATA_H) = True Then
            If fncCSV_Write_Title_Tenpo() = True Then
                If fncCSV_Write_Title() = True Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lists every selected store name, each followed by a space, whatever the range flag is. This
    ''' differs from 店舗表示処理, which uses the From/To names for flag 1. Stores "A店" and "B店" give
    ''' "店舗:A店 B店 ".
    ''' </summary>
    Private Function fncCSV_Write_Title_Tenpo() As Boolean
        Dim intI As Integer
        Dim strCd As String = ""
        Dim strCsvWrite As String
        Dim strNM As String = ""


        For intI = 0 To gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max - 1
            If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL = True Then
                strCd = strCd & Format(gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).intCd, "####0") & ","
                strNM = strNM & gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).strTNM.Trim & " "
            End If
        Next

        strCsvWrite = "店舗:" & strNM

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strCsvWrite) = True Then
            Return True
        Else
            'CSV書込みエラー内容をメッセージ出力
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

    End Function

    Private Function fncCSV_Write_Title() As Boolean
        ' Title fields follow the order fncCSV_Write_Item writes its fields in; there are 15
        ' without 下代.
        Dim strCsvWrite As String = "ｱｲﾃﾑ区分,仕入予算,仕入（上代）,仕予算比,仕構成比,在庫（上代）,在構成比,"

        ' A value of 0 omits 下代; any other value inserts it after 実売, giving 16 titles.
        If gintIni下代表示 = 0 Then
            strCsvWrite = strCsvWrite & "売上予算（上代）,実売,売予算比,売構成比,ロス,ロス率,粗利率,前年比"
        Else
            strCsvWrite = strCsvWrite & "売上予算（上代）,実売,下代,売予算比,売構成比,ロス,ロス率,粗利率,前年比"
        End If

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strCsvWrite) = True Then
            Return True
        Else
            'CSV書込みエラー内容をメッセージ出力
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

    End Function

    ''' <summary>
    ''' Writes one CSV line per gdtbMain row with the same ratios as the grid's data lines. The item
    ''' name comes from BUMON, and no subtotal or store total lines are written. The mdecTenpo sums
    ''' are added over every row of every store and feed the single TOTAL line. The first failed
    ''' write shows message 20, returns False and skips the TOTAL line.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean
        Dim intColCnt As Integer = gdtbMain.Columns.Count
        Dim intPgCnt As Integer = 0
        Dim strCsvWrite As String

        Dim drBase As DataRow
        Dim drUpper As DataRow

        Dim objBaseKey(0) As Object     'DT検索用のKey Base
        Dim objUpperKey(0) As Object    'DT検索用のKey

        ' Zeroing is needed because the grid fill leaves these fields holding the last store's
        ' sums.
        mdecTenpo_Sir_Yos = 0
        mdecTenpo_Sir_Ukei = 0
        mdecTenpo_Zai_Ukei = 0
        mdecTenpo_Uri_Yos = 0
        mdecTenpo_Uri = 0
        mdecTenpo_D_Uri = 0
        mdecTenpo_Loss = 0
        mdecTenpo_Ara_Kin = 0
        mdecTenpo_Z_Uri = 0


        With gFrmプリント範囲
            ' Progress runs on gFrmプリント範囲's function panel, with the row count as maximum and one
            ' step per row written.
            .CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count      '最大数
            .CntFP.mcntFPintPbar(1) = intPgCnt
        End With

        ' The result stays True until a write fails; it also decides whether the TOTAL line is
        ' written.
        fncCSV_Write_Item = True

        For Each drBase In gdtbMain.Rows
            intPgCnt = intPgCnt + 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intPgCnt
            gFrmプリント範囲.CntFP.cntsubFP_Disp(C_F即印刷)

            strCsvWrite = ""

            'ｱｲﾃﾑ区分
            strCsvWrite = strCsvWrite & gFnc部門名称取得(drBase("BUMON")) & ","
            '仕入予算
            strCsvWrite = strCsvWrite & drBase("SIR_YOS").ToString & ","
            '仕入（上代）
            strCsvWrite = strCsvWrite & drBase("SIR_UKEI").ToString & ","
            '仕予算比
            If CDec(drBase("SIR_UKEI")) = 0 Or CDec(drBase("SIR_YOS")) = 0 Then
                strCsvWrite = strCsvWrite & Format(0, "###0.00") & ","
            Else
                ' Every field, the last included, is followed by a comma. SIR_UKEI 1500 against
                ' SIR_YOS 1200 gives 125.00; either being zero writes 0.00 instead of dividing.
                strCsvWrite = strCsvWrite & Format(CDec(drBase("SIR_UKEI")) / CDec(drBase("SIR_YOS")) * 100, "###0.00") & ","
            End If
            '仕構成比
            objUpperKey(0) = drBase("TENPO")
            ' Rows.Find needs gdtbTenpoTotal to have a one-column primary key holding the store
            ' number. A store with no total row writes 0.00.
            drUpper = gdtbTenpoTotal.Rows.Find(objUpperKey)
            If drUpper Is Nothing Then
                strCsvWrite = strCsvWrite & Format(0, "###0.00") & ","
            ElseIf CDec(drBase("SIR_UKEI")) = 0 Or CDec(drUpper("SIR_UKEI")) = 0 Then
                strCsvWrite = strCsvWrite & Format(0, "###0.00") & ","
            Else
                ' SIR_UKEI 300 in a store whose total SIR_UKEI is 1200 gives 25.00.
                strCsvWrite = strCsvWrite & Format(CDec(drBase("SIR_UKEI")) / CDec(drUpper("SIR_UKEI")) * 100, "###0.00") & ","
            End If
            '在庫（上代）
            strCsvWrite = strCsvWrite & drBase("ZAI_UKEI").ToString & ","
            '在構成比
            objUpperKey(0) = drBase("TENPO")
            drUpper = gdtbTenpoTotal.Rows.Find(objUpperKey)
            If drUpper Is Nothing Then
                strCsvWrite = strCsvWrite & Format(0, "###0.00") & ","
            ElseIf CDec(drBase("ZAI_UKEI")) = 0 Or CDec(drUpper("ZAI_UKEI")) = 0 Then
                strCsvWrite = strCsvWrite & Format(0, "###0.00") & ","
            Else
                strCsvWrite = strCsvWrite & Format(CDec(drBase("ZAI_UKEI")) / CDec(drUpper("ZAI_UKEI")) * 100, "###0.00") & ","
            End If
            '売上予算（上代）
            strCsvWrite = strCsvWrite & drBase("URI_YOS").ToString & ","
            '実売
            strCsvWrite = strCsvWrite & drBase("URI").ToString & ","
            '下代
            If gintIni下代表示 = 1 Then
                ' 下代 is written only when gintIni下代表示 is 1; the grid fills its 下代 cell whatever
                ' this setting is.
                strCsvWrite = strCsvWrite & drBase("D_URI").ToString & ","
            End If
            '売予算比
            If CDec(drBase("URI")) = 0 Or CDec(drBase("URI_YOS")) = 0 Then
                strCsvWrite = strCsvWrite & Format(0, "###0.00") & ","
            Else
                strCsvWrite = strCsvWrite & Format(CDec(drBase("URI")) / CDec(drBase("URI_YOS")) * 100, "###0.00") & ","
            End If
            '売構成比
            objUpperKey(0) = drBase("TENPO")
            drUpper = gdtbTenpoTotal.Rows.Find(objUpperKey)
            If drUpper Is Nothing Then
                strCsvWrite = strCsvWrite & Format(0, "###0.00") & ","
            ElseIf CDec(drBase("URI")) = 0 Or CDec(drUpper("URI")) = 0 Then
                strCsvWrite = strCsvWrite & Format(0, "###0.00") & ","
            Else
                strCsvWrite = strCsvWrite & Format(CDec(drBase("URI")) / CDec(drUpper("URI")) * 100, "###0.00") & ","
            End If
            'ロス
            strCsvWrite = strCsvWrite & CDec(drBase("LOSS")) * -1 & ","
            'ロス率
            If CDec(drBase("LOSS")) = 0 Or CDec(drBase("URI")) + (CDec(drBase("LOSS")) * -1) = 0 Then
                strCsvWrite = strCsvWrite & Format(0, "###0.00") & ","
            Else
                ' LOSS is written with its sign flipped, and the rate divides it by sales plus
                ' that flipped loss. For URI 1000 and LOSS -50, the field before this one shows
                ' 50, and -50 / (1000 + 50) * -100 gives 4.76. A zero loss or a zero denominator
                ' writes 0.00.
                strCsvWrite = strCsvWrite & Format(CDec(drBase("LOSS")) / (CDec(drBase("URI")) + (CDec(drBase("LOSS")) * -1)) * -100, "###0.00") & ","
            End If
            '粗利率
            If CDec(drBase("ARA_KIN")) = 0 Or CDec(drBase("URI")) = 0 Then
                strCsvWrite = strCsvWrite & Format(0, "###0.00") & ","
            Else
                ' ARA_KIN 250 on URI 1000 gives 25.00.
                strCsvWrite = strCsvWrite & Format(CDec(drBase("ARA_KIN")) / CDec(drBase("URI")) * 100, "###0.00") & ","
            End If
            '前年比
            If CDec(drBase("URI")) = 0 Or CDec(drBase("Z_URI")) = 0 Then
                strCsvWrite = strCsvWrite & Format(0, "###0.00") & ","
            Else
                ' URI 1100 against Z_URI 1000 gives 110.00.
                strCsvWrite = strCsvWrite & Format(CDec(drBase("URI")) / CDec(drBase("Z_URI")) * 100, "###0.00") & ","
            End If

            ' Sums are added before the write, across all stores, because nothing resets them at a
            ' store change here.
            mdecTenpo_Sir_Yos += CDec(drBase("SIR_YOS"))
            mdecTenpo_Sir_Ukei += CDec(drBase("SIR_UKEI"))
            mdecTenpo_Zai_Ukei += CDec(drBase("ZAI_UKEI"))
            mdecTenpo_Uri_Yos += CDec(drBase("URI_YOS"))
            mdecTenpo_Uri += CDec(drBase("URI"))
            mdecTenpo_D_Uri += CDec(drBase("D_URI"))
            mdecTenpo_Loss += CDec(drBase("LOSS"))
            mdecTenpo_Ara_Kin += CDec(drBase("ARA_KIN"))
            mdecTenpo_Z_Uri += CDec(drBase("Z_URI"))

            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strCsvWrite) = True Then
            Else
                'CSV書込みエラー内容をメッセージ出力
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                fncCSV_Write_Item = False
                Exit For
            End If

        Next

        ' A write failure has already set False and ended the loop, so the TOTAL line follows only
        ' a complete set of data lines.
        If fncCSV_Write_Item = True Then
            fncCSV_Write_Item = FncCSV_Total_Line()
        End If

    End Function

    ''' <summary>
    ''' Writes the TOTAL line from the mdecTenpo sums. Amounts use "#0", so they carry no decimal
    ''' places, while ratios use the same formulas and zero guards as the data lines. The three 構成比
    ''' fields are left empty. A failed write shows message 20 and returns False.
    ''' </summary>
    Private Function FncCSV_Total_Line() As Boolean
        Dim strCsvWrite As String
        Dim blnReturn As Boolean = True

        strCsvWrite = ""

        'ｱｲﾃﾑ区分
        strCsvWrite = strCsvWrite & "TOTAL" & ","
        '仕入予算
        strCsvWrite = strCsvWrite & Format(mdecTenpo_Sir_Yos, "#0") & ","
        '仕入（上代）
        strCsvWrite = strCsvWrite & Format(mdecTenpo_Sir_Ukei, "#0") & ","
        '仕予算比 
        If mdecTenpo_Sir_Yos = 0 Or mdecTenpo_Sir_Ukei = 0 Then
            strCsvWrite = strCsvWrite & Format(0, "###0.00") & ","
        Else
            strCsvWrite = strCsvWrite & Format(mdecTenpo_Sir_Ukei / mdecTenpo_Sir_Yos * 100, "###0.00") & ","
        End If
        '仕構成比
        strCsvWrite = strCsvWrite & "" & ","
        '在庫（上代）
        strCsvWrite = strCsvWrite & Format(mdecTenpo_Zai_Ukei, "#0") & ","
        '在構成比
        strCsvWrite = strCsvWrite & "" & ","
        '売上予算（上代）
        strCsvWrite = strCsvWrite & Format(mdecTenpo_Uri_Yos, "#0") & ","
        '実売
        strCsvWrite = strCsvWrite & Format(mdecTenpo_Uri, "#0") & ","
        '下代
        If gintIni下代表示 = 1 Then
            strCsvWrite = strCsvWrite & Format(mdecTenpo_D_Uri, "#0") & ","
        End If
        '売予算比
        If mdecTenpo_Uri = 0 Or mdecTenpo_Uri_Yos = 0 Then
            strCsvWrite = strCsvWrite & Format(0, "###0.00") & ","
        Else
            strCsvWrite = strCsvWrite & Format(mdecTenpo_Uri / mdecTenpo_Uri_Yos * 100, "###0.00") & ","
        End If
        '売構成比
        strCsvWrite = strCsvWrite & "" & ","
        'ロス
        strCsvWrite = strCsvWrite & Format(mdecTenpo_Loss * -1, "#0") & ","
        'ロス率
        If mdecTenpo_Loss = 0 Or mdecTenpo_Uri + (mdecTenpo_Loss * -1) = 0 Then
            strCsvWrite = strCsvWrite & Format(0, "###0.00") & ","
        Else
            strCsvWrite = strCsvWrite & Format(mdecTenpo_Loss / (mdecTenpo_Uri + (mdecTenpo_Loss * -1)) * -100, "###0.00") & ","
        End If
        '粗利率
        If mdecTenpo_Ara_Kin = 0 Or mdecTenpo_Uri = 0 Then
            strCsvWrite = strCsvWrite & Format(0, "###0.00") & ","
        Else
            strCsvWrite = strCsvWrite & Format(mdecTenpo_Ara_Kin / mdecTenpo_Uri * 100, "###0.00") & ","
        End If
        '前年比
        If mdecTenpo_Uri = 0 Or mdecTenpo_Z_Uri = 0 Then
            strCsvWrite = strCsvWrite & Format(0, "###0.00") & ","
        Else
            strCsvWrite = strCsvWrite & Format(mdecTenpo_Uri / mdecTenpo_Z_Uri * 100, "###0.00") & ","
        End If

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strCsvWrite) = True Then
            Return blnReturn
        Else
            'CSV書込みエラー内容をメッセージ出力
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

    End Function

    ''' <summary>
    ''' Runs the same gobjCommDB file dialog as the CSV export, with PDF title, start folder
    ''' gstrIniPDF_PATH, name and filter, and returns its status. Status 0 shows message 29, and the
    ''' caller then opens the report form with print type 3. Status 1, 2 and anything else show
    ''' messages 21, 23 and 20. This method only chooses the file and reports the status; it writes
    ''' nothing itself.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer
        Dim strFileName As String
        Dim intStatus As Integer

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
        gobjCommDB.pfcCSV_Write_Main()
        strFileName = gobjCommDB.mstrCSV_Write_File_Name
        intStatus = gobjCommDB.mintCSV_Write_Status

        Select Case intStatus
            Case 0
                With gobjCommDB
                    If .FncGET_MSG(29, 29) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(C_F印刷)

            Case 1
                With gobjCommDB
                    If .FncGET_MSG(21, 21) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(C_F印刷)

            Case 2
                With gobjCommDB
                    If .FncGET_MSG(23, 23) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(C_F印刷)

            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(C_F印刷)

        End Select
        Return intStatus

    End Function

    ''' <summary>
    ''' Writes a category subtotal line from the mdecBunri sums, named from BUNRI of mRow_Main,
    ''' which the caller points at the last row of the closing category. Ratios use the same
    ''' formulas as data lines. 構成比 divides by the store's total row in gdtbTenpoTotal, not by the
    ''' running store sums.
    ''' </summary>
    Private Sub subﾃﾞｰﾀ設定＿Bunri(ByVal intI As Integer)

        Dim drUpper As DataRow
        Dim objUpperKey(0) As Object    'DT検索用のKey


        'ｱｲﾃﾑ区分
        With mrs売上予算推移表
            ' The subtotal name comes from the category code, while data lines name the department
            ' code.
            .Item(intI, "ｱｲﾃﾑ区分").Text = gFnc分類名称取得(mRow_Main("BUNRI"))
            '仕入予算
            .Item(intI, "仕入予算").Value = mdecBunri_Sir_Yos
            '仕入（上代）
            .Item(intI, "仕入（上代）").Value = mdecBunri_Sir_Ukei
            '仕予算比
            If mdecBunri_Sir_Yos = 0 Or mdecBunri_Sir_Ukei = 0 Then
                .Item(intI, "仕予算比").Value = 0
            Else
                .Item(intI, "仕予算比").Value = mdecBunri_Sir_Ukei / mdecBunri_Sir_Yos * 100
            End If
            '仕構成比
            objUpperKey(0) = mRow_Main("TENPO")
            drUpper = gdtbTenpoTotal.Rows.Find(objUpperKey)
            If drUpper Is Nothing Then
                .Item(intI, "仕構成比").Value = 0
            ElseIf mdecBunri_Sir_Ukei = 0 Or CDec(drUpper("SIR_UKEI")) = 0 Then
                .Item(intI, "仕構成比").Value = 0
            Else
                .Item(intI, "仕構成比").Value = mdecBunri_Sir_Ukei / CDec(drUpper("SIR_UKEI")) * 100
            End If
            '在庫（上代）
            .Item(intI, "在庫（上代）").Value = mdecBunri_Zai_Ukei
            '在構成比
            objUpperKey(0) = mRow_Main("TENPO")
            drUpper = gdtbTenpoTotal.Rows.Find(objUpperKey)
            If drUpper Is Nothing Then
                .Item(intI, "在構成比").Value = 0
            ElseIf mdecBunri_Zai_Ukei = 0 Or CDec(drUpper("ZAI_UKEI")) = 0 Then
                .Item(intI, "在構成比").Value = 0
            Else
                .Item(intI, "在構成比").Value = mdecBunri_Zai_Ukei / CDec(drUpper("ZAI_UKEI")) * 100
            End If
            '売上予算（上代）
            .Item(intI, "売上予算（上代）").Value = mdecBunri_Uri_Yos
            '実売
            .Item(intI, "実売").Value = mdecBunri_Uri
            '下代
            .Item(intI, "下代").Value = mdecBunri_D_Uri

            '売予算比
            If mdecBunri_Uri_Yos = 0 Or mdecBunri_Uri = 0 Then
                .Item(intI, "売予算比").Value = 0
            Else
                .Item(intI, "売予算比").Value = mdecBunri_Uri / mdecBunri_Uri_Yos * 100
            End If
            '売構成比
            objUpperKey(0) = mRow_Main("TENPO")
            drUpper = gdtbTenpoTotal.Rows.Find(objUpperKey)
            If drUpper Is Nothing Then
                .Item(intI, "売構成比").Value = 0
            ElseIf mdecBunri_Uri = 0 Or CDec(drUpper("URI")) = 0 Then
                .Item(intI, "売構成比").Value = 0
            Else
                .Item(intI, "売構成比").Value = mdecBunri_Uri / CDec(drUpper("URI")) * 100
            End If
            'ﾛｽ
            .Item(intI, "ﾛｽ").Value = mdecBunri_Loss * -1
            'ﾛｽ率
            If mdecBunri_Loss = 0 Or mdecBunri_Uri + (mdecBunri_Loss * -1) = 0 Then
                .Item(intI, "ﾛｽ率").Value = 0
            Else
                .Item(intI, "ﾛｽ率").Value = mdecBunri_Loss / (mdecBunri_Uri + (mdecBunri_Loss * -1)) * -100
            End If
            '粗利率
            If mdecBunri_Ara_Kin = 0 Or mdecBunri_Uri = 0 Then
                .Item(intI, "粗利率").Value = 0
            Else
                .Item(intI, "粗利率").Value = mdecBunri_Ara_Kin / mdecBunri_Uri * 100
            End If
            '前年比
            If mdecBunri_Uri = 0 Or mdecBunri_Z_Uri = 0 Then
                .Item(intI, "前年比").Value = 0
            Else
                .Item(intI, "前年比").Value = mdecBunri_Uri / mdecBunri_Z_Uri * 100
            End If
        End With

    End Sub

    ''' <summary>
    ''' Writes one data line from mRow_Main. Amounts are copied as stored, and each ratio is
    ''' computed with a zero guard that shows 0 instead of dividing.
    ''' </summary>
    Private Sub subﾃﾞｰﾀ設定＿Normal(ByVal intI As Integer)

        Dim drUpper As DataRow
        Dim objUpperKey(0) As Object    'DT検索用のKey

        'ｱｲﾃﾑ区分
        With mrs売上予算推移表
            ' Data lines show the department name from BUMON; grouping and subtotals use BUNRI.
            .Item(intI, "ｱｲﾃﾑ区分").Text = gFnc部門名称取得(mRow_Main("BUMON"))
            '仕入予算
            .Item(intI, "仕入予算").Value = mRow_Main("SIR_YOS")
            '仕入（上代）
            .Item(intI, "仕入（上代）").Value = mRow_Main("SIR_UKEI")
            '仕予算比
            If CDec(mRow_Main("SIR_YOS")) = 0 Or CDec(mRow_Main("SIR_UKEI")) = 0 Then
                .Item(intI, "仕予算比").Value = 0
            Else
                .Item(intI, "仕予算比").Value = CDec(mRow_Main("SIR_UKEI")) / CDec(mRow_Main("SIR_YOS")) * 100
            End If
            '仕構成比
            objUpperKey(0) = mRow_Main("TENPO")
            drUpper = gdtbTenpoTotal.Rows.Find(objUpperKey)
            If drUpper Is Nothing Then
                .Item(intI, "仕構成比").Value = 0
            ElseIf CDec(mRow_Main("SIR_UKEI")) = 0 Or CDec(drUpper("SIR_UKEI")) = 0 Then
                .Item(intI, "仕構成比").Value = 0
            Else
                .Item(intI, "仕構成比").Value = CDec(mRow_Main("SIR_UKEI")) / CDec(drUpper("SIR_UKEI")) * 100
            End If
            '在庫（上代）
            .Item(intI, "在庫（上代）").Value = mRow_Main("ZAI_UKEI")
            '在構成比
            objUpperKey(0) = mRow_Main("TENPO")
            drUpper = gdtbTenpoTotal.Rows.Find(objUpperKey)
            If drUpper Is Nothing Then
                .Item(intI, "在構成比").Value = 0
            ElseIf CDec(mRow_Main("ZAI_UKEI")) = 0 Or CDec(drUpper("ZAI_UKEI")) = 0 Then
                .Item(intI, "在構成比").Value = 0
            Else
                .Item(intI, "在構成比").Value = CDec(mRow_Main("ZAI_UKEI")) / CDec(drUpper("ZAI_UKEI")) * 100
            End If
            '売上予算（上代）
            .Item(intI, "売上予算（上代）").Value = mRow_Main("URI_YOS")
            '実売
            .Item(intI, "実売").Value = mRow_Main("URI")
            '下代
            .Item(intI, "下代").Value = mRow_Main("D_URI")

            '売予算比
            If CDec(mRow_Main("URI_YOS")) = 0 Or CDec(mRow_Main("URI")) = 0 Then
                .Item(intI, "売予算比").Value = 0
            Else
                .Item(intI, "売予算比").Value = CDec(mRow_Main("URI")) / CDec(mRow_Main("URI_YOS")) * 100
            End If
            '売構成比
            objUpperKey(0) = mRow_Main("TENPO")
            drUpper = gdtbTenpoTotal.Rows.Find(objUpperKey)
            If drUpper Is Nothing Then
                .Item(intI, "売構成比").Value = 0
            ElseIf CDec(mRow_Main("URI")) = 0 Or CDec(drUpper("URI")) = 0 Then
                .Item(intI, "売構成比").Value = 0
            Else
                .Item(intI, "売構成比").Value = CDec(mRow_Main("URI")) / CDec(drUpper("URI")) * 100
            End If
            'ﾛｽ
            .Item(intI, "ﾛｽ").Value = CDec(mRow_Main("LOSS")) * -1
            'ﾛｽ率
            If CDec(mRow_Main("LOSS")) = 0 Or CDec(mRow_Main("URI")) + (CDec(mRow_Main("LOSS")) * -1) = 0 Then
                .Item(intI, "ﾛｽ率").Value = 0
            Else
                ' Uses the same flipped-sign loss as the CSV: URI 1000 and LOSS -50 show ﾛｽ 50 and
                ' ﾛｽ率 4.76.
                .Item(intI, "ﾛｽ率").Value = CDec(mRow_Main("LOSS")) / (CDec(mRow_Main("URI")) + (CDec(mRow_Main("LOSS")) * -1)) * -100
            End If
            '粗利率
            If CDec(mRow_Main("ARA_KIN")) = 0 Or CDec(mRow_Main("URI")) = 0 Then
                .Item(intI, "粗利率").Value = 0
            Else
                .Item(intI, "粗利率").Value = CDec(mRow_Main("ARA_KIN")) / CDec(mRow_Main("URI")) * 100
            End If
            '前年比
            If CDec(mRow_Main("URI")) = 0 Or CDec(mRow_Main("Z_URI")) = 0 Then
                .Item(intI, "前年比").Value = 0
            Else
                .Item(intI, "前年比").Value = CDec(mRow_Main("URI")) / CDec(mRow_Main("Z_URI")) * 100
            End If
        End With

    End Sub

    Private Sub subﾃﾞｰﾀ設定＿Tenpo(ByVal intI As Integer)

        Dim drUpper As DataRow
        Dim objUpperKey(0) As Object    'DT検索用のKey

        'ｱｲﾃﾑ区分
        With mrs売上予算推移表
            ' The label is fixed text, so the store is not named on its total line.
            .Item(intI, "ｱｲﾃﾑ区分").Text = "合　計"
            '仕入予算
            .Item(intI, "仕入予算").Value = mdecTenpo_Sir_Yos
            '仕入（上代）
            .Item(intI, "仕入（上代）").Value = mdecTenpo_Sir_Ukei
            '仕予算比
            If mdecTenpo_Sir_Yos = 0 Or mdecTenpo_Sir_Ukei = 0 Then
                .Item(intI, "仕予算比").Value = 0
            Else
                .Item(intI, "仕予算比").Value = mdecTenpo_Sir_Ukei / mdecTenpo_Sir_Yos * 100
            End If
            '仕構成比
            objUpperKey(0) = mRow_Main("TENPO")
            drUpper = gdtbTenpoTotal.Rows.Find(objUpperKey)
            If drUpper Is Nothing Then
                .Item(intI, "仕構成比").Value = 0
            ElseIf mdecTenpo_Sir_Ukei = 0 Or CDec(drUpper("SIR_UKEI")) = 0 Then
                .Item(intI, "仕構成比").Value = 0
            Else
                .Item(intI, "仕構成比").Value = mdecTenpo_Sir_Ukei / CDec(drUpper("SIR_UKEI")) * 100
            End If
            '在庫（上代）
            .Item(intI, "在庫（上代）").Value = mdecTenpo_Zai_Ukei
            '在構成比
            objUpperKey(0) = mRow_Main("TENPO")
            drUpper = gdtbTenpoTotal.Rows.Find(objUpperKey)
            If drUpper Is Nothing Then
                .Item(intI, "在構成比").Value = 0
            ElseIf mdecTenpo_Zai_Ukei = 0 Or CDec(drUpper("ZAI_UKEI")) = 0 Then
                .Item(intI, "在構成比").Value = 0
            Else
                .Item(intI, "在構成比").Value = mdecTenpo_Zai_Ukei / CDec(drUpper("ZAI_UKEI")) * 100
            End If
            '売上予算（上代）
            .Item(intI, "売上予算（上代）").Value = mdecTenpo_Uri_Yos
            '実売
            .Item(intI, "実売").Value = mdecTenpo_Uri
            '下代
            .Item(intI, "下代").Value = mdecTenpo_D_Uri

            '売予算比
            If mdecTenpo_Uri_Yos = 0 Or mdecTenpo_Uri = 0 Then
                .Item(intI, "売予算比").Value = 0
            Else
                .Item(intI, "売予算比").Value = mdecTenpo_Uri / mdecTenpo_Uri_Yos * 100
            End If
            '売構成比
            objUpperKey(0) = mRow_Main("TENPO")
            drUpper = gdtbTenpoTotal.Rows.Find(objUpperKey)
            If drUpper Is Nothing Then
                .Item(intI, "売構成比").Value = 0
            ElseIf mdecTenpo_Uri = 0 Or CDec(drUpper("URI")) = 0 Then
                .Item(intI, "売構成比").Value = 0
            Else
                .Item(intI, "売構成比").Value = mdecTenpo_Uri / CDec(drUpper("URI")) * 100
            End If
            'ﾛｽ
            .Item(intI, "ﾛｽ").Value = mdecTenpo_Loss * -1
            'ﾛｽ率
            If mdecTenpo_Loss = 0 Or mdecTenpo_Uri + (mdecTenpo_Loss * -1) = 0 Then
                .Item(intI, "ﾛｽ率").Value = 0
            Else
                ' Same formula as the data lines, applied to the store's summed loss and sales
                ' rather than averaged from line rates.
                .Item(intI, "ﾛｽ率").Value = mdecTenpo_Loss / (mdecTenpo_Uri + (mdecTenpo_Loss * -1)) * -100
            End If
            '粗利率
            If mdecTenpo_Ara_Kin = 0 Or mdecTenpo_Uri = 0 Then
                .Item(intI, "粗利率").Value = 0
            Else
                .Item(intI, "粗利率").Value = mdecTenpo_Ara_Kin / mdecTenpo_Uri * 100
            End If
            '前年比
            If mdecTenpo_Uri = 0 Or mdecTenpo_Z_Uri = 0 Then
                .Item(intI, "前年比").Value = 0
            Else
                .Item(intI, "前年比").Value = mdecTenpo_Uri / mdecTenpo_Z_Uri * 100
            End If
        End With

    End Sub

End Class
