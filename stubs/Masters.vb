' Stand-ins for the maker's master classes (a shared library that can't be had here). Each holds the
' connection and common object; clsBUMON, clsSYSTM and clsSNAME read their tables (stubs/db/schema.sql).
Imports clsCommDB

Namespace clsTENPO
    Public Class mclsTENPO : Inherits mclsMaster : End Class
End Namespace
Namespace clsDBNRI
    Public Class mclsDBNRI : Inherits mclsMaster : End Class
End Namespace
Namespace clsBUNRI
    Public Class mclsBUNRI : Inherits mclsMaster : End Class
End Namespace
Namespace clsTANTO
    Public Class mclsTANTO : Inherits mclsMaster : End Class
End Namespace
Namespace clsSIIRE
    Public Class mclsSIIRE : Inherits mclsMaster : End Class
End Namespace
Namespace clsMAKER
    Public Class mclsMAKER : Inherits mclsMaster : End Class
End Namespace
Namespace clsSYOHN
    Public Class mclsSYOHN : Inherits mclsMaster : End Class
End Namespace
Namespace clsKMF
    Public Class mclsKMF : Inherits mclsMaster : End Class
End Namespace
Namespace clsCLASS
    Public Class mclsCLASS : Inherits mclsMaster : End Class
End Namespace
Namespace clsTANAKAN
    Public Class mclsTANAKAN : Inherits mclsMaster : End Class
End Namespace
Namespace clsREGMF
    Public Class mclsREGMF : Inherits mclsMaster : End Class
End Namespace

Namespace clsBUMON
    Public Class mclsBUMON
        Inherits mclsMaster
        Public Structure Data
            Public mintKAISYA As Integer
            Public mintCD As Integer
            Public mintGRUP As Integer
        End Structure
        Public mudtBUMON() As Data = New Data(0) {}
        Public mintKaisya As Integer
        Public mintCd As Integer

        ''' <summary>Reads the department mudtBUMON(0) (company, code) and sets its GRUP; False when missing.</summary>
        Public Function fnc部門_get() As Boolean
            Dim dtb As DataTable = mclsCommDB.fncSelect(mcnnMate, "SELECT GRUP FROM BUMON WHERE KAISYA = @p0 AND CD = @p1", mudtBUMON(0).mintKAISYA, mudtBUMON(0).mintCD)
            If dtb.Rows.Count = 0 Then Return False
            mudtBUMON(0).mintGRUP = CInt(dtb.Rows(0)("GRUP"))
            Return True
        End Function

        ''' <summary>True when department mintCd of company mintKaisya is in the master.</summary>
        Public Function fncBumon_Check() As Boolean
            Return mclsCommDB.fncSelect(mcnnMate, "SELECT CD FROM BUMON WHERE KAISYA = @p0 AND CD = @p1", mintKaisya, mintCd).Rows.Count > 0
        End Function
    End Class
End Namespace

Namespace clsSYSTM
    Public Class mclsSYSTM
        Inherits mclsMaster
        Public Structure Data
            Public mintKAISYA As Integer
            Public mintHAJIME As Integer
            Public mintSIME As Integer
        End Structure
        Public mudtSYSTM() As Data = New Data(0) {}

        Public Sub subシステム_Clear_All()
            mudtSYSTM = New Data(0) {}
        End Sub

        ''' <summary>Reads 期首 and 締日 of the company mudtSYSTM(0).mintKAISYA.</summary>
        Public Function fncシステム_get() As Boolean
            Dim dtb As DataTable = mclsCommDB.fncSelect(mcnnMate, "SELECT HAJIME, SIME FROM SYSTM WHERE KAISYA = @p0", mudtSYSTM(0).mintKAISYA)
            If dtb.Rows.Count = 0 Then Return False
            mudtSYSTM(0).mintHAJIME = CInt(dtb.Rows(0)("HAJIME"))
            mudtSYSTM(0).mintSIME = CInt(dtb.Rows(0)("SIME"))
            Return True
        End Function
    End Class
End Namespace

Namespace clsSNAME
    Public Class mclsSNAME
        Inherits mclsMaster
        Public mintKaisya As Integer

        ''' <summary>Fills the table (MAIN, SUB, NM) with the names of company mintKaisya.</summary>
        Public Function fncSQL_DataTable_Index_Get(ByVal dtb As DataTable) As Boolean
            For Each row As DataRow In mclsCommDB.fncSelect(mcnnMate, "SELECT MAIN, SUB, NM FROM SNAME WHERE KAISYA = @p0", mintKaisya).Rows
                dtb.Rows.Add(row("MAIN"), row("SUB"), row("NM"))
            Next
            Return True
        End Function
    End Class
End Namespace
