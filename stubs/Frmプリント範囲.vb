' Stand-in for the maker's print-range screen Frmプリント範囲 and its selection forms (a shared library
' that can't be had here). It lays out the items, check and radio groups that the program hands it,
' checks what is typed, and raises its events for the program's handlers.
Imports clsCommDB

''' <summary>One screen item of the definition file (the program's gudt項目Data).</summary>
Public Structure udt項目Data
    Public mstrName As String
    Public mintFlag As Integer
    Public mintKey As Integer
    Public mintPosX As Integer
    Public mintPosY As Integer
    Public mintIndex As Integer
    Public mintTabStop As Integer
    Public mintHome As Integer
    Public mintOrder As Integer
    Public mintNoteFlag As Integer
    Public mstrNoteContents As String
    Public mintToTxtFlag As Integer
    Public mlngInitFrom As Long
    Public mlngInitTo As Long
    Public mstrInitFrom As String
    Public mstrInitTo As String
    Public mintNnsMaxByte As Integer
    Public mintCopyFlag As Integer
    Public mstrMemo1 As String
    Public mstrMemo2 As String
End Structure

Public Structure udtCommandData
    Public mstrConnand As String
End Structure

''' <summary>A check or radio group: its frame and six boxes.</summary>
Public Structure udtBox項目Data
    Public mintFlag As Integer
    Public mstrGbxNm As String
    Public mintLocationX As Integer
    Public mintLocationY As Integer
    Public mintSizeWidth As Integer
    Public mintSizeHeight As Integer
    Public mblnchkNm1Flag As Boolean
    Public mintchkNm1_X As Integer
    Public mintchkNm1_Y As Integer
    Public mstrchkNm1 As String
    Public mblnchkNm1_Chk As Boolean
    Public mblnchkNm2Flag As Boolean
    Public mintchkNm2_X As Integer
    Public mintchkNm2_Y As Integer
    Public mstrchkNm2 As String
    Public mblnchkNm2_Chk As Boolean
    Public mblnchkNm3Flag As Boolean
    Public mintchkNm3_X As Integer
    Public mintchkNm3_Y As Integer
    Public mstrchkNm3 As String
    Public mblnchkNm3_Chk As Boolean
    Public mblnchkNm4Flag As Boolean
    Public mintchkNm4_X As Integer
    Public mintchkNm4_Y As Integer
    Public mstrchkNm4 As String
    Public mblnchkNm4_Chk As Boolean
    Public mblnchkNm5Flag As Boolean
    Public mintchkNm5_X As Integer
    Public mintchkNm5_Y As Integer
    Public mstrchkNm5 As String
    Public mblnchkNm5_Chk As Boolean
    Public mblnchkNm6Flag As Boolean
    Public mintchkNm6_X As Integer
    Public mintchkNm6_Y As Integer
    Public mstrchkNm6 As String
    Public mblnchkNm6_Chk As Boolean

    ''' <summary>Box n (1-6): enabled, x, y, caption, checked.</summary>
    Public Function fncBox(ByVal n As Integer) As Object()
        Select Case n
            Case 1 : Return {mblnchkNm1Flag, mintchkNm1_X, mintchkNm1_Y, mstrchkNm1, mblnchkNm1_Chk}
            Case 2 : Return {mblnchkNm2Flag, mintchkNm2_X, mintchkNm2_Y, mstrchkNm2, mblnchkNm2_Chk}
            Case 3 : Return {mblnchkNm3Flag, mintchkNm3_X, mintchkNm3_Y, mstrchkNm3, mblnchkNm3_Chk}
            Case 4 : Return {mblnchkNm4Flag, mintchkNm4_X, mintchkNm4_Y, mstrchkNm4, mblnchkNm4_Chk}
            Case 5 : Return {mblnchkNm5Flag, mintchkNm5_X, mintchkNm5_Y, mstrchkNm5, mblnchkNm5_Chk}
            Case Else : Return {mblnchkNm6Flag, mintchkNm6_X, mintchkNm6_Y, mstrchkNm6, mblnchkNm6_Chk}
        End Select
    End Function
End Structure

Public Class Frmプリント範囲
    Inherits Form
    Private Const C_店舗 As Integer = 1
    Private Const C_品番 As Integer = 16
    Private Const C_F担当 As Integer = 13

    Public Event Frmプリント範囲_ShownGo()
    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
    Public Event Frmプリント範囲_Lost(ByVal e As Integer)
    Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Disp_New_Go()

    Public mcnnMate As NpgsqlConnection
    Public gobjCommDB As mclsCommDB
    Public mstr画面定義_File As String
    Public gudtCommandData() As udtCommandData
    Public gudtチェックボックス項目Data() As udtBox項目Data
    Public gudtラジオボックス項目Data() As udtBox項目Data
    Public gudt項目Data() As udt項目Data
    Public Fkey(24) As Boolean
    Public mblnChk_Cancel As Boolean
    Public mblnERR_On As Boolean
    Public glngIni担当者 As Long

    Public WithEvents CntHP As New cntHaedPanel.cntHeadPanel With {.Location = New Point(0, 0), .Size = New Size(1014, 101)}
    Public WithEvents CntFP As New cntFkeyPanel.cntFkeyPanel With {.Location = New Point(0, 614), .Size = New Size(1014, 99)}

    Public txt店舗From As New NnsTextBox.NnsTextBox, txt店舗To As New NnsTextBox.NnsTextBox
    Public txt年月From As New NnsTextBox.NnsTextBox, txt年月To As New NnsTextBox.NnsTextBox
    Public txt日付From As New NnsTextBox.NnsTextBox, txt日付To As New NnsTextBox.NnsTextBox
    Public txt大分類From As New NnsTextBox.NnsTextBox, txt大分類To As New NnsTextBox.NnsTextBox
    Public txt分類From As New NnsTextBox.NnsTextBox, txt分類To As New NnsTextBox.NnsTextBox
    Public txt部門From As New NnsTextBox.NnsTextBox, txt部門To As New NnsTextBox.NnsTextBox
    Public txt仕入先From As New NnsTextBox.NnsTextBox, txt仕入先To As New NnsTextBox.NnsTextBox
    Public txtメーカーFrom As New NnsTextBox.NnsTextBox, txtメーカーTo As New NnsTextBox.NnsTextBox
    Public txt商品From As New NnsTextBox.NnsTextBox, txt商品To As New NnsTextBox.NnsTextBox
    Public txt得意先From As New NnsTextBox.NnsTextBox, txt得意先To As New NnsTextBox.NnsTextBox
    Public txt担当者From As New NnsTextBox.NnsTextBox, txt担当者To As New NnsTextBox.NnsTextBox
    Public txtクラスFrom As New NnsTextBox.NnsTextBox, txtクラスTo As New NnsTextBox.NnsTextBox
    Public txt委託From As New NnsTextBox.NnsTextBox, txt委託To As New NnsTextBox.NnsTextBox
    Public txtレポートFrom As New NnsTextBox.NnsTextBox, txtレポートTo As New NnsTextBox.NnsTextBox
    Public txtレジFrom As New NnsTextBox.NnsTextBox, txtレジTo As New NnsTextBox.NnsTextBox
    Public txt品番From As New NnsTextBox.NnsTextBox, txt品番To As New NnsTextBox.NnsTextBox
    Public txtカラーFrom As New NnsTextBox.NnsTextBox, txtカラーTo As New NnsTextBox.NnsTextBox
    Public txtサイズFrom As New NnsTextBox.NnsTextBox, txtサイズTo As New NnsTextBox.NnsTextBox
    Public txt季節From As New NnsTextBox.NnsTextBox, txt季節To As New NnsTextBox.NnsTextBox
    Public txt年月日From As New NnsTextBox.NnsTextBox, txt年月日To As New NnsTextBox.NnsTextBox
    Public txt年月日２From As New NnsTextBox.NnsTextBox, txt年月日２To As New NnsTextBox.NnsTextBox
    Public txt年月日３From As New NnsTextBox.NnsTextBox, txt年月日３To As New NnsTextBox.NnsTextBox
    Public txt年月日４From As New NnsTextBox.NnsTextBox, txt年月日４To As New NnsTextBox.NnsTextBox
    Public lbl店舗NmFrom As New Label With {.AutoSize = True}, lbl店舗NmTo As New Label With {.AutoSize = True}

    Public gbox_chk_1 As GroupBox, gbox_chk_2 As GroupBox, gbox_rbn_1 As GroupBox, gbox_rbn_2 As GroupBox
    Public chk1_3 As CheckBox

    Public gFrm店舗選択 As New Frm店舗選択
    Public gFrm部門選択 As New Frm部門選択
    Public gFrm仕入選択 As New Frm仕入選択
    Public gFrmメーカー選択 As New Frmメーカー選択
    Public gFrm季節選択 As New Frm季節選択

    Private mtxtFrom() As NnsTextBox.NnsTextBox
    Private mtxtTo() As NnsTextBox.NnsTextBox
    Private mtxtErr As New List(Of TextBox)

    Public Sub New()
        Me.ClientSize = New Size(1013, 713)
        Me.KeyPreview = True
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Font = New Font(FontFamily.GenericSansSerif, 11)
        Me.Controls.Add(CntHP)
        Me.Controls.Add(CntFP)
        mtxtFrom = {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, txt部門From, txt仕入先From,
                    txtメーカーFrom, txt商品From, txt得意先From, txt担当者From, txtクラスFrom, txt委託From, txtレポートFrom, txtレジFrom,
                    txt品番From, txtカラーFrom, txtサイズFrom, txt季節From, txt年月日From, txt年月日２From, txt年月日３From, txt年月日４From}
        mtxtTo = {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, txt部門To, txt仕入先To,
                  txtメーカーTo, txt商品To, txt得意先To, txt担当者To, txtクラスTo, txt委託To, txtレポートTo, txtレジTo,
                  txt品番To, txtカラーTo, txtサイズTo, txt季節To, txt年月日To, txt年月日２To, txt年月日３To, txt年月日４To}
    End Sub

    ''' <summary>The selection form of an item with flag 10 or 11, Nothing for the others.</summary>
    Private Function fnc選択Form(ByVal intI As Integer) As Frm選択
        Select Case intI
            Case C_店舗 : Return gFrm店舗選択
            Case 6 : Return gFrm部門選択
            Case 7 : Return gFrm仕入選択
            Case 8 : Return gFrmメーカー選択
            Case 19 : Return gFrm季節選択
        End Select
        Return Nothing
    End Function

    Private Sub Frmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim intKaisya As Integer = CInt(gobjCommDB.Xml初期設定.Xml会社)
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gFrm店舗選択.subList_Load(mcnnMate, "SELECT CD, NM FROM TENPO WHERE KAISYA = @p0 ORDER BY CD", intKaisya, gudt項目Data(C_店舗))
        gFrm部門選択.subList_Load(mcnnMate, "SELECT CD, NM FROM BUMON WHERE KAISYA = @p0 ORDER BY CD", intKaisya, gudt項目Data(6))
        gFrm仕入選択.subList_Load(mcnnMate, "SELECT SUB AS CD, NM FROM SNAME WHERE KAISYA = @p0 AND MAIN = 7 ORDER BY SUB", intKaisya, gudt項目Data(7))
        gFrmメーカー選択.subList_Load(mcnnMate, "SELECT SUB AS CD, NM FROM SNAME WHERE KAISYA = @p0 AND MAIN = 8 ORDER BY SUB", intKaisya, gudt項目Data(8))
        gFrm季節選択.subList_Load(mcnnMate, "SELECT SUB AS CD, NM FROM SNAME WHERE KAISYA = @p0 AND MAIN = 19 ORDER BY SUB", intKaisya, gudt項目Data(19))

        For intI As Integer = 1 To mtxtFrom.Length - 1
            subItem_Set(intI)
        Next
        gbox_chk_1 = fncBox_Group(gudtチェックボックス項目Data(1), False, 1)
        gbox_chk_2 = fncBox_Group(gudtチェックボックス項目Data(2), False, 2)
        gbox_rbn_1 = fncBox_Group(gudtラジオボックス項目Data(1), True, 1)
        gbox_rbn_2 = fncBox_Group(gudtラジオボックス項目Data(2), True, 2)
        chk1_3 = CType(gbox_chk_1.Controls(2), CheckBox)
    End Sub

    ''' <summary>Label, From box and (mintToTxtFlag 1) To box of item intI; a 選択 button for flag 10 and 11.</summary>
    Private Sub subItem_Set(ByVal intI As Integer)
        Dim udt As udt項目Data = gudt項目Data(intI)
        Dim txtFrom As NnsTextBox.NnsTextBox = mtxtFrom(intI)
        Dim txtTo As NnsTextBox.NnsTextBox = mtxtTo(intI)
        If udt.mintFlag = 0 Then Exit Sub
        Me.Controls.Add(New Label With {.Text = udt.mstrName.Trim, .Location = New Point(udt.mintPosX - 200, udt.mintPosY + 3),
                                        .Size = New Size(195, 24), .TextAlign = ContentAlignment.MiddleRight})
        If udt.mintFlag = 10 Or udt.mintFlag = 11 Then
            Dim btn As New Button With {.Text = "選択", .Tag = intI, .Location = New Point(udt.mintPosX, udt.mintPosY), .Size = New Size(70, 28), .TabIndex = udt.mintIndex}
            AddHandler btn.Click, AddressOf btn選択_Click
            Dim lbl As Label = If(intI = C_店舗, lbl店舗NmFrom, New Label With {.AutoSize = True})
            lbl.Location = New Point(udt.mintPosX + 80, udt.mintPosY + 4)
            lbl.Tag = intI
            lbl.Text = fnc選択Form(intI).fnc選択名称()
            Me.Controls.Add(btn)
            Me.Controls.Add(lbl)
            Exit Sub
        End If
        For Each txt As NnsTextBox.NnsTextBox In {txtFrom, txtTo}
            txt.Tag = intI
            txt.MaxLength = If(udt.mintNoteFlag = 2, 10, udt.mintNnsMaxByte)
            txt.Size = New Size(If(udt.mintNoteFlag = 2, 110, Math.Max(60, udt.mintNnsMaxByte * 12 + 12)), 26)
            txt.TabIndex = udt.mintIndex
            If intI = C_品番 Then
                txt.Text = If(txt Is txtFrom, udt.mstrInitFrom, udt.mstrInitTo)
            Else
                Dim lngInit As Long = If(txt Is txtFrom, udt.mlngInitFrom, udt.mlngInitTo)
                txt.Text = If(udt.mintNoteFlag = 2, Format(lngInit, "0000/00/00"), CStr(lngInit))
                If udt.mintNoteFlag <> 2 Then
                    txt.NnsMinValue = udt.mlngInitFrom
                    txt.NnsMaxValue = udt.mlngInitTo
                End If
            End If
            AddHandler txt.Enter, AddressOf txt_Enter
            AddHandler txt.Leave, AddressOf txt_Leave
            AddHandler txt.KeyPress, Sub(s, ev) RaiseEvent Frmプリント範囲_TxtIn(intI)
            AddHandler txt.TextChanged, Sub(s, ev) RaiseEvent Frmプリント範囲_Txtchg(intI)
        Next
        txtFrom.Location = New Point(udt.mintPosX, udt.mintPosY)
        Me.Controls.Add(txtFrom)
        Dim intRight As Integer = If(intI = C_店舗, fnc店舗名_Set(txtFrom, lbl店舗NmFrom), txtFrom.Right)
        If udt.mintToTxtFlag = 1 Then
            Me.Controls.Add(New Label With {.Text = "～", .Location = New Point(intRight + 4, udt.mintPosY + 3), .Size = New Size(24, 24)})
            txtTo.Location = New Point(intRight + 30, udt.mintPosY)
            Me.Controls.Add(txtTo)
            If intI = C_店舗 Then fnc店舗名_Set(txtTo, lbl店舗NmTo)
        End If
    End Sub

    ''' <summary>The store name beside the box: when the box is left, the name of the typed code in the store list read at Load ("" for none). Returns its right edge.</summary>
    Private Function fnc店舗名_Set(ByVal txt As TextBox, ByVal lbl As Label) As Integer
        lbl.AutoSize = False
        lbl.Location = New Point(txt.Right + 4, txt.Top + 3)
        lbl.Size = New Size(120, 24)
        Me.Controls.Add(lbl)
        AddHandler txt.Leave, Sub(s, ev)
                                  lbl.Text = ""
                                  For Each udt As udt店舗選択Data In gFrm店舗選択.mudtTENPO_SET
                                      If IsNumeric(txt.Text) AndAlso udt.intCd = CDec(txt.Text) Then lbl.Text = udt.strTNM
                                  Next
                              End Sub
        Return lbl.Right
    End Function

    ''' <summary>A check or radio group from its data; shown when mintFlag is 1, boxes checked from mblnchkNmN_Chk.</summary>
    Private Function fncBox_Group(ByVal udt As udtBox項目Data, ByVal blnRadio As Boolean, ByVal intGroup As Integer) As GroupBox
        Dim gbox As New GroupBox With {.Text = udt.mstrGbxNm, .Location = New Point(udt.mintLocationX, udt.mintLocationY),
                                       .Size = New Size(udt.mintSizeWidth, udt.mintSizeHeight), .Visible = (udt.mintFlag = 1)}
        For n As Integer = 1 To 6
            Dim objBox() As Object = udt.fncBox(n)
            Dim btn As ButtonBase
            Dim intN As Integer = n
            If blnRadio Then
                Dim rbn As New RadioButton With {.Checked = CBool(objBox(4))}
                AddHandler rbn.CheckedChanged, Sub(s, ev) If rbn.Checked Then subBox_Chg(True, intGroup, intN)
                btn = rbn
            Else
                Dim chk As New CheckBox With {.Checked = CBool(objBox(4))}
                AddHandler chk.CheckedChanged, Sub(s, ev) subBox_Chg(False, intGroup, intN)
                btn = chk
            End If
            btn.Text = CStr(objBox(3)).Trim
            btn.Location = New Point(CInt(objBox(1)), CInt(objBox(2)))
            btn.AutoSize = True
            btn.Visible = CBool(objBox(0))
            gbox.Controls.Add(btn)
        Next
        Me.Controls.Add(gbox)
        gbox.BringToFront()
        Return gbox
    End Function

    Private Sub subBox_Chg(ByVal blnRadio As Boolean, ByVal intGroup As Integer, ByVal n As Integer)
        If blnRadio Then
            If intGroup = 1 Then RaiseEvent Frmプリント範囲_Rbn1Chg(n) Else RaiseEvent Frmプリント範囲_Rbn2Chg(n)
        ElseIf intGroup = 1 Then
            RaiseEvent Frmプリント範囲_Chk1Chg(n)
        Else
            RaiseEvent Frmプリント範囲_Chk2chg(n)
        End If
    End Sub

    Private Sub Frmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        RaiseEvent Frmプリント範囲_ShownGo()
    End Sub

    ''' <summary>Copies Fkey() to the key panel and redraws it.</summary>
    Public Sub subFkey_Function()
        For i As Integer = 1 To 24
            CntFP.mcntFPintF_FUNC(i) = Fkey(i)
        Next
        CntFP.cntsubFP_Disp(1)
    End Sub

    Private Sub Frmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            e.Handled = True
            subFkey_Down(CInt(e.KeyCode) - 111 + If(e.Shift, 12, 0))
        End If
    End Sub

    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        subFkey_Down(e)
    End Sub

    ''' <summary>An enabled key: 13 changes the operator here, the others go to the program as Frmプリント範囲_Out.</summary>
    Private Sub subFkey_Down(ByVal intKey As Integer)
        If Not Fkey(intKey) Then Exit Sub
        If TypeOf Me.ActiveControl Is NnsTextBox.NnsTextBox Then subTxt_Check(CType(Me.ActiveControl, TextBox))
        If intKey = C_F担当 Then
            sub担当者変更()
        Else
            RaiseEvent Frmプリント範囲_Out(intKey)
        End If
    End Sub

    Private Sub sub担当者変更()
        Dim frm As New Form With {.Text = "担当者変更", .ClientSize = New Size(300, 100), .StartPosition = FormStartPosition.CenterParent,
                                  .FormBorderStyle = FormBorderStyle.FixedDialog, .Font = Me.Font}
        Dim txt As New TextBox With {.Location = New Point(120, 16), .Size = New Size(120, 26), .MaxLength = 5}
        Dim btn As New Button With {.Text = "決定", .Location = New Point(120, 56), .DialogResult = DialogResult.OK}
        frm.Controls.AddRange({New Label With {.Text = "担当者番号:", .Location = New Point(10, 19), .AutoSize = True}, txt, btn})
        frm.AcceptButton = btn
        If frm.ShowDialog(Me) = DialogResult.OK AndAlso IsNumeric(txt.Text) Then
            glngIni担当者 = CLng(txt.Text)
            CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            CntHP.mcntHP_Disp()
        End If
    End Sub

    Private Sub txt_Enter(ByVal sender As Object, ByVal e As EventArgs)
        CntFP.mcntFPstrMsg = gudt項目Data(CInt(CType(sender, Control).Tag)).mstrMemo1.Trim
        CntFP.cntsubFP_Disp(5)
    End Sub

    Private Sub txt_Leave(ByVal sender As Object, ByVal e As EventArgs)
        subTxt_Check(CType(sender, TextBox))
        RaiseEvent Frmプリント範囲_Lost(CInt(CType(sender, Control).Tag))
    End Sub

    ''' <summary>
    ''' A number within NnsMinValue..NnsMaxValue (when a maximum is set), or for a date item (Note 2) a
    ''' date yyyy/mm/dd or the open bounds 0000/00/00 and 9999/99/99. An error keeps mblnERR_On and
    ''' shows the item's Memo1.
    ''' </summary>
    Private Sub subTxt_Check(ByVal txt As TextBox)
        Dim intI As Integer = CInt(txt.Tag)
        Dim nns As NnsTextBox.NnsTextBox = CType(txt, NnsTextBox.NnsTextBox)
        Dim strNum As String = Replace(txt.Text, "/", "")
        Dim blnOK As Boolean = True
        If intI <> C_品番 Then
            blnOK = IsNumeric(strNum) AndAlso Not strNum.Contains(".")
            If blnOK And gudt項目Data(intI).mintNoteFlag = 2 Then
                blnOK = strNum = "00000000" Or strNum = "99999999" Or
                    Date.TryParseExact(txt.Text, "yyyy/MM/dd", Nothing, Globalization.DateTimeStyles.None, Nothing)
            End If
            If blnOK And nns.NnsMaxValue > 0 Then
                blnOK = CLng(strNum) >= nns.NnsMinValue And CLng(strNum) <= nns.NnsMaxValue
            End If
        End If
        mtxtErr.Remove(txt)
        If Not blnOK Then mtxtErr.Add(txt)
        txt.BackColor = If(blnOK, SystemColors.Window, Color.Pink)
        mblnERR_On = mtxtErr.Count > 0
        If Not blnOK Then
            CntFP.mcntFPstrMsg = gudt項目Data(intI).mstrMemo1.Trim
            CntFP.cntsubFP_Disp(5)
        End If
    End Sub

    Private Sub btn選択_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim intI As Integer = CInt(CType(sender, Control).Tag)
        Dim frm As Frm選択 = fnc選択Form(intI)
        frm.Text = gudt項目Data(intI).mstrNoteContents.Trim & "選択"
        frm.ShowDialog(Me)
        For Each ctl As Control In Me.Controls
            If TypeOf ctl Is Label AndAlso ctl.Tag IsNot Nothing AndAlso CInt(ctl.Tag) = intI Then ctl.Text = frm.fnc選択名称()
        Next
    End Sub
End Class

''' <summary>A list of codes and names to check; the derived forms keep the choice in their own arrays.</summary>
Public Class Frm選択
    Inherits Form
    Protected clb As New CheckedListBox With {.Location = New Point(8, 8), .Size = New Size(300, 300), .CheckOnClick = True}
    Protected mintCd() As Integer = {}
    Protected mstrNm() As String = {}

    Public Sub New()
        Dim btn As New Button With {.Text = "決定", .Location = New Point(8, 316), .DialogResult = DialogResult.OK}
        Me.ClientSize = New Size(316, 350)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Controls.AddRange({clb, btn})
        Me.AcceptButton = btn
    End Sub

    ''' <summary>Lists CD, NM of the query, each checked when within the item's InitFrom..InitTo.</summary>
    Public Sub subList_Load(ByVal cnn As NpgsqlConnection, ByVal strSQL As String, ByVal intKaisya As Integer, ByVal udt As udt項目Data)
        Dim dtb As DataTable = mclsCommDB.fncSelect(cnn, strSQL, intKaisya)
        ReDim mintCd(dtb.Rows.Count - 1), mstrNm(dtb.Rows.Count - 1)
        clb.Items.Clear()
        For i As Integer = 0 To dtb.Rows.Count - 1
            mintCd(i) = CInt(dtb.Rows(i)("CD"))
            mstrNm(i) = CStr(dtb.Rows(i)("NM"))
            clb.Items.Add(Format(mintCd(i), "####0") & " " & mstrNm(i), mintCd(i) >= udt.mlngInitFrom And mintCd(i) <= udt.mlngInitTo)
        Next
        subSelect_Set()
    End Sub

    ''' <summary>The checked names, each followed by a comma.</summary>
    Public Function fnc選択名称() As String
        Dim strNM As String = ""
        For Each i As Integer In clb.CheckedIndices
            strNM = strNM & mstrNm(i) & ","
        Next
        Return strNM
    End Function

    Protected Overridable Sub subSelect_Set()
    End Sub

    Protected Function fnc選択Data() As udt選択Data()
        Dim udt(mintCd.Length - 1) As udt選択Data
        For i As Integer = 0 To mintCd.Length - 1
            udt(i) = New udt選択Data With {.blnSEL = clb.GetItemChecked(i), .intCd = mintCd(i)}
        Next
        Return udt
    End Function

    Private Sub Frm選択_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        subSelect_Set()
    End Sub
End Class

Public Structure udt店舗選択Data
    Public blnTSEL As Boolean
    Public intCd As Integer
    Public strTNM As String
End Structure

Public Structure udt部門選択Data
    Public blnBSEL As Boolean
    Public intCd As Integer
End Structure

Public Structure udt選択Data
    Public blnSEL As Boolean
    Public intCd As Integer
End Structure

Public Class Frm店舗選択
    Inherits Frm選択
    Public mintTenpo_Max As Integer
    Public mudtTENPO_SET() As udt店舗選択Data = {}
    Protected Overrides Sub subSelect_Set()
        mintTenpo_Max = mintCd.Length
        ReDim mudtTENPO_SET(mintTenpo_Max - 1)
        For i As Integer = 0 To mintTenpo_Max - 1
            mudtTENPO_SET(i) = New udt店舗選択Data With {.blnTSEL = clb.GetItemChecked(i), .intCd = mintCd(i), .strTNM = mstrNm(i)}
        Next
    End Sub
End Class

Public Class Frm部門選択
    Inherits Frm選択
    Public mintBumon_Max As Integer
    Public mudtBUMON_SET() As udt部門選択Data = {}
    Protected Overrides Sub subSelect_Set()
        mintBumon_Max = mintCd.Length
        ReDim mudtBUMON_SET(mintBumon_Max - 1)
        For i As Integer = 0 To mintBumon_Max - 1
            mudtBUMON_SET(i) = New udt部門選択Data With {.blnBSEL = clb.GetItemChecked(i), .intCd = mintCd(i)}
        Next
    End Sub
End Class

Public Class Frm仕入選択
    Inherits Frm選択
    Public mintSiire_Max As Integer
    Public mudtSiire_SET() As udt選択Data = {}
    Protected Overrides Sub subSelect_Set()
        mintSiire_Max = mintCd.Length
        mudtSiire_SET = fnc選択Data()
    End Sub
End Class

Public Class Frmメーカー選択
    Inherits Frm選択
    Public mintmaker_Max As Integer
    Public mudtmaker_SET() As udt選択Data = {}
    Protected Overrides Sub subSelect_Set()
        mintmaker_Max = mintCd.Length
        mudtmaker_SET = fnc選択Data()
    End Sub
End Class

Public Class Frm季節選択
    Inherits Frm選択
    Public mintKisetu_Max As Integer
    Public mudtKISETU_SET() As udt選択Data = {}
    Protected Overrides Sub subSelect_Set()
        mintKisetu_Max = mintCd.Length
        mudtKISETU_SET = fnc選択Data()
    End Sub
End Class
