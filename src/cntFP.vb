''' <summary>
''' ファンクションパネルの進捗バー
''' </summary>
Public Class cntFP
    Inherits UserControl
    ''' <summary>(0) 最大値, (1) 現在値</summary>
    Public mcntFPintPbar(1) As Integer
    Friend pbrFP As New ProgressBar With {.Dock = DockStyle.Fill}

    Public Sub New()
        Height = 20
        Controls.Add(pbrFP)
    End Sub

    ''' <summary>
    ''' 表示の更新 (6: 進捗バーに最大値と現在値を表示する)
    ''' </summary>
    Public Sub cntsubFP_Disp(ByVal intMode As Integer)
        pbrFP.Maximum = mcntFPintPbar(0)
        pbrFP.Value = mcntFPintPbar(1)
    End Sub
End Class
