<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Start-up, the screen definition, the argument, the operator and the end.</summary>
Public Class StartTests
    ''' <summary>
    ''' Tests change shared globals and files, so parallel runs are switched off for the assembly
    ''' and every test starts from Env.Reset.
    ''' </summary>
    Public Sub New()
        Env.Reset()
    End Sub

    <Fact>
    Public Sub DefinitionFile_FirstRunWritesDefaults_AndReadsThemBack()
        Dim frm As New mFrmSK5004
        ' Must be set before the read, which finds no definition file yet and writes the defaults
        ' under this path.
        gstrAPL_PATH = Env.Bin
        PrivateCall(frm, "subXml_画面定義_Read")

        Assert.True(File.Exists(Env.DefFile))
        ' Copy taken before the array is replaced, so the second read can be compared against it.
        Dim first() As udt項目Data = CType(gudt項目Data.Clone, udt項目Data())
        Assert.Equal("売 上 予 算 推 移 表", gudt項目Data(0).mstrMemo1.TrimEnd)
        Assert.Equal(10, gudt項目Data(1).mintFlag)
        Assert.Equal(99999L, gudt項目Data(1).mlngInitTo)
        Assert.Equal(1, gudt項目Data(22).mintFlag)
        Assert.Equal("期間指定", gudtラジオボックス項目Data(2).mstrGbxNm.Trim)
        Assert.Equal(1, gudtラジオボックス項目Data(1).mintFlag)
        Assert.Equal("店舗合計", gudtチェックボックス項目Data(1).mstrchkNm3)

        ' Emptying the array and reading again loads from the file just written. Equality with the
        ' copy shows the defaults survive the round trip unchanged.
        ReDim gudt項目Data(23)
        PrivateCall(frm, "subXml_画面定義_Read")
        Assert.Equal(first, gudt項目Data)
    End Sub

    <Fact>
    Public Sub BrokenDefinitionFile_ShowsMessage90_AndTheProgramEnds()
        ' XML left unclosed.
        File.WriteAllText(Env.DefFile, "<XmlData><Xml名称>broken")
        Dim strMsg As String = Nothing
        Dim drv As New Driver(Function()
                                  strMsg = Driver.MsgBoxText()
                                  Return strMsg IsNot Nothing
                              End Function)
        RunProgram(drv)
        Assert.Equal("画面定義ファイルに誤りがあります。", strMsg)
        ' The common object is still Nothing, so start-up stopped before creating it.
        Assert.Null(gobjCommDB)
    End Sub

    <Fact>
    Public Sub Start_ShowsTheScreen_OperatorChange_AndF1WritesTheSettingsBack()
        Dim strHeader As String = Nothing
        ' A placeholder Driver exists so that drv.Post can be called while building the step list
        ' of the Driver that replaces it.
        Dim drv As New Driver
        drv = New Driver(
            Function() Driver.Open(Of Frmプリント範囲)() IsNot Nothing,
            Function()
                ' Both the start date and the default from-date come from the current day.
                Assert.Equal(Format(Now, "yyyyMMdd"), CStr(gintSTART_Date))
                Assert.Equal(Format(Now, "yyyy/MM/dd"), gFrmプリント範囲.txt年月日３From.Text)
                Assert.Equal(3, gint期首)
                Assert.Equal("食品", gFnc部門名称取得(201))
                Assert.Equal("本店,駅前店,郊外店,", gFrmプリント範囲.lbl店舗NmFrom.Text)
                Return True
            End Function,
            drv.Post(Sub() gFrmプリント範囲.CntFP.cntFkey_Down_Chk(13)),
            Function()
                ' F13 opens the operator change dialog. This step returns False while the dialog
                ' is not yet open, then enters 77 and accepts.
                Dim frm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = "担当者変更")
                If frm Is Nothing Then Return False
                frm.Controls.OfType(Of TextBox).First.Text = "77"
                CType(frm.AcceptButton, Button).PerformClick()
                Return True
            End Function,
            Function()
                ' Header field 8 shows the operator zero-padded to five digits.
                strHeader = gFrmプリント範囲.CntHP.mcntHP_NAME(8)
                ' Changed here so that the F1 exit has to write it to the settings file.
                gstrIniCSV_WRITE_PATHLast = "/var/tmp"
                Return True
            End Function,
            drv.Post(Sub() gFrmプリント範囲.CntFP.cntFkey_Down_Chk(1)))
        RunProgram(drv)

        Assert.Equal("00077", strHeader)
        ' F1 ended the program and wrote both the new operator and the changed path into the
        ' settings file.
        Dim strIni As String = File.ReadAllText(Env.IniFile)
        Assert.Contains("<Xml担当者>00077</Xml担当者>", strIni)
        Assert.Contains("<XmlCSV_WRITE_PATHLast>/var/tmp</XmlCSV_WRITE_PATHLast>", strIni)
    End Sub

    <Fact>
    Public Sub Argument3_ChecksMonthly_WhenThePeriodGroupIsShown()
        ' Switches the period group's definition flag from 0 to 1 so the group is shown.
        Env.EditDefinition("Dummy,0,期間指定", "Dummy,1,期間指定")
        Dim blnMonthly As Boolean
        Dim drv As New Driver
        drv = New Driver(
            Function() Driver.Open(Of Frmプリント範囲)() IsNot Nothing,
            Function()
                Dim rbn As RadioButton = gFrmプリント範囲.gbox_rbn_2.Controls.OfType(Of RadioButton).First(Function(r) r.Text = "月　次")
                blnMonthly = gFrmプリント範囲.gbox_rbn_2.Visible AndAlso rbn.Checked
                Return True
            End Function,
            drv.Post(Sub() gFrmプリント範囲.CntFP.cntFkey_Down_Chk(1)))
        ' Command argument 1 is set to 3 before start-up, after which the monthly button must be
        ' checked in the visible group.
        RunProgram(drv, Sub() gudtCommandData(1).mstrConnand = "3")
        Assert.True(blnMonthly)
    End Sub

    <Fact>
    Public Sub InvalidBox_F12ShowsMessage17_AndRunsNothing()
        Dim strMsg As String = Nothing
        Dim drv As New Driver
        drv = New Driver(
            Function() Driver.Open(Of Frmプリント範囲)() IsNot Nothing,
            Function()
                ' An entry that is not a valid date.
                Env.Type(gFrmプリント範囲.txt年月日From, "2026/13/45")
                Return True
            End Function,
            drv.Post(Sub() gFrmプリント範囲.CntFP.cntFkey_Down_Chk(12)),
            Function()
                strMsg = gFrmプリント範囲.CntFP.mcntFPstrMsg
                Return True
            End Function,
            drv.Post(Sub() gFrmプリント範囲.CntFP.cntFkey_Down_Chk(1)))
        RunProgram(drv)
        Assert.Equal("入力データに誤りがあります。", strMsg)
        ' The main table stays empty, so F12 ran nothing after the error.
        Assert.Equal(0, gdtbMain.Rows.Count)
    End Sub
End Class
