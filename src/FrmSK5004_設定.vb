''' <summary>
''' The program's settings: 下代表示 (the CSV's 下代 column) and the printer. F12 keeps a change in the
''' globals and in gobjCommDB.Xml初期設定 (written back at the end); F1 closes it unchanged.
''' </summary>
Public Class FrmSK5004_設定
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Function key numbers as the panel counts them. The form's KeyDown maps F1 to 1 and F12 to
    ''' 12, so these constants must match those numbers.
    ''' </summary>
    Private Const C_F終了 As Integer = 1
    Private Const C_F実行 As Integer = 12

    Friend WithEvents CntHP As New cntHaedPanel.cntHeadPanel With {.Location = New Point(0, 0), .Size = New Size(1014, 101)}
    Friend WithEvents CntFP As New cntFkeyPanel.cntFkeyPanel With {.Location = New Point(0, 301), .Size = New Size(1014, 99)}
    Friend WithEvents cmb下代表示 As New ComboBox With {.Location = New Point(220, 130), .Size = New Size(200, 26), .DropDownStyle = ComboBoxStyle.DropDownList}
    Friend WithEvents cmbプリンター As New ComboBox With {.Location = New Point(220, 180), .Size = New Size(400, 26), .DropDownStyle = ComboBoxStyle.DropDownList}

    ''' <summary>
    ''' Everything is built in code. KeyPreview lets the form's KeyDown see F keys even while a
    ''' combo box has focus.
    ''' </summary>
    Public Sub New()
        Me.Text = gstrPGMID & " 設定"
        Me.ClientSize = New Size(1013, 400)
        Me.KeyPreview = True
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Font = New Font(FontFamily.GenericSansSerif, 11)
        Me.Controls.AddRange({CntHP, CntFP, cmb下代表示, cmbプリンター,
            New Label With {.Text = "下代表示:", .Location = New Point(20, 133), .Size = New Size(195, 24), .TextAlign = ContentAlignment.MiddleRight},
            New Label With {.Text = "プリンター:", .Location = New Point(20, 183), .Size = New Size(195, 24), .TextAlign = ContentAlignment.MiddleRight}})
    End Sub

    Private Sub FrmSK5004_設定_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        CntHP.mcntHP_Init()
        CntHP.mcntHP_NAME(0) = "設　定"
        CntHP.mcntHP_NAME(1) = gstrName
        CntHP.mcntHP_NAME(2) = gstrVER
        CntHP.mcntHP_Disp()

        CntFP.mcntFP_Init()
        CntFP.mcntFPintF_FUNC(C_F終了) = True
        CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
        CntFP.mcntFPstrB_NAME(C_F終了) = "終了"
        CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
        CntFP.mcntFPintF_FUNC(C_F実行) = True
        CntFP.mcntFPstrL_NAME(C_F実行) = "F12"
        CntFP.mcntFPstrB_NAME(C_F実行) = "更新"
        CntFP.mcntFPcolBColor(C_F実行) = Color.WhiteSmoke
        CntFP.cntsubFP_Disp(1)

        cmb下代表示.Items.AddRange({"0:表示しない", "1:表示する"})
        ' The saved value is used directly as the index, so 0 or 1 picks the matching item. Any
        ' other value except -1 makes SelectedIndex throw ArgumentOutOfRangeException.
        cmb下代表示.SelectedIndex = gintIni下代表示
        ' The empty first entry lets the user choose no printer. mFrmRptPrint then leaves the
        ' default printer in place.
        cmbプリンター.Items.Add("")
        For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            cmbプリンター.Items.Add(strPrinter)
        Next
        ' A saved printer that is no longer installed is added back. This keeps it selected, so
        ' pressing F12 does not silently change it to something else.
        If Not cmbプリンター.Items.Contains(gstrIniプリンター) Then cmbプリンター.Items.Add(gstrIniプリンター)
        cmbプリンター.SelectedItem = gstrIniプリンター
    End Sub

    Private Sub FrmSK5004_設定_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            ' F1 has key code 112, so subtracting 111 gives 1 through 12, the same numbers as
            ' C_F終了 and C_F実行.
            CntFP.cntFkey_Down_Chk(CInt(e.KeyCode) - 111)
        End If
    End Sub

    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        Select Case e
            Case C_F実行
                ' The globals are updated first, then copied into Xml初期設定. 下代表示 is stored as the
                ' text "0" or "1".
                gintIni下代表示 = cmb下代表示.SelectedIndex
                gstrIniプリンター = CStr(cmbプリンター.SelectedItem)
                gobjCommDB.Xml初期設定.Xml下代表示 = Format(gintIni下代表示, "0")
                gobjCommDB.Xml初期設定.Xmlプリンター = gstrIniプリンター
                Me.Close()
            Case C_F終了
                ' F1 closes the form without touching the globals or Xml初期設定.
                Me.Close()
        End Select
    End Sub
End Class
