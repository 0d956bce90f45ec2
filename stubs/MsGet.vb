' Stand-ins for the maker's master classes (gobjTenpo, gobjBumon, gobjTanto, gobjSystm,
' gobjSname, gobjEigyo) and the master look-up gFrmMs_Get, reading the stand-in database.
Imports CommDB

Namespace MsGet

    Public Class clsMaster
        Public mcnnMate As SqliteConnection
        Public mobjcommDB As clsCommDB

        ''' <summary>NAME of the row keyed by strKey in strTable, "" when there is none.</summary>
        Protected Function fncName(ByVal strTable As String, ByVal strKey As String, ByVal intKaisya As Integer, ByVal objCd As Object) As String
            Dim obj As Object = fncSQL_Scalar(mcnnMate, "SELECT NAME FROM " & strTable & " WHERE KAISYA = @p0 AND " & strKey & " = @p1", intKaisya, objCd)
            Return If(obj Is Nothing, "", CStr(obj))
        End Function
    End Class

    Public Class clsTenpo
        Inherits clsMaster
        Public Function fnc店舗名_get(ByVal intKaisya As Integer, ByVal intTenpo As Integer) As String
            Return fncName("TENPO", "TENPO", intKaisya, intTenpo)
        End Function
    End Class

    Public Class clsBumon
        Inherits clsMaster
    End Class

    Public Class clsTanto
        Inherits clsMaster
    End Class

    Public Class clsEigyo
        Inherits clsMaster
    End Class

    Public Class FrmMs_Get
        Inherits clsMaster

        Public Function fncメーカー名_get(ByVal intKaisya As Integer, ByVal intMaker As Integer) As String
            Return fncName("MAKER", "MAKER", intKaisya, intMaker)
        End Function

        Public Function fnc仕入先名_get(ByVal intKaisya As Integer, ByVal intSiire As Integer) As String
            Return fncName("SIIRE", "SIIRE", intKaisya, intSiire)
        End Function

        Public Function fnc品番名_get(ByVal intKaisya As Integer, ByVal intMaker As Integer, ByVal strHinban As String) As String
            Return fnc品番名(intKaisya, "MAKER", intMaker, strHinban)
        End Function

        Public Function fnc仕入先品番名_get(ByVal intKaisya As Integer, ByVal intSiire As Integer, ByVal strHinban As String) As String
            Return fnc品番名(intKaisya, "SIIRE", intSiire, strHinban)
        End Function

        ''' <summary>NAME of the 品番 under the brand or supplier code in column strKey, "" when there is none.</summary>
        Private Function fnc品番名(ByVal intKaisya As Integer, ByVal strKey As String, ByVal intCd As Integer, ByVal strHinban As String) As String
            Dim obj As Object = fncSQL_Scalar(mcnnMate, "SELECT NAME FROM HINBAN WHERE KAISYA = @p0 AND " & strKey & " = @p1 AND HINBAN = @p2", intKaisya, intCd, strHinban)
            Return If(obj Is Nothing, "", CStr(obj))
        End Function
    End Class

    Public Structure udtSYSTM
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer
        Public mintSIME As Integer
    End Structure

    Public Class clsSystm
        Inherits clsMaster
        Public mudtSYSTM(0) As udtSYSTM

        Public Sub subシステム_Clear_All()
            mudtSYSTM(0) = New udtSYSTM
        End Sub

        ''' <summary>The fiscal start month and closing day of mudtSYSTM(0).mintKAISYA.</summary>
        Public Function fncシステム_get() As Boolean
            Dim dtb As DataTable = fncSQL_Table(mcnnMate, "SELECT HAJIME, SIME FROM SYSTM WHERE KAISYA = @p0", mudtSYSTM(0).mintKAISYA)
            If dtb.Rows.Count = 0 Then Return False
            mudtSYSTM(0).mintHAJIME = CInt(dtb.Rows(0)("HAJIME"))
            mudtSYSTM(0).mintSIME = CInt(dtb.Rows(0)("SIME"))
            Return True
        End Function
    End Class

    Public Structure udtSNAME
        Public mintKAISYA As Integer
        Public mintMAIN As Integer
        Public mlngSUB As Long
        Public mdecVALUE1 As Decimal
    End Structure

    Public Class clsSname
        Inherits clsMaster
        Public mudtSNAME(0) As udtSNAME
        Public mintKaisya As Integer

        ''' <summary>The other-name of mudtSNAME(0)'s company, MAIN and SUB; False when there is none.</summary>
        Public Function fncその他名_get() As Boolean
            With mudtSNAME(0)
                Dim dtb As DataTable = fncSQL_Table(mcnnMate, "SELECT VALUE1 FROM SNAME WHERE KAISYA = @p0 AND MAIN = @p1 AND SUB = @p2", .mintKAISYA, .mintMAIN, .mlngSUB)
                If dtb.Rows.Count = 0 Then Return False
                .mdecVALUE1 = CDec(dtb.Rows(0)("VALUE1"))
            End With
            Return True
        End Function

        ''' <summary>Fills dtb (MAIN, SUB, NM) with every other-name of mintKaisya.</summary>
        Public Function fncSQL_DataTable_Index_Get(ByVal dtb As DataTable) As Boolean
            For Each row As DataRow In fncSQL_Table(mcnnMate, "SELECT MAIN, SUB, NM FROM SNAME WHERE KAISYA = @p0", mintKaisya).Rows
                dtb.Rows.Add(CInt(row("MAIN")), CLng(row("SUB")), CStr(row("NM")))
            Next
            Return True
        End Function
    End Class

End Namespace
