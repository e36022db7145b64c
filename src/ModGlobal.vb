''' <summary>
''' Program-wide values: the settings copies, the shared objects, the screen definition arrays and
''' the two result tables.
''' </summary>
Public Module ModGlobal

    ''' <summary>
    ''' Also starts mFrmRptPrint's window title.
    ''' </summary>
    Public Const gstrPGMID As String = "SK5108"

    '初期設定値
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String = ""
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String = ""
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String = ""
    Public gstrIniCSV_READ_PATH As String = ""
    Public gstrIniCSV_READ_PATHLast As String = ""
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String = ""
    Public gstrIniCSV_WRITE_PATHLast As String = ""
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String = ""
    Public gstrIniPDF_PATH As String = ""
    Public gstrIniLOG_PATH As String = ""
    Public gstrIniLOG As String = ""
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    ''' <summary>
    ''' The printer mFrmRptPrint falls back to when gstrPrinterNm is empty.
    ''' </summary>
    Public gstrIniプリンター As String = ""
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer

    Public gstrAPL_PATH As String = ""
    Public gstrVER As String = ""
    ''' <summary>
    ''' mFrmRptPrint puts this after gstrPGMID in its window title.
    ''' </summary>
    Public gHeaderTitle As String = ""
    ''' <summary>
    ''' When not empty, mFrmRptPrint prints here instead of gstrIniプリンター.
    ''' </summary>
    Public gstrPrinterNm As String = ""
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gint処理タイプ As Integer
    Public gbln表示完了 As Boolean
    ''' <summary>1 preview, 2 print, 3 PDF.</summary>
    Public gintPrintType As Integer
    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer
    Public gintMax As Integer
    Public gintDateSA As Integer
    Public gintHINKUBN As Integer
    Public gintBUMON As Integer
    Public gintGROUP As Integer

    Public gdtbMain As New DataTable
    Public gdtbTotal As New DataTable

    'ファンクションキー色
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.PaleTurquoise
    Public gcolFＣＳＶ As Color = Color.Black

    ''' <summary>
    ''' Created but not opened; the aggregation form uses the connection its caller puts in its own
    ''' gcnnMate.
    ''' </summary>
    Public mcnnMate As New Npgsql.NpgsqlConnection
    ''' <summary>The function panel the report reports its progress to: the range dialog's CntFP.</summary>
    Public gcntFP As CntFP

    Public gobjCommDB As New ClsCommDB
    Public gobjTenpo As New ClsMaster("tenpo")
    Public gobjBumon As New ClsMaster("bumon")
    Public gobjTanto As New ClsMaster("tanto")
    Public gobjMaker As New ClsMaster("maker")
    Public gobjSName As New ClsMaster("sname")
    Public gobjHinban As New ClsMasterBase
    Public gobjKikak As New ClsMasterBase
    Public gobjSystm As New ClsSystm
    Public gobj日付管理 As New Cls日付管理
    Public gFrmMs_Get As New FrmMs_Get
    ''' <summary>
    ''' One instance serves the whole program. A dialog closed with Close is hidden, not disposed,
    ''' so its parameters and result outlive each ShowDialog until subPara_new resets them.
    ''' </summary>
    Public gFrm集計明細 As New Frm集計明細
    Public gFrmプリント範囲 As New Frmプリント範囲

    Public Structure udt項目Data
        Public mstrName As String
        Public mintFlag As Integer
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        Public mintIndex As Integer
        Public mintTabStop As Integer
        Public mintHome As Integer
        Public mintOrder As Integer
        Public mintNoteFlag As Integer
        Public mstrNoteContents As String
        Public mintToTxtFlag As Integer
        Public mstrInitFrom As String
        Public mstrInitTo As String
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        Public mstrMemo1 As String
        Public mstrMemo2 As String
    End Structure

    ''' <summary>A check box or radio group: the group and eight boxes.</summary>
    Public Structure udtボックス項目Data
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX As Integer
        Public mintLocationY As Integer
        Public mintSizeWidth As Integer
        Public mintSizeHeight As Integer
        Public mblnchkNm1Flag As Boolean
        Public mintchkNm1_X As Integer
        Public mintchkNm1_Y As Integer
        Public mstrchkNm1 As String
        Public mblnchkNm2Flag As Boolean
        Public mintchkNm2_X As Integer
        Public mintchkNm2_Y As Integer
        Public mstrchkNm2 As String
        Public mblnchkNm3Flag As Boolean
        Public mintchkNm3_X As Integer
        Public mintchkNm3_Y As Integer
        Public mstrchkNm3 As String
        Public mblnchkNm4Flag As Boolean
        Public mintchkNm4_X As Integer
        Public mintchkNm4_Y As Integer
        Public mstrchkNm4 As String
        Public mblnchkNm5Flag As Boolean
        Public mintchkNm5_X As Integer
        Public mintchkNm5_Y As Integer
        Public mstrchkNm5 As String
        Public mblnchkNm6Flag As Boolean
        Public mintchkNm6_X As Integer
        Public mintchkNm6_Y As Integer
        Public mstrchkNm6 As String
        Public mblnchkNm7Flag As Boolean
        Public mintchkNm7_X As Integer
        Public mintchkNm7_Y As Integer
        Public mstrchkNm7 As String
        Public mblnchkNm8Flag As Boolean
        Public mintchkNm8_X As Integer
        Public mintchkNm8_Y As Integer
        Public mstrchkNm8 As String
    End Structure

    Public Structure udt帳票ヘッダー項目Data
        Public mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5 As String
        Public mstrHeaderNm6, mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10 As String
        Public mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15 As String
        Public mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20 As String
        Public mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25 As String
        Public mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure

    Public Structure udtCommandData
        Public mstrConnand As String
    End Structure

    ''' <summary>
    ''' VB array bounds are upper indexes, so this holds 24 items, 0 to 23.
    ''' </summary>
    Public gudt項目Data(23) As udt項目Data
    ''' <summary>
    ''' Three check box groups here and four radio groups below.
    ''' </summary>
    Public gudtチェックボックス項目Data(2) As udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As udtボックス項目Data
    ''' <summary>
    ''' Five header sets of 30 names each.
    ''' </summary>
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data
    ''' <summary>
    ''' Six entries, 0 to 5.
    ''' </summary>
    Public gudtCommandData(5) As udtCommandData

    ''' <summary>The 品区分 name of a code from the name master; "" when it has no row.</summary>
    Public Function gFncHINKUBN_NM_GET(ByVal intCd As Integer) As String
        ' Every call goes through the one shared gobjSName object.
        Return gobjSName.Fnc名称取得(intCd)
    End Function

    ''' <summary>The department name of a code; "" when it has no row.</summary>
    Public Function gFnc部門名称取得(ByVal intCd As Integer) As String
        ' Every call goes through the one shared gobjBumon object.
        Return gobjBumon.Fnc名称取得(intCd)
    End Function

End Module
