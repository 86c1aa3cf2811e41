Option Strict Off
Option Explicit On
Imports Npgsql

Namespace Global.clsDBNRI

    ''' <summary>
    ''' Each field is a plain Integer, so a fresh instance reads 0 for the company, the start month
    ''' and the cut-off day.
    ''' </summary>
    Public Structure udtSYSTM
        Public mintKAISYA As Integer        '会社
        Public mintHAJIME As Integer        '期首月
        Public mintSIME As Integer          '締日（0 = 月末）
    End Structure

    '======================================================================================
    '   マスタ参照（接続と共通処理を持ち、システムマスタを読む）
    '======================================================================================
    Public Class clsDBNRI

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.clsCommDB
        ''' <summary>
        ''' Only element 0 is read or written below. The caller sets the company in it, and
        ''' fncシステム_get fills in the other two fields.
        ''' </summary>
        Public mudtSYSTM(0) As udtSYSTM

        Public Sub subシステム_Clear_All()
            ' ReDim without Preserve resets element 0 to its defaults, and that includes the
            ' company, so the company must be set again before the next read.
            ReDim mudtSYSTM(0)
        End Sub

        ''' <summary>mudtSYSTM(0).mintKAISYA の会社のシステム行を読む。無ければ False</summary>
        Public Function fncシステム_get() As Boolean
            Using cmd As New NpgsqlCommand("SELECT HAJIME, SIME FROM SYSTM WHERE KAISYA = @KAISYA", mcnnMate)
                cmd.Parameters.AddWithValue("KAISYA", mudtSYSTM(0).mintKAISYA)
                Using rdr = cmd.ExecuteReader()
                    ' When no row matches, the start month and cut-off day keep their previous
                    ' values. When several rows match, only the first row read is used.
                    If Not rdr.Read() Then Return False
                    mudtSYSTM(0).mintHAJIME = rdr.GetInt32(0)
                    mudtSYSTM(0).mintSIME = rdr.GetInt32(1)
                End Using
            End Using
            Return True
        End Function

    End Class

End Namespace
