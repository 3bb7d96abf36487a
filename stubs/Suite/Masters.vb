' Stand-ins for the suite's master classes: the store master (clsTENPO) and the system master
' (clsSYSTM) read their tables; the other masters only hold the connection and the common library
' the program hands them. frmMASTER_GET, the suite's master lookup screen, likewise.
Imports System.Data.OracleClient

Namespace clsDBNRI
    Public Class mclsDBNRI
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace clsBUNRI
    Public Class mclsBUNRI
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace clsBUMON
    Public Class mclsBUMON
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace clsREGMF
    Public Class mclsREGMF
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace clsTANTO
    Public Class mclsTANTO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace clsSIIRE
    Public Class mclsSIIRE
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace clsMAKER
    Public Class mclsMAKER
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace clsSYOHN
    Public Class mclsSYOHN
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace clsKMF
    Public Class mclsKMF
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace clsCLASS
    Public Class mclsCLASS
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace clsEIGYO
    Public Class mclsEIGYO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace frmMASTER_GET
    Public Class mfrmMASTER_GET
        Inherits Form
        Public mcnnMate As OracleConnection
    End Class
End Namespace
Namespace clsTENPO
    Public Class mclsTENPO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKAISYA As Integer

        ''' <summary>
        ''' Fills dtbTENPO with the company's stores (TENPO, NM; primary key TENPO) in code order.
        ''' blnClear clears the table first. False when the master cannot be read.
        ''' </summary>
        Public Function FncTENPO_DataTable_Get(ByRef dtbTENPO As DataTable, ByVal blnClear As Boolean) As Boolean
            Try
                If blnClear Then dtbTENPO.Clear()
                If dtbTENPO.Columns.Count = 0 Then
                    dtbTENPO.Columns.Add("TENPO", GetType(Integer))
                    dtbTENPO.Columns.Add("NM", GetType(String))
                    dtbTENPO.PrimaryKey = New DataColumn() {dtbTENPO.Columns("TENPO")}
                End If
                Dim cmd As New OracleCommand("SELECT TENPO, NM FROM TENPO WHERE KAISYA = :KAISYA ORDER BY TENPO", mcnnMate)
                cmd.Parameters.AddWithValue(":KAISYA", mintKAISYA)
                Using rdr = cmd.ExecuteReader()
                    Do While rdr.Read()
                        dtbTENPO.Rows.Add(CInt(rdr("TENPO")), CStr(rdr("NM")))
                    Loop
                End Using
                Return True
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR("clsTENPO", ex.Message)
                Return False
            End Try
        End Function
    End Class
End Namespace

Namespace clsSYSTM
    Public Class mclsSYSTM
        Public Structure SYSTM
            Dim mintKAISYA As Integer
            Dim mintHAJIME As Integer            '期首月
            Dim mintSIME As Integer              '締日
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSYSTM(0) As SYSTM

        Public Sub subシステム_Clear_All()
            ReDim mudtSYSTM(0)
        End Sub

        ''' <summary>Reads the system master row of mudtSYSTM(0).mintKAISYA; False when it has none.</summary>
        Public Function fncシステム_get() As Boolean
            Dim cmd As New OracleCommand("SELECT HAJIME, SIME FROM SYSTM WHERE KAISYA = :KAISYA", mcnnMate)
            cmd.Parameters.AddWithValue(":KAISYA", mudtSYSTM(0).mintKAISYA)
            Using rdr = cmd.ExecuteReader()
                If Not rdr.Read() Then Return False
                mudtSYSTM(0).mintHAJIME = CInt(rdr("HAJIME"))
                mudtSYSTM(0).mintSIME = CInt(rdr("SIME"))
            End Using
            Return True
        End Function
    End Class
End Namespace
