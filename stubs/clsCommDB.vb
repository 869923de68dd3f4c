' Stand-in for the maker's common class clsCommDB.mclsCommDB (a shared library that can't be had here):
' the common settings file INI\共通設定.xml, the database connection (PostgreSQL through Npgsql in place
' of the Oracle server), the message table, and the CSV/PDF save dialog and writer.
Imports System.IO
Imports System.Xml.Serialization

Namespace clsCommDB
    Public Class mclsCommDB
        Private Const C_INI As String = "INI"
        Private Const C_INIFile As String = "共通設定.xml"

        Public mstrPATH As String
        Public Xml初期設定 As XmlData
        Public mcnnMate As New NpgsqlConnection
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mstrMsg_1 As String
        Public gintSYS_TYPE As Integer
        Public gstrUSER_ID As String = ""

        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        Public mintCSV_Write_Status As Integer

        Private serializer As New XmlSerializer(GetType(XmlData))

        ''' <summary>The common settings file: one element per setting, all text.</summary>
        Public Structure XmlData
            Public Xml会社 As String
            Public Xml店舗 As String
            Public Xml名称 As String
            Public Xml端末 As String
            Public Xml端末名称 As String
            Public Xml担当者 As String
            Public Xml複数起動 As String
            Public Xmlオラクル As String
            Public XmlCSV_READ_PATH As String
            Public XmlCSV_READ_PATHLast As String
            Public XmlCSV_READ_Last As String
            Public XmlCSV_WRITE_PATH As String
            Public XmlCSV_WRITE_PATHLast As String
            Public XmlCSV_WRITE_Last As String
            Public XmlEXCEL_PATH As String
            Public XmlPDF_PATH As String
            Public XmlLOG_PATH As String
            Public XmlLOG As String
            Public Xml端末Level As String
            Public Xml担当Level As String
            Public XmlメンテMode As String
            Public Xml実行チェック As String
            Public XmlSuperPassWord As String
            Public XmlPrintNo As String
            Public Xml検索 As String
            Public Xml処理店舗 As String
            Public Xmlプリンター As String
            Public Xml週開始曜日 As String
            Public Xml下代表示 As String
        End Structure

        Private ReadOnly Property IniFile() As String
            Get
                Return Path.Combine(Path.Combine(mstrPATH, C_INI), C_INIFile)
            End Get
        End Property

        ''' <summary>Reads the common settings file into Xml初期設定; False when it is missing or broken.</summary>
        Public Function pfc共通開始(ByVal objForm As Object) As Boolean
            Try
                Using sr As New StreamReader(IniFile)
                    Xml初期設定 = CType(serializer.Deserialize(sr), XmlData)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Writes Xml初期設定 back to the common settings file.</summary>
        Public Sub psb共通終了()
            Using sw As New StreamWriter(IniFile, False, New System.Text.UTF8Encoding(False))
                serializer.Serialize(sw, Xml初期設定)
            End Using
        End Sub

        ''' <summary>Opens mcnnMate with the connection string of Xmlオラクル; False when it can't.</summary>
        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Takes the date (yyyymmdd) and time (hhmmss) from the database server.</summary>
        Public Function pfcGetSysdate() As Boolean
            Dim dtb As DataTable = fncSelect(mcnnMate, "SELECT TO_CHAR(NOW(),'YYYYMMDD') AS D, TO_CHAR(NOW(),'HH24MISS') AS T")
            mintSYSDATE = CInt(dtb.Rows(0)("D"))
            mintSYSDATE_Time = CInt(dtb.Rows(0)("T"))
            Return True
        End Function

        ''' <summary>Reads message intFrom into mstrMsg_1; False when the number is missing.</summary>
        Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            Dim dtb As DataTable = fncSelect(mcnnMate, "SELECT MSG FROM MSG WHERE NO BETWEEN @p0 AND @p1 ORDER BY NO", intFrom, intTo)
            If dtb.Rows.Count = 0 Then Return False
            mstrMsg_1 = CStr(dtb.Rows(0)("MSG"))
            Return True
        End Function

        ''' <summary>
        ''' Save dialog for a CSV or PDF file. mintCSV_Write_Status: 0 chosen (mstrCSV_Write_File_Name and
        ''' mstrCSV_Write_Path set), 1 cancelled, 2 a name without the extension mstrCSV_Write_Filter_Chk.
        ''' </summary>
        Public Overridable Sub pfcCSV_Write_Main()
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.InitialDirectory = mstrCSV_Write_Path
                dlg.FileName = mstrCSV_Write_Name
                dlg.Filter = mstrCSV_Write_Filter
                dlg.AddExtension = False
                dlg.OverwritePrompt = False
                If dlg.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Write_Status = 1
                ElseIf dlg.FileName.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) Then
                    mstrCSV_Write_File_Name = dlg.FileName
                    mstrCSV_Write_Path = Path.GetDirectoryName(dlg.FileName)
                    mintCSV_Write_Status = 0
                Else
                    mintCSV_Write_Status = 2
                End If
            End Using
        End Sub

        ''' <summary>Writes one line in Shift_JIS to mstrCSV_Write_File_Name; False when it can't be written.</summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strLine As String) As Boolean
            Try
                Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, System.Text.Encoding.GetEncoding("Shift_JIS"))
                    sw.WriteLine(strLine)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>A command with the values as parameters @p0, @p1, ...</summary>
        Private Shared Function fncCommand(ByVal cnn As NpgsqlConnection, ByVal strSQL As String, ByVal objValues() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(strSQL, cnn)
            For i As Integer = 0 To objValues.Length - 1
                cmd.Parameters.AddWithValue("p" & i, objValues(i))
            Next
            Return cmd
        End Function

        Friend Shared Function fncSelect(ByVal cnn As NpgsqlConnection, ByVal strSQL As String, ByVal ParamArray objValues() As Object) As DataTable
            Dim dtb As New DataTable
            Using adp As New NpgsqlDataAdapter(fncCommand(cnn, strSQL, objValues))
                adp.Fill(dtb)
            End Using
            Return dtb
        End Function

        Friend Shared Function fncExecute(ByVal cnn As NpgsqlConnection, ByVal strSQL As String, ByVal ParamArray objValues() As Object) As Integer
            Using cmd As NpgsqlCommand = fncCommand(cnn, strSQL, objValues)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function
    End Class

    ''' <summary>What every master class carries: the shared connection and common object.</summary>
    Public Class mclsMaster
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As mclsCommDB
    End Class
End Namespace
