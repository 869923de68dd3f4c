Imports System.Reflection

''' <summary>
''' Drives the program's screens from inside their modal loops: each step runs on a timer tick and returns
''' True when done; actions that open a dialog are posted so that the next steps run inside it.
''' </summary>
Friend Class Driver
    Private ReadOnly mSteps As New Queue(Of Func(Of Boolean))
    Private WithEvents mTimer As New Timer With {.Interval = 100}
    Private ReadOnly mPoster As New Control
    Private ReadOnly mStart As Date = Now
    Private mBusy As Boolean
    Private ReadOnly mForms As New HashSet(Of Form)
    Public Failure As Exception

    Public Sub New(ByVal ParamArray steps() As Func(Of Boolean))
        For Each s As Func(Of Boolean) In steps
            mSteps.Enqueue(s)
        Next
        mPoster.CreateControl()
        mTimer.Start()
    End Sub

    ''' <summary>A step that posts the action and is done at once.</summary>
    Public Function Post(ByVal action As Action) As Func(Of Boolean)
        Return Function()
                   mPoster.BeginInvoke(action)
                   Return True
               End Function
    End Function

    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
        If mBusy Then Exit Sub
        mBusy = True
        mForms.UnionWith(Application.OpenForms.Cast(Of Form))
        Try
            If mSteps.Count = 0 Then
                mTimer.Stop()
            ElseIf (Now - mStart).TotalSeconds > 90 Then
                Throw New TimeoutException("steps left: " & mSteps.Count)
            ElseIf mSteps.Peek()() Then
                mSteps.Dequeue()
            End If
        Catch ex As Exception
            Failure = ex
            mSteps.Clear()
            CloseAll()
        End Try
        mBusy = False
    End Sub

    ''' <summary>Stops the steps and disposes the forms they saw: Mono finalizes an undisposed dialog by laying out its owner, whose fonts may be gone by then, and that ends the process.</summary>
    Public Sub Check()
        mTimer.Stop()
        For Each frm As Form In mForms
            frm.Dispose()
        Next
        If Failure IsNot Nothing Then Throw New Exception("a step failed", Failure)
        Assert.True(mSteps.Count = 0, "steps not reached: " & mSteps.Count)
    End Sub

    Public Shared Sub CloseAll()
        For Each frm As Form In Application.OpenForms.Cast(Of Form).Reverse.ToList
            frm.Close()
        Next
    End Sub

    Public Shared Function Open(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).LastOrDefault(Function(f) f.Visible)
    End Function

    ''' <summary>The text of an open message box, which is then closed; Nothing while none is open.</summary>
    Public Shared Function MsgBoxText() As String
        Dim frm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "MessageBoxForm")
        If frm Is Nothing Then Return Nothing
        Dim strText As String = CStr(frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm))
        frm.Close()
        Return strText
    End Function
End Class

''' <summary>The program's files and globals as a fresh start finds them.</summary>
Friend Module Env
    Public ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly IniFile As String = Path.Combine(Bin, "INI", "共通設定.xml")
    Public ReadOnly DefFile As String = Path.Combine(Bin, "INI", "SK5004_売上予算推移表.xml")
    Private ReadOnly mIni As String = File.ReadAllText(IniFile)

    Public Sub Reset()
        File.WriteAllText(IniFile, mIni)
        If File.Exists(DefFile) Then File.Delete(DefFile)
        gobjCommDB = New clsCommDB.mclsCommDB
        gobjTenpo = New clsTENPO.mclsTENPO
        gobjDbnri = New clsDBNRI.mclsDBNRI
        gobjBunri = New clsBUNRI.mclsBUNRI
        gobjBumon = New clsBUMON.mclsBUMON
        gobjTanto = New clsTANTO.mclsTANTO
        gobjSiire = New clsSIIRE.mclsSIIRE
        gobjMaker = New clsMAKER.mclsMAKER
        gobjRegmf = New clsREGMF.mclsREGMF
        gobjSystm = New clsSYSTM.mclsSYSTM
        gobjClass = New clsCLASS.mclsCLASS
        gobjSname = New clsSNAME.mclsSNAME
        gobjTanakan = New clsTANAKAN.mclsTANAKAN
        gFrmMs_Get = New FrmMs_Get
        gFrm集計明細 = New Frm集計明細
        gFrmプリント範囲 = New Frmプリント範囲
        gdtbMain = New DataTable
        gdtbTenpoTotal = New DataTable
        gdtbSname = New DataTable
        ReDim gudt項目Data(23), gudtCommandData(5), gudtチェックボックス項目Data(2), gudtラジオボックス項目Data(2)
    End Sub

    ''' <summary>Starts the program as its Sub Main does and runs the steps in its screens until it ends.</summary>
    Public Sub RunProgram(ByVal drv As Driver, Optional ByVal onLoad As Action = Nothing)
        Dim frm As New mFrmSK5004
        If onLoad IsNot Nothing Then AddHandler frm.Load, Sub(s, e) onLoad()
        frm.Show()
        drv.Check()
    End Sub

    ''' <summary>Writes the default screen definition as a first start does, with strOld replaced by strNew.</summary>
    Public Sub EditDefinition(ByVal strOld As String, ByVal strNew As String)
        gstrAPL_PATH = Bin
        PrivateCall(New mFrmSK5004, "subXml_画面定義_Read")
        Dim enc As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
        File.WriteAllText(DefFile, File.ReadAllText(DefFile, enc).Replace(strOld, strNew), enc)
    End Sub

    Public Function PrivateCall(ByVal obj As Object, ByVal strName As String, ByVal ParamArray args() As Object) As Object
        Return obj.GetType.GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(obj, args)
    End Function

    ''' <summary>Types the text into a box as a user does: focus in, text, focus out.</summary>
    Public Sub Type(ByVal txt As TextBox, ByVal strText As String)
        txt.Focus()
        txt.Text = strText
        txt.FindForm.SelectNextControl(txt, True, True, True, True)
    End Sub
End Module
