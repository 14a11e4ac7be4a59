''' <summary>
''' Prints one line for each row of the shared table gDBTable, using an ActiveReports layout loaded
''' from an embedded resource. The constructor loads the layout and binds the section and control
''' fields to it. DataInitialize then registers the unbound fields and fills the header values.
''' FetchData copies one row at a time into those fields until mintI passes the captured row count,
''' and Detail_Format adds a bookmark and a band colour to each printed line. DataInitialize does
''' not reset mintI or mintDetailNo, so a second run of the same instance starts from where the
''' first one stopped.
''' </summary>
Public Class RptBumon_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Zero-based index of the next gDBTable row that FetchData will read; only FetchData advances
    ''' it.
    ''' </summary>
    Private mintI As Integer
    Private mintDetailNo As Integer = 1
    Private mintGyo As Integer
    Private mintDataMax As Integer
    ''' <summary>
    ''' Captured from gDBTable.Rows.Count when the instance is created, before the constructor body
    ''' runs, so rows added or removed later are not seen. With 3 rows, FetchData reads indices 0, 1
    ''' and 2 and reports EOF when mintI reaches 3.
    ''' </summary>
    Private mintDitailMax As Integer = gDBTable.Rows.Count
    Private mintMaxPage As Integer
    Private mintPage As Integer
    Private mbln1LinePrint As Boolean
    ''' <summary>
    ''' Section fields start as Nothing and are filled in InitializeReport; WithEvents lets the
    ''' Handles clauses below attach to them once they are assigned.
    ''' </summary>
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader = Nothing
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GroupKUBN As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter = Nothing
    ''' <summary>
    ''' Control fields are bound by position in InitializeReport, not by name, so they follow the
    ''' control order in the layout file.
    ''' </summary>
    Private LineHead As DataDynamics.ActiveReports.Line
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private Label10 As DataDynamics.ActiveReports.Label
    Private Label32 As DataDynamics.ActiveReports.Label
    Private Label33 As DataDynamics.ActiveReports.Label
    Private Label34 As DataDynamics.ActiveReports.Label
    Private Label35 As DataDynamics.ActiveReports.Label
    Private Label36 As DataDynamics.ActiveReports.Label
    Private Label37 As DataDynamics.ActiveReports.Label
    Private Label38 As DataDynamics.ActiveReports.Label
    Private Label39 As DataDynamics.ActiveReports.Label
    Private Label40 As DataDynamics.ActiveReports.Label
    Private Label41 As DataDynamics.ActiveReports.Label
    Private Label42 As DataDynamics.ActiveReports.Label
    Private Label43 As DataDynamics.ActiveReports.Label
    Private Label44 As DataDynamics.ActiveReports.Label
    Private Label45 As DataDynamics.ActiveReports.Label
    Private Label46 As DataDynamics.ActiveReports.Label
    Private Label47 As DataDynamics.ActiveReports.Label
    Private Label48 As DataDynamics.ActiveReports.Label
    Private Label49 As DataDynamics.ActiveReports.Label
    Private Label50 As DataDynamics.ActiveReports.Label
    Private Label51 As DataDynamics.ActiveReports.Label
    Private Label52 As DataDynamics.ActiveReports.Label
    Private Label53 As DataDynamics.ActiveReports.Label
    Private Label54 As DataDynamics.ActiveReports.Label
    Private Label55 As DataDynamics.ActiveReports.Label
    Private lblMenkubn As DataDynamics.ActiveReports.Label
    Private Label7 As DataDynamics.ActiveReports.Label
    Private Label8 As DataDynamics.ActiveReports.Label
    Private Label9 As DataDynamics.ActiveReports.Label
    Private 分類コード As DataDynamics.ActiveReports.Label
    Private Label11 As DataDynamics.ActiveReports.Label
    Private Label12 As DataDynamics.ActiveReports.Label
    Private Label13 As DataDynamics.ActiveReports.Label
    Private Label14 As DataDynamics.ActiveReports.Label
    Private Label15 As DataDynamics.ActiveReports.Label
    Private Label16 As DataDynamics.ActiveReports.Label
    Private Label17 As DataDynamics.ActiveReports.Label
    Private Label18 As DataDynamics.ActiveReports.Label
    Private Label19 As DataDynamics.ActiveReports.Label
    Private Label20 As DataDynamics.ActiveReports.Label
    Private Label21 As DataDynamics.ActiveReports.Label
    Private Label22 As DataDynamics.ActiveReports.Label
    Private Label23 As DataDynamics.ActiveReports.Label
    Private Label24 As DataDynamics.ActiveReports.Label
    Private Label25 As DataDynamics.ActiveReports.Label
    Private Label26 As DataDynamics.ActiveReports.Label
    Private Label27 As DataDynamics.ActiveReports.Label
    Private Label28 As DataDynamics.ActiveReports.Label
    Private Label29 As DataDynamics.ActiveReports.Label
    Private Label30 As DataDynamics.ActiveReports.Label
    Private Label31 As DataDynamics.ActiveReports.Label
    Private lblCD As DataDynamics.ActiveReports.Label
    Private lblNM1 As DataDynamics.ActiveReports.Label
    Private lblNM2 As DataDynamics.ActiveReports.Label
    Private lblGRUP As DataDynamics.ActiveReports.Label
    Private lblGRUPNm As DataDynamics.ActiveReports.Label
    Private lblBKUBN1 As DataDynamics.ActiveReports.Label
    Private lblBKUBN2 As DataDynamics.ActiveReports.Label
    Private lblZKUBN As DataDynamics.ActiveReports.Label
    Private lblMKUBN As DataDynamics.ActiveReports.Label
    Private lblGENKARITU As DataDynamics.ActiveReports.Label
    Private lblIKUBN As DataDynamics.ActiveReports.Label
    Private lblSYOKA As DataDynamics.ActiveReports.Label
    Private lblISIIRE As DataDynamics.ActiveReports.Label
    Private lblKRRKI As DataDynamics.ActiveReports.Label
    Private lblKYKF As DataDynamics.ActiveReports.Label
    Private lblPBAISU As DataDynamics.ActiveReports.Label
    Private lblURITAX As DataDynamics.ActiveReports.Label
    Private lblSIRTAX As DataDynamics.ActiveReports.Label
    Private lblTAXNO As DataDynamics.ActiveReports.Label
    Private lblNBRITU As DataDynamics.ActiveReports.Label
    Private lblNBSDATE As DataDynamics.ActiveReports.Label
    Private lblNBEDATE As DataDynamics.ActiveReports.Label
    Private lblNKUBN1 As DataDynamics.ActiveReports.Label
    Private lblNKUBN2 As DataDynamics.ActiveReports.Label
    Private lblZONE As DataDynamics.ActiveReports.Label
    Private lblMenkubnCD As DataDynamics.ActiveReports.Label
    Private txtGURKEI As DataDynamics.ActiveReports.TextBox
    Private Label2 As DataDynamics.ActiveReports.Label
    Private TextBox As DataDynamics.ActiveReports.TextBox
    Private TextBox1 As DataDynamics.ActiveReports.TextBox
    Private Label As DataDynamics.ActiveReports.Label
    Private TextBox2 As DataDynamics.ActiveReports.TextBox

    ''' <summary>
    ''' InitializeReport must finish before any report event runs, because the event handlers use
    ''' the section and control fields it assigns.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '帳票の初期化
        Call InitializeReport()
        mintGyo = 0

    End Sub

    ''' <summary>
    ''' The layout is read as a resource from the assembly that holds this type, so the resource
    ''' name must match the embedded .rpx exactly or the load fails.
    ''' </summary>
    Public Sub InitializeReport()
        '印字レイアウトの読込
        Me.LoadLayout(Me.GetType, "frmBUMON_Out.RptBumon_Out.rpx")

        '印字レイアウトの取得
        ReportHeader = Me.Sections("ReportHeader")
        ' Sections are looked up by name, so these strings must match the section names in the
        ' layout file.
        PageHeader = Me.Sections("PageHeader")
        GroupHeader1 = Me.Sections("GroupHeader1")
        Detail = Me.Sections("Detail")
        GroupKUBN = Me.Sections("GroupKUBN")
        PageFooter = Me.Sections("PageFooter")
        ReportFooter = Me.Sections("ReportFooter")

        'コントロールプロパティの初期化
        LineHead = Me.PageHeader.Controls(0)
        txtHead = Me.PageHeader.Controls(1)
        lblDATE = Me.PageHeader.Controls(2)
        Label1 = Me.PageHeader.Controls(3)
        Label3 = Me.PageHeader.Controls(4)
        Label4 = Me.PageHeader.Controls(5)
        txtPGMID = Me.PageHeader.Controls(6)
        txtVer = Me.PageHeader.Controls(7)
        txtSEQ = Me.PageHeader.Controls(8)
        txtPage = Me.PageHeader.Controls(9)
        txtTotalPage = Me.PageHeader.Controls(10)
        Label5 = Me.PageHeader.Controls(11)
        Label6 = Me.PageHeader.Controls(12)
        Line1 = Me.PageHeader.Controls(13)
        Label10 = Me.PageHeader.Controls(14)
        Label32 = Me.PageHeader.Controls(15)
        Label33 = Me.PageHeader.Controls(16)
        Label34 = Me.PageHeader.Controls(17)
        Label35 = Me.PageHeader.Controls(18)
        Label36 = Me.PageHeader.Controls(19)
        Label37 = Me.PageHeader.Controls(20)
        Label38 = Me.PageHeader.Controls(21)
        Label39 = Me.PageHeader.Controls(22)
        Label40 = Me.PageHeader.Controls(23)
        Label41 = Me.PageHeader.Controls(24)
        Label42 = Me.PageHeader.Controls(25)
        Label43 = Me.PageHeader.Controls(26)
        Label44 = Me.PageHeader.Controls(27)
        Label45 = Me.PageHeader.Controls(28)
        Label46 = Me.PageHeader.Controls(29)
        Label47 = Me.PageHeader.Controls(30)
        Label48 = Me.PageHeader.Controls(31)
        Label49 = Me.PageHeader.Controls(32)
        Label50 = Me.PageHeader.Controls(33)
        Label51 = Me.PageHeader.Controls(34)
        Label52 = Me.PageHeader.Controls(35)
        Label53 = Me.PageHeader.Controls(36)
        Label54 = Me.PageHeader.Controls(37)
        Label55 = Me.PageHeader.Controls(38)
        lblMenkubn = Me.PageHeader.Controls(39)
        ' Controls of the first group header, indexed from 0 within that section.
        Label7 = Me.GroupHeader1.Controls(0)
        Label8 = Me.GroupHeader1.Controls(1)
        Label9 = Me.GroupHeader1.Controls(2)
        分類コード = Me.GroupHeader1.Controls(3)
        Label11 = Me.GroupHeader1.Controls(4)
        Label12 = Me.GroupHeader1.Controls(5)
        Label13 = Me.GroupHeader1.Controls(6)
        Label14 = Me.GroupHeader1.Controls(7)
        Label15 = Me.GroupHeader1.Controls(8)
        Label16 = Me.GroupHeader1.Controls(9)
        Label17 = Me.GroupHeader1.Controls(10)
        Label18 = Me.GroupHeader1.Controls(11)
        Label19 = Me.GroupHeader1.Controls(12)
        Label20 = Me.GroupHeader1.Controls(13)
        Label21 = Me.GroupHeader1.Controls(14)
        Label22 = Me.GroupHeader1.Controls(15)
        Label23 = Me.GroupHeader1.Controls(16)
        Label24 = Me.GroupHeader1.Controls(17)
        Label25 = Me.GroupHeader1.Controls(18)
        Label26 = Me.GroupHeader1.Controls(19)
        Label27 = Me.GroupHeader1.Controls(20)
        Label28 = Me.GroupHeader1.Controls(21)
        Label29 = Me.GroupHeader1.Controls(22)
        Label30 = Me.GroupHeader1.Controls(23)
        Label31 = Me.GroupHeader1.Controls(24)
        ' Detail controls; Detail_Format reads lblGRUP, lblGRUPNm, lblCD and lblNM1 from this set
        ' to build its bookmark.
        lblCD = Me.Detail.Controls(0)
        lblNM1 = Me.Detail.Controls(1)
        lblNM2 = Me.Detail.Controls(2)
        lblGRUP = Me.Detail.Controls(3)
        lblGRUPNm = Me.Detail.Controls(4)
        lblBKUBN1 = Me.Detail.Controls(5)
        lblBKUBN2 = Me.Detail.Controls(6)
        lblZKUBN = Me.Detail.Controls(7)
        lblMKUBN = Me.Detail.Controls(8)
        lblGENKARITU = Me.Detail.Controls(9)
        lblIKUBN = Me.Detail.Controls(10)
        lblSYOKA = Me.Detail.Controls(11)
        lblISIIRE = Me.Detail.Controls(12)
        lblKRRKI = Me.Detail.Controls(13)
        lblKYKF = Me.Detail.Controls(14)
        lblPBAISU = Me.Detail.Controls(15)
        lblURITAX = Me.Detail.Controls(16)
        lblSIRTAX = Me.Detail.Controls(17)
        lblTAXNO = Me.Detail.Controls(18)
        lblNBRITU = Me.Detail.Controls(19)
        lblNBSDATE = Me.Detail.Controls(20)
        lblNBEDATE = Me.Detail.Controls(21)
        lblNKUBN1 = Me.Detail.Controls(22)
        lblNKUBN2 = Me.Detail.Controls(23)
        lblZONE = Me.Detail.Controls(24)
        lblMenkubnCD = Me.Detail.Controls(25)
        ' Controls of the group footer section, bound by index.
        txtGURKEI = Me.GroupKUBN.Controls(0)
        Label2 = Me.GroupKUBN.Controls(1)
        ' Controls of the report footer section, bound by index.
        TextBox = Me.ReportFooter.Controls(0)
        TextBox1 = Me.ReportFooter.Controls(1)
        Label = Me.ReportFooter.Controls(2)
        TextBox2 = Me.ReportFooter.Controls(3)
    End Sub

    ''' <summary>
    ''' Runs before the first FetchData, so every field that FetchData assigns by name must be
    ''' registered here first, or the lookup by name fails.
    ''' </summary>
    Private Sub RptBumon_Out_DataInitialize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.DataInitialize
        '課税フラグ=0の場合はまとめて課税区分のフィールドを隠す
        If gintTaxFree = 0 Then
            lblMenkubn.Visible = False
            lblMenkubnCD.Visible = False
        End If

        'フィールドの設定
        Me.Fields.Add("PGMID")
        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("DATE")
        Me.Fields.Add("CD")
        Me.Fields.Add("NM1")
        Me.Fields.Add("NM2")
        Me.Fields.Add("GRUP")
        Me.Fields.Add("GRUPNM")
        Me.Fields.Add("BKUBN1")
        Me.Fields.Add("BKUBN2")
        Me.Fields.Add("ZKUBN")
        Me.Fields.Add("MKUBN")
        Me.Fields.Add("GENKARITU")
        Me.Fields.Add("IKUBN")
        Me.Fields.Add("SYOKA")
        Me.Fields.Add("ISIIRE")
        Me.Fields.Add("KRRKI")
        Me.Fields.Add("KYKF")
        Me.Fields.Add("PBAISU")
        Me.Fields.Add("URITAX")
        Me.Fields.Add("SIRTAX")
        Me.Fields.Add("TAXNO")
        Me.Fields.Add("NBRITU")
        Me.Fields.Add("NBSDATE")
        Me.Fields.Add("NBEDATE")
        Me.Fields.Add("NKUBN1")
        Me.Fields.Add("NKUBN2")
        Me.Fields.Add("ZONE")
        Me.Fields.Add("MENKUBN")

        'データの初期化
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True

        Me.Fields("PGMID").Value = gstrPGMID
        Me.Fields("VER").Value = gstrVER
        ' The format pads nothing on the left and keeps at least one digit, so 42 prints as "42"
        ' and 0 prints as "0".
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' Now is read once here, so every page carries the same print time. The caption text
        ' inside the format string prints as it stands, around the date and time parts.
        Me.Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        ' Stores the row count in element 0 of the progress array on the form's object; FetchData
        ' later writes the current row index into element 1 of gcntFP's array.
        mFrmBUMON_OUT.CntFP.mcntFPintPbar(0) = mintDitailMax

    End Sub

    ''' <summary>
    ''' The engine calls this once per record. Each call copies one gDBTable row into the fields,
    ''' and setting EOF to True ends the detail run. If gDBTable had no rows when the instance was
    ''' created, the first call returns EOF and no detail line prints.
    ''' </summary>
    Private Sub RptBumon_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles Me.FetchData

        ' mintI beyond the last index (mintDitailMax - 1) means every captured row has been
        ' fetched.
        If mintI > (mintDitailMax - 1) Then
            eArgs.EOF = True
            Exit Sub
        End If

        ' Reads the row from the live table by index; the bound came from mintDitailMax, which was
        ' captured when the instance was created.
        Dim drDATA As DataRow = gDBTable.Rows(mintI)

        ' The progress display is updated before the row's fields are filled, and only when
        ' gintPrintType is not 1.
        If gintPrintType <> 1 Then
            gcntFP.mcntFPintPbar(1) = mintI
            gcntFP.cntsubFP_Disp(6)
        End If

        ' "###0" keeps at least one digit and adds no padding, so 305 prints as "305" and 0 prints
        ' as "0".
        Me.Fields("CD").Value = Format(drDATA("CD"), "###0")
        ' Names are copied with ToString; codes and flags are passed through Format so that
        ' numeric values print in a fixed shape.
        Me.Fields("NM1").Value = drDATA("NM").ToString()
        Me.Fields("NM2").Value = drDATA("KANA").ToString()
        Me.Fields("GRUP").Value = Format(drDATA("GRUP"), "###0")
        Me.Fields("GRUPNM").Value = drDATA("分類名称").ToString()
        ' The single-digit "0" format prints a flag value such as 3 as "3".
        Me.Fields("BKUBN1").Value = Format(drDATA("BKUBN1"), "0")
        Me.Fields("BKUBN2").Value = Format(drDATA("BKUBN2"), "0")
        Me.Fields("ZKUBN").Value = Format(drDATA("ZKUBN"), "0")
        Me.Fields("MKUBN").Value = Format(drDATA("MKUBN"), "0")
        ' "##0.00" always shows two decimals, so 25.5 prints as "25.50" and 0 prints as "0.00".
        Me.Fields("GENKARITU").Value = Format(drDATA("GENKARITU"), "##0.00")
        Me.Fields("IKUBN").Value = Format(drDATA("IKUBN"), "0")
        Me.Fields("SYOKA").Value = Format(drDATA("SYOKA"), "0")
        ' "#####0" prints a whole number without padding, so 1200 prints as "1200".
        Me.Fields("ISIIRE").Value = Format(drDATA("ISIIRE"), "#####0")
        Me.Fields("KRRKI").Value = Format(drDATA("KRRKI"), "0")
        Me.Fields("KYKF").Value = Format(drDATA("KYKF"), "0")
        ' "#0" keeps at least one digit, so 7 prints as "7" and 12 prints as "12".
        Me.Fields("PBAISU").Value = Format(drDATA("PBAISU"), "#0")
        Me.Fields("URITAX").Value = Format(drDATA("URITAX"), "0")
        Me.Fields("SIRTAX").Value = Format(drDATA("SIRTAX"), "0")
        Me.Fields("TAXNO").Value = Format(drDATA("TAXNO"), "#0")
        Me.Fields("NBRITU").Value = Format(drDATA("NBRITU"), "##0.00")
        ' "0000/00/00" inserts slashes between the digit groups of an eight-digit number, so
        ' 12345678 prints as "1234/56/78"; a shorter number is zero-filled on the left first.
        Me.Fields("NBSDATE").Value = Format(drDATA("NBSDATE"), "0000/00/00")
        Me.Fields("NBEDATE").Value = Format(drDATA("NBEDATE"), "0000/00/00")
        Me.Fields("NKUBN1").Value = Format(drDATA("NKUBN1"), "0")
        Me.Fields("NKUBN2").Value = Format(drDATA("NKUBN2"), "0")
        ' "##0" keeps at least one digit, so 5 prints as "5".
        Me.Fields("ZONE").Value = Format(drDATA("ZONE"), "##0")
        Me.Fields("MENKUBN").Value = Format(drDATA("MENKUBN"), "##0")

        ' The index moves on only after all fields are filled, so the next call reads the next
        ' row. Setting EOF to False tells the engine that this record is ready to print.
        mintI = mintI + 1
        eArgs.EOF = False

    End Sub

    Private Sub PageFooter_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.Format

    End Sub

    ''' <summary>
    ''' Builds the bookmark from the texts the detail labels hold for the line being formatted. For
    ''' group "12" named "A" and code "305" named "B", the text is "(12)A\(305)B". The backslash
    ''' splits the entry into two levels, so lines that share a group nest under one group entry.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        Detail.AddBookmark("(" + lblGRUP.Text() + ")" + lblGRUPNm.Text() + "\(" + lblCD.Text() + ")" + lblNM1.Text())
        ' mintDetailNo starts at 1, so the first row is plain and every second row is grey. The counter is
        ' never reset, so the banding runs on across page and group breaks rather than restarting.
        If mintDetailNo Mod 2 = 0 Then
            Detail.BackColor = Color.Gainsboro
        Else
            Detail.BackColor = Color.Empty
        End If
        mintDetailNo += 1
    End Sub

End Class
