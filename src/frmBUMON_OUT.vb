''' <summary>
''' 部門マスタリストの画面: 印刷ボタン、プレビュー、進捗バー
''' </summary>
Public Class frmBUMON_OUT
    Inherits Form
    Public CntFP As New cntFP With {.Dock = DockStyle.Bottom}
    Friend WithEvents btnPrint As New Button With {.Text = "印刷", .Dock = DockStyle.Top}
    Friend Viewer As New DataDynamics.ActiveReports.Viewer With {.Dock = DockStyle.Fill}

    Public Sub New()
        Text = "部門マスタリスト"
        Size = New Size(1000, 600)
        Controls.AddRange({Viewer, btnPrint, CntFP})
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click
        '帳票は行数を作成時に読むので、データを先に読込む
        gDBTable = gobjCommDB.fncGetTable("SELECT B.*, R.NM AS ""分類名称"" FROM BUMON B LEFT JOIN BUNRUI R ON R.CD = B.GRUP ORDER BY B.GRUP, B.CD")
        Call gobjCommDB.subGetPrintSEQ()

        '印刷毎に帳票を作り直す
        Dim rptBumon As New RptBumon_Out
        rptBumon.Run()
        Viewer.Document = rptBumon.Document
    End Sub
End Class
