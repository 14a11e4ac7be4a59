''' <summary>
''' データベースの読込と印刷連番の採番
''' </summary>
Public Class clsCommDB
    Public mintPrintSEQ_999 As Integer
    Private mstrConnect As String

    Public Sub New(ByVal strConnect As String)
        mstrConnect = strConnect
    End Sub

    ''' <summary>
    ''' SQL文を実行し、結果を表で返す
    ''' </summary>
    Public Function fncGetTable(ByVal strSQL As String) As DataTable
        Dim dtTable As New DataTable
        Using npgConn As New Npgsql.NpgsqlConnection(mstrConnect), npgAdapter As New Npgsql.NpgsqlDataAdapter(strSQL, npgConn)
            npgAdapter.Fill(dtTable)
        End Using
        Return dtTable
    End Function

    ''' <summary>
    ''' 次の印刷連番(1～999、999の次は1)を採る
    ''' </summary>
    Public Sub subGetPrintSEQ()
        mintPrintSEQ_999 = CInt(fncGetTable("SELECT nextval('PRINTSEQ')").Rows(0)(0))
    End Sub
End Class
