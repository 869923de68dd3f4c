''' <summary>The report screen for a gdtbMain of two categories: its rows, F8 CSV and F7 PDF; and the settings form.</summary>
Public Class ReportTests
    Implements IDisposable
    ''' <summary>
    ''' Temporary CSV path shared by the F8 tests. The F7 test uses it with the extension changed to
    ''' PDF. Dispose deletes it after each test.
    ''' </summary>
    Private ReadOnly mstrFile As String = Path.Combine(Path.GetTempPath, "sk5004_test.CSV")
    Private mfrm As mFrmSK5004_売上予算推移表

    ''' <summary>The save dialog answered with a status and file name, as a user's choice would set them.</summary>
    Private Class CommDB
        Inherits clsCommDB.mclsCommDB
        ''' <summary>
        ''' Status handed back as the dialog result. 0 lets the write go ahead and 1 makes F8 report
        ''' that output was cancelled, as the tests below show.
        ''' </summary>
        Public intStatus As Integer
        Public strFile As String
        ''' <summary>
        ''' Replaces the save dialog, so no window opens and the screen reads back exactly the
        ''' status and file name set on this instance.
        ''' </summary>
        Public Overrides Sub pfcCSV_Write_Main()
            mintCSV_Write_Status = intStatus
            mstrCSV_Write_File_Name = strFile
        End Sub
    End Class

    ''' <summary>
    ''' Each test gets a fresh environment, an open database and the two data tables built by the
    ''' screen's own private routines. The tables must exist before rows are added, and the report
    ''' form is created last, once the data is complete.
    ''' </summary>
    Public Sub New()
        Env.Reset()
        gobjCommDB = New CommDB With {.mstrPATH = Env.Bin}
        gobjCommDB.pfc共通開始(Nothing)
        gobjCommDB.pfcDBOpen()
        gintIni会社 = 1
        ' The name lookup uses the same connection as the common object.
        gobjSname.mcnnMate = gobjCommDB.mcnnMate
        Dim frmMain As New mFrmSK5004
        PrivateCall(frmMain, "subMainDataTable_Set")
        PrivateCall(frmMain, "subTenpoTotalDataTable_Set")
        PrivateCall(frmMain, "subGetSnameNM")
        ' Four departments in categories 10 and 20. After category and department, the columns
        ' map, by the CSV below, to purchase budget, purchase at retail, stock, sales budget,
        ' actual sales, cost, loss (negative), gross profit and last year's sales. For department
        ' 101: 1000/1200 = 83.33, 320/800 = 40.00 and 800/700 = 114.29.
        For Each row As Object() In {New Object() {10, 101, 1200, 1000, 5200, 1000, 800, 480, -50, 320, 700},
                                     New Object() {10, 102, 1800, 2000, 3000, 1500, 1200, 700, -30, 500, 0},
                                     New Object() {20, 201, 2500, 3000, 2500, 2000, 1500, 900, 0, 600, 1000},
                                     New Object() {20, 202, 600, 4000, 900, 700, 600, 350, -20, 250, 500}}
            ' Each row is led by 99999, the same value that starts the total row.
            gdtbMain.Rows.Add(New Object() {99999}.Concat(row).ToArray)
        Next
        ' Share denominators: 10000, 11600 and 4100 are the sums of the purchase, stock and
        ' actual-sales columns above, so 1000/10000 gives 婦人衣料's 10.00.
        gdtbTenpoTotal.Rows.Add(99999, 10000, 11600, 4100)
        ' Values the definition file would otherwise supply, shared with the print-range form.
        gudt項目Data(1).mintFlag = 10
        gudt項目Data(0).mstrMemo1 = "売 上 予 算 推 移 表"
        gFrmプリント範囲.gudt項目Data = gudt項目Data
        mfrm = New mFrmSK5004_売上予算推移表
        mfrm.Show()
    End Sub

    ''' <summary>
    ''' File.Delete does not fail when a test wrote no CSV.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        mfrm.Close()
        File.Delete(mstrFile)
    End Sub

    <Fact>
    Public Sub Shown_LaysOutDepartments_EachCategorysSubtotal_AndTheTotal_OrNothingForNoRows()
        Dim grid As GrapeCity.Win.ElTabelle.MultiRowSheet = mfrm.mrs売上予算推移表
        Dim strRows As New List(Of String)
        ' One string per grid row, with the chosen columns joined by spaces.
        For i As Integer = 0 To grid.MaxMRows - 1
            strRows.Add(String.Join(" ", {"ｱｲﾃﾑ区分", "仕入（上代）", "売上予算（上代）", "実売", "売予算比", "ﾛｽ", "粗利率"}.Select(Function(c) grid.Item(i, c).Text)))
        Next
        Assert.Equal({"婦人衣料 1,000 1,000 800 80.00 50 40.00",
                      "紳士衣料 2,000 1,500 1,200 80.00 30 41.67",
                      "衣料 3,000 2,500 2,000 80.00 80 41.00",
                      "食品 3,000 2,000 1,500 75.00 0 40.00",
                      "日用品 4,000 700 600 85.71 20 41.67",
                      "生活 7,000 2,700 2,100 77.78 20 40.48",
                      "合　計 10,000 5,200 4,100 78.85 100 40.73"}, strRows)

        ' A form created after the rows are removed must lay out no rows at all.
        gdtbMain.Clear()
        Dim frm As New mFrmSK5004_売上予算推移表
        frm.Show()
        Assert.Equal(0, frm.mrs売上予算推移表.MaxMRows)
        frm.Close()
    End Sub

    <Fact>
    Public Sub F8_WritesTheCsv_WithOrWithout下代()
        ' Status stays 0, so the write goes ahead to the temp file.
        CType(gobjCommDB, CommDB).strFile = mstrFile
        gintIni下代表示 = 1
        mfrm.CntFP.cntFkey_Down_Chk(8)
        Dim strLines() As String = File.ReadAllLines(mstrFile, Text.Encoding.GetEncoding("Shift_JIS"))
        ' Loss rate divides loss by sales plus loss (50/850 = 5.88), and a zero last-year value
        ' gives 0.00 instead of failing. The TOTAL row leaves the share columns empty and uses
        ' 4100/2200 = 186.36 for the year-on-year ratio.
        Assert.Equal({"売上予算推移表(SK5004)", "", "店舗:",
                      "ｱｲﾃﾑ区分,仕入予算,仕入（上代）,仕予算比,仕構成比,在庫（上代）,在構成比,売上予算（上代）,実売,下代,売予算比,売構成比,ロス,ロス率,粗利率,前年比",
                      "婦人衣料,1200,1000,83.33,10.00,5200,44.83,1000,800,480,80.00,19.51,50,5.88,40.00,114.29,",
                      "紳士衣料,1800,2000,111.11,20.00,3000,25.86,1500,1200,700,80.00,29.27,30,2.44,41.67,0.00,",
                      "食品,2500,3000,120.00,30.00,2500,21.55,2000,1500,900,75.00,36.59,0,0.00,40.00,150.00,",
                      "日用品,600,4000,666.67,40.00,900,7.76,700,600,350,85.71,14.63,20,3.23,41.67,120.00,",
                      "TOTAL,6100,10000,163.93,,11600,,5200,4100,2430,78.85,,100,2.38,40.73,186.36,"}, strLines)
        Assert.Equal("ＣＳＶファイルを作成しました。", mfrm.CntFP.mcntFPstrMsg)

        ' With cost display off, the 下代 column drops out of the header and of every row. This is
        ' checked on TOTAL, the ninth line after the title, blank, store and header lines.
        gintIni下代表示 = 0
        mfrm.CntFP.cntFkey_Down_Chk(8)
        strLines = File.ReadAllLines(mstrFile, Text.Encoding.GetEncoding("Shift_JIS"))
        Assert.DoesNotContain("下代", strLines(3))
        Assert.Equal("TOTAL,6100,10000,163.93,,11600,,5200,4100,78.85,,100,2.38,40.73,186.36,", strLines(8))
    End Sub

    <Fact>
    Public Sub F8_Cancelled_ShowsMessage21_AndAFileThatCantBeWritten_Message20()
        ' Status 1 stands for a cancelled dialog, so nothing is written and only the message is
        ' set.
        CType(gobjCommDB, CommDB).intStatus = 1
        mfrm.CntFP.cntFkey_Down_Chk(8)
        Assert.Equal("出力を中止しました。", mfrm.CntFP.mcntFPstrMsg)

        CType(gobjCommDB, CommDB).intStatus = 0
        ' A directory that does not exist makes the write fail. The Driver records the message box
        ' text it finds while F8 runs, and Check is called before that text is compared.
        CType(gobjCommDB, CommDB).strFile = "/nonexistent/sk5004.CSV"
        Dim strMsg As String = Nothing
        Dim drv As New Driver(Function()
                                  strMsg = Driver.MsgBoxText()
                                  Return strMsg IsNot Nothing
                              End Function)
        mfrm.CntFP.cntFkey_Down_Chk(8)
        drv.Check()
        Assert.Equal("ファイルに書き込めませんでした。", strMsg)
    End Sub

    <Fact>
    Public Sub F7_WritesTheReportWindowsImageIntoThePdf()
        ' Same temp name with a PDF extension. The old screen image is removed first, so the image
        ' in the PDF must come from this run.
        Dim strPdf As String = Path.ChangeExtension(mstrFile, ".PDF")
        File.Delete("ScreenImage.bmp")
        CType(gobjCommDB, CommDB).strFile = strPdf
        mfrm.CntFP.cntFkey_Down_Chk(7)
        Dim strText As String = File.ReadAllText(strPdf, Text.Encoding.ASCII)
        File.Delete(strPdf)
        Assert.StartsWith("%PDF", strText)
        Assert.Matches("/Subtype\s*/Image", strText)
        ' The embedded image is as wide as the form, which ties it to the report window.
        Assert.Matches("/Width " & mfrm.Width & "\b", strText)
        Assert.Equal("ＰＤＦファイルを作成しました。", mfrm.CntFP.mcntFPstrMsg)
    End Sub

    <Fact>
    Public Sub Settings_F12KeepsTheChange_F1LeavesItAsItWas()
        ' Starts with cost display on. The F12 pass picks entry 0 and saves, turning both copies
        ' to 0. The F1 pass then picks entry 1 but must leave both at 0, so the loop order
        ' matters.
        gintIni下代表示 = 1
        gobjCommDB.Xml初期設定.Xml下代表示 = "1"
        gstrIniプリンター = ""
        For Each intKey As Integer In {12, 1}
            Dim frm As New FrmSK5004_設定
            frm.Show()
            frm.Controls.OfType(Of ComboBox).First.SelectedIndex = If(intKey = 12, 0, 1)
            frm.Controls.OfType(Of cntFkeyPanel.cntFkeyPanel).First.cntFkey_Down_Chk(intKey)
            ' Either key closes the form.
            Assert.False(frm.Visible)
            Assert.Equal("0", gobjCommDB.Xml初期設定.Xml下代表示)
            Assert.Equal(0, gintIni下代表示)
        Next
    End Sub
End Class
