' Stand-ins for the maker's shared controls (a shared library that can't be had here): the header
' panel cntHaedPanel.cntHeadPanel, the function-key panel cntFkeyPanel.cntFkeyPanel and the input box
' NnsTextBox.NnsTextBox.
Namespace cntHaedPanel
    ''' <summary>Header: mcntHP_NAME(0) is the title; 1-11 (program, version, store, terminal, operator, printer) the line under it.</summary>
    Public Class cntHeadPanel
        Inherits UserControl
        Public mcntHP_NAME(11) As String
        Private lblTitle As New Label With {.Location = New Point(4, 4), .Size = New Size(1000, 40), .TextAlign = ContentAlignment.MiddleCenter,
                                            .Font = New Font(FontFamily.GenericSansSerif, 20, FontStyle.Bold)}
        Private lblInfo As New Label With {.Location = New Point(4, 56), .Size = New Size(1000, 30), .Font = New Font(FontFamily.GenericSansSerif, 11)}

        Public Sub New()
            Me.BackColor = Color.Navy
            Me.ForeColor = Color.White
            Me.Controls.Add(lblTitle)
            Me.Controls.Add(lblInfo)
        End Sub

        Public Sub mcntHP_Init()
            ReDim mcntHP_NAME(11)
        End Sub

        Public Sub mcntHP_Disp()
            lblTitle.Text = mcntHP_NAME(0)
            lblInfo.Text = String.Join("  ", mcntHP_NAME, 1, 11).Trim
        End Sub
    End Class
End Namespace

Namespace cntFkeyPanel
    ''' <summary>Function keys 1-24 (Shift+F1-F12 are 13-24) in two rows of twelve, a message line and a progress bar.</summary>
    Public Class cntFkeyPanel
        Inherits UserControl
        Public Event cntFkey_Down(ByVal e As Integer)
        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""
        ''' <summary>(0) the maximum, (1) the value of the progress bar.</summary>
        Public mcntFPintPbar(1) As Integer
        Private btnKey(24) As Button
        Private lblMsg As New Label With {.Location = New Point(4, 2), .Size = New Size(800, 22), .ForeColor = Color.Red,
                                          .Font = New Font(FontFamily.GenericSansSerif, 11, FontStyle.Bold)}
        Private pbar As New ProgressBar With {.Location = New Point(810, 2), .Size = New Size(196, 20)}

        Public Sub New()
            Me.Controls.Add(lblMsg)
            Me.Controls.Add(pbar)
            For i As Integer = 1 To 24
                btnKey(i) = New Button With {.Tag = i, .Size = New Size(80, 34), .TabStop = False, .Font = New Font(FontFamily.GenericSansSerif, 8),
                                             .Location = New Point(4 + ((i - 1) Mod 12) * 84, 26 + ((i - 1) \ 12) * 36)}
                AddHandler btnKey(i).Click, AddressOf btnKey_Click
                Me.Controls.Add(btnKey(i))
            Next
            mcntFP_Init()
        End Sub

        Public Sub mcntFP_Init()
            ReDim mcntFPintF_FUNC(24), mcntFPstrL_NAME(24), mcntFPstrB_NAME(24), mcntFPcolBColor(24), mcntFPcolFColor(24)
            For i As Integer = 0 To 24
                mcntFPcolBColor(i) = SystemColors.Control
                mcntFPcolFColor(i) = SystemColors.ControlText
            Next
            mcntFPstrMsg = ""
        End Sub

        ''' <summary>1: redraw the keys; 5: show mcntFPstrMsg; 6: show the progress bar.</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1
                    For i As Integer = 1 To 24
                        btnKey(i).Text = (mcntFPstrL_NAME(i) & vbCrLf & mcntFPstrB_NAME(i)).Trim
                        btnKey(i).Enabled = mcntFPintF_FUNC(i) AndAlso mcntFPstrB_NAME(i) <> ""
                        btnKey(i).BackColor = If(btnKey(i).Enabled, mcntFPcolBColor(i), SystemColors.Control)
                        btnKey(i).ForeColor = mcntFPcolFColor(i)
                    Next
                Case 5
                    lblMsg.Text = mcntFPstrMsg
                Case 6
                    pbar.Maximum = Math.Max(mcntFPintPbar(0), Math.Max(1, mcntFPintPbar(1)))
                    pbar.Value = Math.Max(0, mcntFPintPbar(1))
            End Select
            Me.Refresh()
        End Sub

        ''' <summary>Raises cntFkey_Down(n) when key n is enabled.</summary>
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            If intKey >= 1 AndAlso intKey <= 24 AndAlso mcntFPintF_FUNC(intKey) Then
                RaiseEvent cntFkey_Down(intKey)
            End If
        End Sub

        Private Sub btnKey_Click(ByVal sender As Object, ByVal e As EventArgs)
            cntFkey_Down_Chk(CInt(CType(sender, Button).Tag))
        End Sub
    End Class
End Namespace

Namespace NnsTextBox
    ''' <summary>A TextBox with the range that the print-range screen checks on leaving it.</summary>
    Public Class NnsTextBox
        Inherits TextBox
        Public NnsMinValue As Long
        Public NnsMaxValue As Long
    End Class
End Namespace
