''' <summary>F12 fetches, sums and shows the report; F1 goes back; the store and season choice.</summary>
Public Class FetchTests
    Public Sub New()
        Env.Reset()
    End Sub

    ''' <summary>Sets the periods of December 2026, stock as of 2026/12/15, and runs F12 until the report is open.</summary>
    Private Function Steps(ByVal drv As Driver, ByVal onReport As Action(Of mFrmSK5004_売上予算推移表), ByVal ParamArray before() As Func(Of Boolean)) As Func(Of Boolean)()
        ' The program's screens run modally, so every step runs on a timer tick inside their
        ' loops; this first step returns False until the print range screen is open and visible.
        Dim lst As New List(Of Func(Of Boolean)) From {Function() Driver.Open(Of Frmプリント範囲)() IsNot Nothing}
        ' The caller's extra steps run once that screen is open, before any dates are typed.
        lst.AddRange(before)
        lst.Add(Function()
                    With gFrmプリント範囲
                        ' Env.Type focuses the box, sets its text and moves the focus on, so the
                        ' box's leave handling runs as it does for a user.
                        Env.Type(.txt年月日From, "2026/12/01") : Env.Type(.txt年月日To, "2026/12/31")
                        Env.Type(.txt年月日２From, "2026/12/15")
                        Env.Type(.txt年月日３From, "2026/12/01") : Env.Type(.txt年月日３To, "2026/12/31")
                    End With
                    Return True
                End Function)
        ' F12 is posted rather than called, so this step returns at once and the next steps run on
        ' ticks inside whatever F12 opens.
        lst.Add(drv.Post(Sub() gFrmプリント範囲.CntFP.cntFkey_Down_Chk(12)))
        lst.Add(Function()
                    Dim frm As mFrmSK5004_売上予算推移表 = Driver.Open(Of mFrmSK5004_売上予算推移表)()
                    If frm Is Nothing Then Return False
                    onReport(frm)
                    ' F1 on the report is queued on the report itself, so it runs after this tick
                    ' ends rather than inside the Driver's step.
                    frm.BeginInvoke(New Action(Sub() frm.CntFP.cntFkey_Down_Chk(1)))
                    Return True
                End Function)
        ' Waits until F1 has closed the report before F1 is sent to the range screen.
        lst.Add(Function() Driver.Open(Of mFrmSK5004_売上予算推移表)() Is Nothing)
        lst.Add(drv.Post(Sub() gFrmプリント範囲.CntFP.cntFkey_Down_Chk(1)))
        Return lst.ToArray
    End Function

    ''' <summary>A step that opens the selection form of item intI and checks only the codes given.</summary>
    Private Function Choose(ByVal drv As Driver, ByVal intI As Integer, ByVal ParamArray intCd() As Integer) As Func(Of Boolean)()
        ' The button whose Tag equals intI opens the selection form; the click is posted so that
        ' the next step runs inside that form's loop.
        Return {drv.Post(Sub() gFrmプリント範囲.Controls.OfType(Of Button).First(Function(b) Equals(b.Tag, intI)).PerformClick()),
            Function()
                Dim frm As Frm選択 = Driver.Open(Of Frm選択)()
                If frm Is Nothing Then Return False
                Dim clb As CheckedListBox = frm.Controls.OfType(Of CheckedListBox).First
                For i As Integer = 0 To clb.Items.Count - 1
                    ' Each item's text starts with its code, then a space: "1 本店" gives 1. Only
                    ' codes in intCd stay checked, so an empty intCd unchecks every item.
                    clb.SetItemChecked(i, intCd.Contains(CInt(Split(CStr(clb.Items(i)), " ")(0))))
                Next
                CType(frm.AcceptButton, Button).PerformClick()
                Return True
            End Function}
    End Function

    Private Shared Function Rows() As String()
        ' Each value goes through CDec and is formatted with no decimals, so every column of
        ' gdtbMain must hold a number.
        Return gdtbMain.Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r.ItemArray.Select(Function(v) CDec(v).ToString("0")))).ToArray
    End Function

    ''' <summary>Runs F12 after the steps given; gives gdtbMain's rows, the report's rows as "name:purchases:share of the store's sales" and its store line.</summary>
    Private Function RunF12(ByVal ParamArray before() As Func(Of Boolean)) As String()()
        Dim strOut()() As String = Nothing
        Dim drv As New Driver
        ' The first Driver exists only so that Steps has a control to post with; its own queue is
        ' empty, so its timer stops on its first tick. strOut is filled by the lambda while the
        ' report is open.
        drv = New Driver(Steps(drv, Sub(frm)
                                        With frm.mrs売上予算推移表
                                            strOut = {Rows(), Enumerable.Range(0, .MaxMRows).Select(Function(i) .Item(i, "ｱｲﾃﾑ区分").Text & ":" & .Item(i, "仕入（上代）").Text & ":" & .Item(i, "売構成比").Text).ToArray, New String() {frm.lbl店舗NmFrom.Text}}
                                        End With
                                    End Sub, before))
        ' RunProgram ends with drv.Check, which throws when a step failed or was never reached.
        RunProgram(drv)
        Return strOut
    End Function

    <Fact>
    Public Sub F12_SumsEachFetchPerDepartment_ShowsTheReport_AndF1GoesBack()
        Dim strOut()() As String = RunF12()
        ' TENPO, BUNRI, BUMON, SIR_YOS, SIR_UKEI, ZAI_UKEI, URI_YOS, URI, D_URI, LOSS, ARA_KIN, Z_URI; 999 left out
        Assert.Equal({"99999,10,101,1200,1000,5200,1000,800,480,-50,320,700",
                      "99999,10,102,1800,2000,3000,1500,1200,700,-30,500,0",
                      "99999,20,201,2500,3000,2500,2000,1500,900,0,600,1000",
                      "99999,20,202,600,4000,900,700,600,350,-20,250,500"}, strOut(0))
        ' Purchases are the SIR_UKEI values summed per group: 1,000 + 2,000 = 3,000 and 10,000 in
        ' all. The shares match each URI over 4,200: 800/4,200 = 19.05 and 4,100/4,200 = 97.62.
        Assert.Equal({"婦人衣料:1,000:19.05", "紳士衣料:2,000:28.57", "衣料:3,000:47.62", "食品:3,000:35.71", "日用品:4,000:14.29", "生活:7,000:50.00", "合　計:10,000:97.62"}, strOut(1))
    End Sub

    <Fact>
    Public Sub StoreTotalUnchecked_KeepsEachStoreApart_WithItsSubtotalsAndTotal()
        ' With the definition flag for プリント店舗 set to 1 and chk1_3 unchecked, rows keep their store
        ' codes 1 to 3 instead of 99999.
        Env.EditDefinition("Dummy,0,プリント店舗,", "Dummy,1,プリント店舗,")
        Dim strOut()() As String = RunF12(Function()
                                               gFrmプリント範囲.chk1_3.Checked = False
                                               Return True
                                           End Function)
        Assert.Equal({"1,10,101,1200,1000,5200,1000,800,480,-50,320,700", "1,10,102,0,2000,0,0,0,0,0,0,0",
                      "1,20,202,600,0,0,700,600,350,-20,250,0", "2,10,102,1800,0,3000,1500,1200,700,-30,500,0",
                      "2,20,201,0,3000,0,0,0,0,0,0,1000", "2,20,202,0,0,900,0,0,0,0,0,0",
                      "3,20,201,2500,0,2500,2000,1500,900,0,600,0", "3,20,202,0,4000,0,0,0,0,0,0,500"}, strOut(0))
        ' Each store gets its own group of subtotals and its own total line. For store 1 the
        ' shares match sales over 1,500: 800/1,500 = 53.33 and 1,400/1,500 = 93.33.
        Assert.Equal({"婦人衣料:1,000:53.33", "紳士衣料:2,000:0.00", "衣料:3,000:53.33", "日用品:0:40.00", "生活:0:40.00", "合　計:3,000:93.33",
                      "紳士衣料:0:100.00", "衣料:0:100.00", "食品:3,000:0.00", "日用品:0:0.00", "生活:3,000:0.00", "合　計:3,000:100.00",
                      "食品:0:100.00", "日用品:4,000:0.00", "生活:4,000:100.00", "合　計:4,000:100.00"}, strOut(1))
    End Sub

    <Fact>
    Public Sub ChosenStoreAndSeason_LimitEveryFetch_AndNameTheStores()
        Dim drv As New Driver
        ' Items 1 and 19 are both limited to code 1. Row 202 keeps its budgets, 600 and 700, but
        ' loses the sales that store 1 has unfiltered.
        Dim strOut()() As String = RunF12(Choose(drv, 1, 1).Concat(Choose(drv, 19, 1)).ToArray)
        Assert.Equal({"99999,10,101,1200,1000,5200,1000,800,480,-50,320,700",
                      "99999,20,202,600,0,0,700,0,0,0,0,0"}, strOut(0))
        ' The chosen names are each followed by a comma.
        Assert.Equal("本店,", strOut(2)(0))
    End Sub

    <Fact>
    Public Sub TypedStoreRange_NamesBothStoresOnTheReport()
        ' Definition flag 0001 lets a store range be typed; the label joins the From and To names
        ' with "～".
        Env.EditDefinition("店舗コード*:      ,0010,", "店舗コード*:      ,0001,")
        Dim strOut()() As String = RunF12(Function()
                                               Env.Type(gFrmプリント範囲.txt店舗From, "1") : Env.Type(gFrmプリント範囲.txt店舗To, "2")
                                               Return True
                                           End Function)
        Assert.Equal("本店～駅前店", strOut(2)(0))
    End Sub

    <Fact>
    Public Sub StoreListWithFlag11_NamesTheChosenStores()
        Env.EditDefinition("店舗コード*:      ,0010,", "店舗コード*:      ,0011,")
        ' Flag 0011 lists every chosen store's name, each followed by a comma.
        Assert.Equal("本店,駅前店,郊外店,", RunF12()(2)(0))
    End Sub

    <Fact>
    Public Sub NoStoreChosen_ShowsMessage15_AndNoReport()
        Dim strMsg As String = Nothing
        Dim drv As New Driver
        Dim lst As New List(Of Func(Of Boolean)) From {Function() Driver.Open(Of Frmプリント範囲)() IsNot Nothing}
        ' No codes are given, so every store is unchecked.
        lst.AddRange(Choose(drv, 1))
        lst.Add(drv.Post(Sub() gFrmプリント範囲.CntFP.cntFkey_Down_Chk(12)))
        lst.Add(Function()
                    ' Returns Nothing until the message box opens, then takes its text and closes
                    ' it.
                    strMsg = Driver.MsgBoxText()
                    Return strMsg IsNot Nothing
                End Function)
        lst.Add(Function() Driver.Open(Of mFrmSK5004_売上予算推移表)() Is Nothing)
        lst.Add(drv.Post(Sub() gFrmプリント範囲.CntFP.cntFkey_Down_Chk(1)))
        ' The steps above posted through the first Driver, which still serves once drv is
        ' replaced.
        drv = New Driver(lst.ToArray)
        RunProgram(drv)
        Assert.Equal("対象データは存在しません。", strMsg)
        Assert.Equal(0, gdtbMain.Rows.Count)
    End Sub
End Class
