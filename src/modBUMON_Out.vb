''' <summary>
''' 部門マスタリストの共通変数と起動処理
''' </summary>
Public Module modBUMON_Out
    Public gDBTable As DataTable
    Public gintTaxFree As Integer
    Public gintPrintType As Integer
    Public gstrPGMID As String
    Public gstrVER As String
    Public gobjCommDB As clsCommDB
    Public gcntFP As cntFP
    Public mFrmBUMON_OUT As frmBUMON_OUT

    Public Sub Main()
        Call subInit()
        Application.Run(mFrmBUMON_OUT)
    End Sub

    ''' <summary>
    ''' 設定を読込み、画面を作成する。進捗バーは画面のものを共用する。
    ''' </summary>
    Public Sub subInit()
        gintTaxFree = CInt(Configuration.ConfigurationManager.AppSettings("TaxFree"))
        gintPrintType = CInt(Configuration.ConfigurationManager.AppSettings("PrintType"))
        gstrPGMID = GetType(modBUMON_Out).Assembly.GetName().Name
        gstrVER = GetType(modBUMON_Out).Assembly.GetName().Version.ToString()
        gobjCommDB = New clsCommDB(Configuration.ConfigurationManager.ConnectionStrings("BUMON").ConnectionString)
        mFrmBUMON_OUT = New frmBUMON_OUT
        gcntFP = mFrmBUMON_OUT.CntFP
    End Sub
End Module
