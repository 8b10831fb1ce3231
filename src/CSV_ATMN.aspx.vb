Imports System.Configuration
Imports System.IO
Imports System.Web
Imports System.Web.UI

''' <summary>
''' Screen for moving 地単 data in and out as an LZH archive of CSV files. Output exports the CSVs
''' under WorkPath, packs them with LHA32.EXE and offers the archive for download. Input saves an
''' uploaded archive, unpacks it and imports each CSV inside one database transaction. Each step
''' runs on its own postback, and the steps are chained through the hidden fields 確認番号 and 処理 and
''' the session keys NFDMENU1 and 単FMENU1_FILE.
''' </summary>
Public Class CSV_ATMN
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Re-entry guard: while True, 入出1_CheckedChanged and 入出2_CheckedChanged return at once. Each
    ''' method here that raises it sets it back to False before it returns.
    ''' </summary>
    Dim SKIP_FLG As Boolean = False

    ''' <summary>
    ''' These page fields live for one request only, because ASP.NET builds a new page object for
    ''' each request. Page_Load fills them from the session only on the first GET, so on postbacks
    ''' they hold their initial values. Later steps read hidden fields such as userid, TCD_SV and
    ''' HCD_SV instead.
    ''' </summary>
    Dim guserid As String = "" 'ログインしているﾕｰｻﾞｰＩＤ
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer = 0
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer = 0
    Dim gﾈﾝｹﾞﾂ As Date = New Date
    Dim gﾈﾝﾄﾞ As Date = New Date
    Dim gｽｳﾁ1 As Integer = 0
    Dim gｽｳﾁ16 As Integer = 0   'ＫＮｻｰﾊﾞG提示
    Dim gｽｳﾁ18 As Integer = 0
    Dim gdiv As Integer = 0
    Dim gmenu As String = ""

    Dim gikbn1 As Integer = 0       '保険者区分(1:政管,2:組合)
    Dim gikbn2 As Integer = 0       '市区町村国保区分(1:町村,2:特別区)
    Dim gikbn3 As Integer = 0       '予備１
    Dim gskbn1 As String = ""       '編集区分(1:６年編集)
    Dim gskbn2 As String = ""       '編集区分(2:再編集)
    Dim gskbn3 As String = ""       '編集区分(3:内訳再編集)

    Dim gchkkey As String = "" 'キー
    Dim gupdchk(8) As String

    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct

    'ファイル
    Private Structure tag_FILE
        ''' <summary>
        ''' One uploaded archive. PATH is the per-upload work folder and MOTO is the client's
        ''' original file name. FNAME is the saved name, which 入力市町村チェック starts with "/", so PATH
        ''' &amp; FNAME already forms the full file path.
        ''' </summary>
        Dim PATH As String      'フルパス
        Dim FNAME As String     'フアイル名
        Dim MOTO As String      'ファイル（元）
        ''' <summary>
        ''' Sets all three members to empty strings. Callers run it right after ReDim, so a fresh
        ''' element carries no Nothing strings.
        ''' </summary>
        Public Sub Initialize()
            PATH = ""
            FNAME = ""
            MOTO = ""
        End Sub
    End Structure
    ''' <summary>
    ''' Rebuilt on every request. Between requests the list travels only through
    ''' Session("単FMENU1_FILE"), which Page_Load, Button4_Click and 入力市町村 read to find or delete the
    ''' saved upload.
    ''' </summary>
    Dim UPFILE() As tag_FILE   'アップロードファイル

    '/* --------------------------------------------------------------
    '/*	Name		:	UNLHA32.DLL Error code define
    '/*	Function	:	dllで発生するエラーコード定数
    '/* --------------------------------------------------------------
    Private Const ERROR_DISK_SPACE As Long = 32773
    ''' <summary>
    ''' ErrorMessage_Unlha32 matches LHA32.EXE exit codes against these values. They start at 32773
    ''' and rise by one per code; the small codes 1 to 5 below form a separate group.
    ''' </summary>
    Private Const ERROR_READ_ONLY As Long = 32774
    Private Const ERROR_USER_SKIP As Long = 32775
    Private Const ERROR_UNKNOWN_TYPE As Long = 32776
    Private Const ERROR_METHOD As Long = 32777
    Private Const ERROR_PASSWORD_FILE As Long = 32778
    Private Const ERROR_VERSION As Long = 32779
    Private Const ERROR_FILE_CRC As Long = 32780
    Private Const ERROR_FILE_OPEN As Long = 32781
    Private Const ERROR_MORE_FRESH As Long = 32782
    Private Const ERROR_NOT_EXIST As Long = 32783
    Private Const ERROR_ALREADY_EXIST As Long = 32784
    Private Const ERROR_TOO_MANY_FILES As Long = 32785

    'ファイルが見つかりません
    Private Const ERROR_FILE_NOTFOUND As Long = 1
    'Unlha32.dllがインストールされていません
    Private Const ERROR_NOT_INSTALL As Long = 2
    'DLLが動作中
    Private Const ERROR_PROSESS_DOING As Long = 3
    '対応書庫ではありません
    Private Const ERROR_NOT_ARC As Long = 4
    'コマンド引数が正しくない
    Private Const ERROR_NOT_CMD As Long = 5

    ''' <summary>
    ''' Numbering resumes at 32786, directly after ERROR_TOO_MANY_FILES, so 32773 through 32845 form
    ''' one unbroken range.
    ''' </summary>
    Private Const ERROR_MAKEDIRECTORY As Long = 32786
    Private Const ERROR_CANNOT_WRITE As Long = 32787
    Private Const ERROR_HUFFMAN_CODE As Long = 32788
    Private Const ERROR_COMMENT_HEADER As Long = 32789
    Private Const ERROR_HEADER_CRC As Long = 32790
    Private Const ERROR_HEADER_BROKEN As Long = 32791
    Private Const ERROR_ARC_FILE_OPEN As Long = 32792
    Private Const ERROR_NOT_ARC_FILE As Long = 32793
    Private Const ERROR_CANNOT_READ As Long = 32794
    Private Const ERROR_FILE_STYLE As Long = 32795
    Private Const ERROR_COMMAND_NAME As Long = 32796
    Private Const ERROR_MORE_HEAP_MEMORY As Long = 32797
    Private Const ERROR_ENOUGH_MEMORY As Long = 32798
    Private Const ERROR_ALREADY_RUNNING As Long = 32799
    Private Const ERROR_USER_CANCEL As Long = 32800
    Private Const ERROR_HARC_ISNOT_OPENED As Long = 32801
    Private Const ERROR_NOT_SEARCH_MODE As Long = 32802
    Private Const ERROR_NOT_SUPPORT As Long = 32803
    Private Const ERROR_TIME_STAMP As Long = 32804
    Private Const ERROR_TMP_OPEN As Long = 32805
    Private Const ERROR_LONG_FILE_NAME As Long = 32806
    Private Const ERROR_ARC_READ_ONLY As Long = 32807
    Private Const ERROR_SAME_NAME_FILE As Long = 32808
    Private Const ERROR_NOT_FIND_ARC_FILE As Long = 32809
    Private Const ERROR_RESPONSE_READ As Long = 32810
    Private Const ERROR_NOT_FILENAME As Long = 32811
    Private Const ERROR_TMP_COPY As Long = 32812
    Private Const ERROR_EOF As Long = 32813
    Private Const ERROR_ADD_TO_LARC As Long = 32814
    Private Const ERROR_TMP_BACK_SPACE As Long = 32815
    Private Const ERROR_SHARING As Long = 32816
    Private Const ERROR_NOT_FIND_FILE As Long = 32817
    Private Const ERROR_LOG_FILE As Long = 32818
    Private Const ERROR_NO_DEVICE As Long = 32819
    Private Const ERROR_GET_ATTRIBUTES As Long = 32820
    Private Const ERROR_SET_ATTRIBUTES As Long = 32821
    Private Const ERROR_GET_INFORMATION As Long = 32822
    Private Const ERROR_GET_POINT As Long = 32823
    Private Const ERROR_SET_POINT As Long = 32824
    Private Const ERROR_CONVERT_TIME As Long = 32825
    Private Const ERROR_GET_TIME As Long = 32826
    Private Const ERROR_SET_TIME As Long = 32827
    Private Const ERROR_CLOSE_FILE As Long = 32828
    Private Const ERROR_HEAP_MEMORY As Long = 32829
    Private Const ERROR_HANDLE As Long = 32830
    Private Const ERROR_TIME_STAMP_RANGE As Long = 32831
    Private Const ERROR_MAKE_ARCHIVE As Long = 32832
    Private Const ERROR_NOT_CONFIRM_NAME As Long = 32833
    Private Const ERROR_UNEXPECTED_EOF As Long = 32834
    Private Const ERROR_INVALID_END_MARK As Long = 32835
    Private Const ERROR_INVOLVED_LZH As Long = 32836
    Private Const ERROR_NO_END_MARK As Long = 32837
    Private Const ERROR_HDR_INVALID_SIZE As Long = 32838
    Private Const ERROR_UNKNOWN_LEVEL As Long = 32839
    Private Const ERROR_BROKEN_DATA As Long = 32840
    Private Const ERROR_INVALID_PATH As Long = 32841
    Private Const ERROR_TOO_BIG As Long = 32842
    Private Const ERROR_EXECUTABLE_FILE As Long = 32843
    Private Const ERROR_INVALID_VALUE As Long = 32844
    Private Const ERROR_HDR_EXPLOIT As Long = 32845

    ''' <summary>
    ''' Turns an LHA32.EXE exit code into the Japanese text shown in MSG_STR. Several codes have no
    ''' Case here: ERROR_METHOD, ERROR_PASSWORD_FILE, ERROR_VERSION, ERROR_TOO_MANY_FILES and
    ''' ERROR_COMMENT_HEADER. These, and any value outside the table, fall to Case Else and yield
    ''' the generic unregistered-error text. The method is Shared and reads no page state.
    ''' </summary>
    Public Shared Function ErrorMessage_Unlha32(ByVal errCode As Long) As String
        Dim sMsg As String
        Select Case errCode
            ' Zero is the success code; 出力市町村 calls this only after seeing a non-zero exit code.
            Case 0
                '正常終了
                sMsg = "正常に処理が終了しました。"
            Case ERROR_FILE_NOTFOUND
                sMsg = "'ファイルが見つかりません"
            Case ERROR_NOT_INSTALL
                sMsg = "Unlha32.dllがインストールされていません"
            Case ERROR_PROSESS_DOING
                sMsg = "DLLが動作中"
            Case ERROR_NOT_ARC
                sMsg = "対応書庫ではありません"
            Case ERROR_NOT_CMD
                sMsg = "コマンド引数が正しくない"
            Case ERROR_DISK_SPACE
                sMsg = "ディスクの空き容量が足りません。"
            Case ERROR_READ_ONLY
                sMsg = "読込専用の同名ファイルが存在しています。"
            Case ERROR_USER_SKIP
                sMsg = "ユーザによりディレクトリ作成がキャンセルされました。"
            Case ERROR_UNKNOWN_TYPE
                sMsg = "特殊属性のファイルへ上書きできませんでした。"
            Case ERROR_FILE_CRC
                sMsg = "ファイルのCRCが書庫の情報と異なっています。"
            Case ERROR_FILE_OPEN
                sMsg = "ファイルの内部的なオープンエラーです。"
            Case ERROR_MORE_FRESH
                sMsg = "展開先に同名のファイルが存在しています。"
            Case ERROR_NOT_EXIST
                sMsg = "ファイルが展開先に存在しません｡"
            Case ERROR_ALREADY_EXIST
                sMsg = "同名のファイルが展開先に既に存在しています｡"
            Case ERROR_MAKEDIRECTORY
                sMsg = "ディレクトリの作成に失敗しました｡"
            Case ERROR_CANNOT_WRITE
                sMsg = "ファイルの書き込みに失敗しました。"
            Case ERROR_HUFFMAN_CODE
                sMsg = "書庫が壊れています｡"
            Case ERROR_HEADER_CRC
                sMsg = "ヘッダのCRCが一致しません。"
            Case ERROR_HEADER_BROKEN
                sMsg = "書庫のヘッダが破損しています｡"
            Case ERROR_ARC_FILE_OPEN
                sMsg = "書庫のオープンに失敗しました。"
            Case ERROR_NOT_ARC_FILE
                sMsg = "書庫が指定されていません。"
            Case ERROR_CANNOT_READ
                sMsg = "ファイルの読み込みに失敗しました。"
            Case ERROR_FILE_STYLE
                sMsg = "このファイルはLZH書庫ではありません。"
            Case ERROR_COMMAND_NAME
                sMsg = "コマンドに誤りがあります。"
            Case ERROR_MORE_HEAP_MEMORY
                sMsg = "作業メモリを確保できませんでした。"
            Case ERROR_ENOUGH_MEMORY
                sMsg = "処理結果のバッファを確保できませんでした。"
            Case ERROR_ALREADY_RUNNING
                sMsg = "UNLHA32.DLL が既に動作中です。"
            Case ERROR_USER_CANCEL
                sMsg = "ユーザにより、処理がキャンセルされました。"
            Case ERROR_HARC_ISNOT_OPENED
                sMsg = "HARCハンドルが不正です。"
            Case ERROR_NOT_SEARCH_MODE
                sMsg = "書庫の検索に失敗しました。"
            Case ERROR_NOT_SUPPORT
                sMsg = "サポートされていないAPIです。"
            Case ERROR_TIME_STAMP
                sMsg = "日時指定に誤りがあります。"
            Case ERROR_TMP_OPEN
                sMsg = "作業ファイルが開けません。"
            Case ERROR_LONG_FILE_NAME
                sMsg = "パス名が長すぎます。"
            Case ERROR_ARC_READ_ONLY
                sMsg = "読込専用の書庫です。"
            Case ERROR_SAME_NAME_FILE
                sMsg = "書庫に同じ名前のファイルが存在しています。"
            Case ERROR_NOT_FIND_ARC_FILE
                sMsg = "指定された書庫ファイルが見つかりません。"
            Case ERROR_RESPONSE_READ
                sMsg = "レスポンスファイルからの読込に失敗しました。"
            Case ERROR_NOT_FILENAME
                sMsg = "ファイルが指定されていません｡"
            Case ERROR_TMP_COPY
                sMsg = "作業用書庫へコピーできません。"
            Case ERROR_EOF
                sMsg = "予期しない箇所でファイルの終わりが検知されたました｡"
            Case ERROR_ADD_TO_LARC
                sMsg = "この書庫は操作できません。"
            Case ERROR_TMP_BACK_SPACE
                sMsg = "作業中にディスクの空き容量がなくなりました。"
            Case ERROR_SHARING
                sMsg = "ファイルの共有エラーが発生しました。"
            Case ERROR_NOT_FIND_FILE
                sMsg = "ファイルが見当たりません。"
            Case ERROR_LOG_FILE
                sMsg = "ログファイルへの書き込みに失敗しました｡"
            Case ERROR_NO_DEVICE
                sMsg = "デバイス(ドライブ) にアクセスできません。"
            Case ERROR_GET_ATTRIBUTES
                sMsg = "ファイルの属性取得に失敗しました｡"
            Case ERROR_SET_ATTRIBUTES
                sMsg = "ファイルの属性変更に失敗しました。"
            Case ERROR_GET_INFORMATION
                sMsg = "ファイルの情報取得に失敗しました。"
            ' ERROR_GET_POINT and ERROR_SET_POINT share one message, so the text alone does not
            ' tell them apart.
            Case ERROR_GET_POINT
                sMsg = "ファイル操作に失敗しました。"
            Case ERROR_SET_POINT
                sMsg = "ファイル操作に失敗しました。"
            Case ERROR_CONVERT_TIME
                sMsg = "タイムスタンプの変換に失敗しました。"
            Case ERROR_GET_TIME
                sMsg = "タイムスタンプの取得に失敗しました。"
            Case ERROR_SET_TIME
                sMsg = "タイムスタンプの設定に失敗しました。"
            Case ERROR_CLOSE_FILE
                sMsg = "ファイルをクローズできませんでした。"
            Case ERROR_HEAP_MEMORY
                sMsg = "ヒープメモリの解放に失敗しました。"
            Case ERROR_HANDLE
                sMsg = "FindClose の呼び出しに失敗しました｡"
            Case ERROR_TIME_STAMP_RANGE
                sMsg = "タイムスタンプが不正です。"
            Case ERROR_MAKE_ARCHIVE
                sMsg = "書庫が正常に作成できませんでした。"
            Case ERROR_NOT_CONFIRM_NAME
                sMsg = "パス名が正しく記録できませんでした。"
            Case ERROR_UNEXPECTED_EOF
                sMsg = "ヘッダ読み込みに失敗しました｡"
            Case ERROR_INVALID_END_MARK
                sMsg = "不正な終了情報が書庫のエンドマークとして記録されています。"
            Case ERROR_INVOLVED_LZH
                sMsg = "他の書庫に格納されている LZH書庫です。"
            Case ERROR_NO_END_MARK
                sMsg = "必要な終了情報が書庫のエンドマークとして記録されていません。"
            Case ERROR_HDR_INVALID_SIZE
                sMsg = "不正なヘッダサイズです。"
            Case ERROR_UNKNOWN_LEVEL
                sMsg = "unlha32.DLL で扱えないヘッダ形式です。"
            Case ERROR_BROKEN_DATA
                sMsg = " 格納ファイルが壊れています。"
            Case ERROR_INVALID_PATH
                sMsg = "パスが基準ディレクトリやルートディレクトリを越えています。"
            Case ERROR_TOO_BIG
                sMsg = "ファイルサイズが大きすぎます。"
            Case ERROR_EXECUTABLE_FILE
                sMsg = "この拡張子は抑止されています。"
            Case ERROR_INVALID_VALUE
                sMsg = "パラメータの整合性がとれません。"
            Case ERROR_HDR_EXPLOIT
                sMsg = "不正なヘッダが見つかりました。"
            Case Else
                sMsg = "登録されていないエラーが発生しました。"
        End Select
        Return sMsg
    End Function

    ''' <summary>
    ''' Runs only on the first GET; postbacks skip all of it. Without a Param entry the user is sent
    ''' to the login page with mode=timeout. Response.Redirect with one argument ends the response,
    ''' so the copy from pm below runs only when the session holds the entry.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If (IsPostBack = False) Then
            ' ''ログイン情報取得
            If Session("Param") Is Nothing Then
                Response.Redirect("../KLKYO/login.aspx?mode=timeout")
            Else
                pm = CType(Session("Param"), ClsCommon.Param_Struct)
            End If
            ' Copies the login parameters into page fields. MIENAI_SET_FIRST then pushes them into
            ' controls and hidden fields, where later postbacks can still read them.
            guserid = pm.guserid
            gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
            gdiv = pm.gdiv
            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            gmenu = pm.gmenu
            gikbn1 = pm.gikbn1  '保険者区分(1:政管,2:組合)
            gikbn2 = pm.gikbn2  '市区町村国保区分(1:町村,2:特別区)
            gikbn3 = pm.gikbn3  '予備１
            gskbn1 = pm.gskbn1  '編集区分(1:６年編集)
            gskbn2 = pm.gskbn2  '編集区分(2:再編集)
            gskbn3 = pm.gskbn3  '編集区分(3:内訳再編集)
            ' ｽｳﾁ16 and ｽｳﾁ18 receive the same values as gikbn1 and gikbn2. They reach the client
            ' through the hidden fields of the same names.
            gｽｳﾁ16 = pm.gikbn1
            gｽｳﾁ18 = pm.gikbn2
            Call MIENAI_SET_FIRST()

            ' A pending NET読選 flag is consumed once: it is removed and 処理 becomes 読込処理, so the
            ' next Button3 postback runs 入力市町村. Otherwise, any archive left in the session from an
            ' earlier unfinished upload is deleted from disk and its entry dropped, so a fresh
            ' visit never starts with a stale upload.
            If Not (Session("NET読選") Is Nothing) Then
                Session.Remove("NET読選")
                処理.Value = "読込処理"
            ElseIf Not (Session("単FMENU1_FILE") Is Nothing) Then
                UPFILE = Session("単FMENU1_FILE")
                If Not (UPFILE Is Nothing) Then
                    ' Files that are already gone are skipped through File.Exists, so an earlier
                    ' partial cleanup does not raise an exception here.
                    For a As Integer = 0 To UPFILE.Length - 1
                        If System.IO.File.Exists(UPFILE(a).PATH & "\" & UPFILE(a).FNAME) = True Then
                            '削除
                            System.IO.File.Delete(UPFILE(a).PATH & "\" & UPFILE(a).FNAME)
                        End If
                    Next
                End If
                Session.Remove("単FMENU1_FILE")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the controls on first load. 運用 is set to "1" just below, so every 運用 test in this
    ''' method takes its first branch: the municipal upload control is shown, 入出1 (output) is
    ''' preselected and HCD is filled. Any saved screen state is restored near the end and overrides
    ''' these defaults.
    ''' </summary>
    Private Sub MIENAI_SET_FIRST()
        '初期値を設定
        bodyid.Style("background-color") = "#F0F8F1"

        運用.Value = "1"
        ﾈｯﾄ選択.Value = cm.Refer("運用環境", "NETSELECT", "", "")
        NETREPORT.Value = cm.Refer("運用環境", "NETREPORT", "", "")
        NETWORK.Value = cm.Refer("運用環境", "NETWORK", "", "")
        TNAME.ReadOnly = True
        HNAME.ReadOnly = True

        If 運用.Value = "1" Then
            FileUp市.Visible = True
            FileUp県.Visible = False
        Else
            FileUp市.Visible = False
            FileUp県.Visible = True
        End If
        開始年度.Attributes.Add("onfocus", "this.select();")
        開始年度.Focus()
        userid.Value = guserid
        menu.Value = gmenu
        ' ''KLSにわたす値を設定
        ｽｳﾁ16.Value = gｽｳﾁ16
        ｽｳﾁ18.Value = gｽｳﾁ18
        TCD_SV.Value = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        HCD_SV.Value = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ


        年度.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyy")) & "年度"
        開始年度.Text = gﾈﾝﾄﾞ.ToString("yyyy")

        ' Codes are zero-padded for display and for the lookup filters. For example, prefecture 5
        ' becomes "05" and insurer 12 becomes "012", giving the filter text "TCD = 05 AND HCD =
        ' 012".
        TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
        TNAME.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
        If 運用.Value = "1" Then
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNAME.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " AND HCD = " & HCD.Text, "")
        End If

        ' Raised before the radio buttons are set. HOUKOKU_CHK, called just below, returns with
        ' SKIP_FLG False, so the flag is already down when MIENAI_LOAD runs.
        SKIP_FLG = True
        If 運用.Value = "1" Then
            入出1.Checked = True
            入出2.Checked = False
        End If
        If 運用.Value = "2" Or 運用.Value = "3" Then
            入出1.Checked = False
            入出2.Checked = True
        End If
        HOUKOKU_CHK() '報告書なしの表示
        ' MIENAI_LOAD must run after 入出1 and 入出2 are set, because it reads them to decide whether
        ' HCD is filled.
        If Not (Session("NFDMENU1") Is Nothing) Then
            MIENAI_LOAD()
        End If
        SKIP_FLG = False

        ' Called after the restore, so 処理1 reflects the final radio state, including a restored
        ' one.
        MES_DSP()

    End Sub
    ''' <summary>
    ''' Snapshots the screen into a Param_Struct under Session("NFDMENU1"), replacing any earlier
    ''' snapshot; MIENAI_LOAD restores it on a later first load. HCD is taken from the hidden HCD_SV
    ''' rather than the HCD textbox, so the stored code is unpadded, such as "12".
    ''' </summary>
    Private Sub MIENAI_SAVE()
        Dim p As New Param_Struct
        p.pUserId = userid.Value
        p.p年度 = 年度.Text
        p.pTCD = TCD.Text
        p.pTNAME = TNAME.Text
        p.pHCD = HCD_SV.Value
        p.pHNAME = HNAME.Text
        p.p処理1 = 処理1.Text
        p.p開始年度 = 開始年度.Text
        p.p入出1 = 入出1.Checked
        p.p入出2 = 入出2.Checked
        p.pNETREPORT = NETREPORT.Value
        p.pNETWORK = NETWORK.Value
        If Not (Session("NFDMENU1") Is Nothing) Then Session.Remove("NFDMENU1")
        Session.Add("NFDMENU1", p)

    End Sub
    ''' <summary>
    ''' Restores the snapshot from MIENAI_SAVE and then removes it, so it applies to one page load
    ''' only. HCD is filled only if 入出1 was already checked on entry, which comes from the defaults
    ''' set before this call. Integer.Parse requires pHCD to be an integer string: "12" becomes
    ''' "012", while an empty or non-numeric value throws. The saved 入出 states are applied only
    ''' after that choice.
    ''' </summary>
    Private Sub MIENAI_LOAD()
        Dim p As New Param_Struct
        p = CType(Session("NFDMENU1"), Param_Struct)
        userid.Value = p.pUserId
        年度.Text = p.p年度
        TCD.Text = p.pTCD
        TNAME.Text = p.pTNAME
        If 入出1.Checked = True Then
            HCD.Text = Integer.Parse(p.pHCD).ToString("000")
        ElseIf 入出2.Checked = True Then
            HCD.Text = String.Empty
        End If
        HNAME.Text = p.pHNAME
        処理1.Text = p.p処理1
        開始年度.Text = p.p開始年度
        入出1.Checked = p.p入出1
        入出2.Checked = p.p入出2
        NETREPORT.Value = p.pNETREPORT
        NETWORK.Value = p.pNETWORK
        ' TCD_SV and HCD_SV are refreshed from the snapshot, so later postbacks see the restored
        ' codes.
        TCD_SV.Value = p.pTCD
        HCD_SV.Value = p.pHCD
        If Not (Session("NFDMENU1") Is Nothing) Then Session.Remove("NFDMENU1")


    End Sub

    ''' <summary>
    ''' Sets the guidance text in 処理1 from the radio state. Output takes precedence when both are
    ''' checked; when neither is checked, 処理1 keeps its previous text.
    ''' </summary>
    Private Sub MES_DSP()
        Dim s入力 As String = ""
        Dim s出力 As String = ""

        If 入出1.Checked Then
            s出力 = "地単データの出力処理を行います。"
        End If
        If 入出2.Checked Then
            s入力 = "地単データの入力処理を行います。"
        End If
        If s出力 <> "" Then
            処理1.Text = s出力
        ElseIf s入力 <> "" Then
            処理1.Text = s入力
        End If
    End Sub

    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click
        Response.Redirect("補助MENU.aspx")
    End Sub

    ''' <summary>
    ''' Only raises and then lowers SKIP_FLG, so it always returns with the flag False. A caller
    ''' that raised the guard before calling it finds the guard lowered afterwards.
    ''' </summary>
    Private Sub HOUKOKU_CHK()

        '報告書チェックボックスのイベント停止
        SKIP_FLG = True

        SKIP_FLG = False

    End Sub

    ''' <summary>
    ''' Postback handler for the output radio button. Unless the guard is up, it refreshes 処理1
    ''' through MES_DSP so the guidance matches the new choice.
    ''' </summary>
    Protected Sub 入出1_CheckedChanged(sender As Object, e As EventArgs) Handles 入出1.CheckedChanged

        If SKIP_FLG = True Then Exit Sub
        SKIP_FLG = True
        HOUKOKU_CHK() '報告書なしの表示
        MES_DSP()
        SKIP_FLG = False

    End Sub

    ''' <summary>
    ''' Same steps as 入出1_CheckedChanged, run for the input radio button.
    ''' </summary>
    Protected Sub 入出2_CheckedChanged(sender As Object, e As EventArgs) Handles 入出2.CheckedChanged

        If SKIP_FLG = True Then Exit Sub
        SKIP_FLG = True

        HOUKOKU_CHK() '報告書なしの表示
        MES_DSP()
        SKIP_FLG = False

    End Sub
    ''' <summary>
    ''' Main action button. It validates the year in 開始年度, then starts one of two confirmation
    ''' chains. Output goes through 出力チェック and then 出力チェック2 with 確認番号 11. Input saves the upload
    ''' through 入力市町村チェック and asks for confirmation with 確認番号 2. The user's answer comes back
    ''' through 確認処理.
    ''' </summary>
    Protected Sub Button1_Click(sender As Object, e As EventArgs) Handles 事業年報保険者.Click
        ' '' 出力処理をクリックした時
        Dim w開始年度 As String = 開始年度.Text & "/01/01"

        ' Resets the upload list to one empty element for this request; the input branch rebuilds
        ' it in 入力市町村チェック.
        ReDim UPFILE(0)
        UPFILE(0).Initialize()
        'データチェック
        If 開始年度.Text = "" Then
            MSG_STR.Value = "処理年度が未入力です。"
            MSG_KBN.Value = "1"
            開始年度.Focus()
            Exit Sub
        End If
        If IsDate(w開始年度) = False Then
            MSG_STR.Value = "年度に誤りがあります。"
            MSG_KBN.Value = "1"
            開始年度.Focus()
            Exit Sub
        End If

        If 入出1.Checked Then
            If 出力チェック() Then
                '出力処理
                確認番号.Value = 11
                Call 出力チェック2()
            End If
        Else
            If 入力市町村チェック() Then
                確認MES1.Text = "　　　　　　地単データの入力処理を行います。"
                確認MES2.Text = ""
                確認番号.Value = 2
                確認YesNo.Show()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Executor driven by the hidden field 処理, usually posted after a confirmation. The download
    ''' block comes first, so a successful 出力市町村 sets 処理 to ダウンロード and exits, and the archive is
    ''' sent on the next Button3 postback rather than this one. 読込処理 runs 入力市町村. Any other value, or
    ''' a failed export, ends with 処理 cleared.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If 処理.Value = "ダウンロード" Then
            Dim fname As String
            Dim fpath As String
            処理.Value = ""
            fname = DWNAME.Value
            fpath = DWPATH.Value
            'クリアー
            Try
                DWNAME.Value = ""
                DWPATH.Value = ""
                ' A path that resolves outside WorkPath is dropped through Exit Try, with no
                ' message and no file sent.
                If Not IsInWorkPath(fpath) Then Exit Try
                Dim MyResponse As HttpResponse = System.Web.HttpContext.Current.Response

                ' The buffered page output is discarded and replaced by the file. The octet-stream
                ' type makes the browser download it, and the name is URL-encoded for the
                ' Content-Disposition header. SuppressContent after Flush stops the page markup
                ' from being appended after the file bytes.
                MyResponse.Clear()
                MyResponse.Buffer = True
                MyResponse.ContentType = "application/octet-stream"
                MyResponse.ContentEncoding = System.Text.Encoding.GetEncoding("shift_jis")
                MyResponse.AddHeader("content-disposition", "attachment; filename=" & HttpUtility.UrlEncode(fname))

                MyResponse.TransmitFile(fpath)
                MyResponse.Flush()
                MyResponse.SuppressContent = True

            Catch teae As System.Threading.ThreadAbortException
                '' 中断例外を無視する
            Catch ex As Exception
                ' On any other failure, the headers and encoding are reset so the normal page can
                ' render again with the error shown in MSG_STR.
                System.Web.HttpContext.Current.Response.ClearHeaders()
                System.Web.HttpContext.Current.Response.ContentEncoding = System.Text.Encoding.UTF8
                MSG_STR.Value = "ERR:" & ex.Message
                MSG_KBN.Value = "1"
            End Try


        End If
        ' Runs the export. Success leaves 処理 as ダウンロード for the next postback; on failure, 出力市町村
        ' has already set the message.
        If 処理.Value = "出力市町村" Then
            If 出力市町村() Then
                実行中.Hide()
                処理.Value = "ダウンロード"
                Exit Sub
            Else
                実行中.Hide()
            End If
        End If
        If 処理.Value = "読込処理" Then
            処理.Value = ""

            Call 入力市町村()
            Exit Sub
        End If
        処理.Value = ""

    End Sub

    ''' <summary>
    ''' Returns True only when fpath resolves inside the WorkPath folder. Both paths go through
    ''' GetFullPath, so ".." segments are resolved first, and a separator is appended to the base.
    ''' With that separator, a sibling such as "C:\workother\x" does not match the base "C:\work".
    ''' An empty fpath gives False, and without a WorkPath setting the base becomes the root of the
    ''' current drive. The comparison ignores case.
    ''' </summary>
    Private Function IsInWorkPath(ByVal fpath As String) As Boolean
        If String.IsNullOrEmpty(fpath) Then Return False
        Dim basePath As String = ConfigurationManager.AppSettings("WorkPath")
        If String.IsNullOrEmpty(basePath) Then basePath = "\"
        Dim baseFull As String = System.IO.Path.GetFullPath(basePath).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
        Dim fileFull As String = System.IO.Path.GetFullPath(fpath)
        Return fileFull.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Handles the Yes answer of the 確認YesNo dialog according to 確認番号. 1 arms the export and 2 arms
    ''' the import by setting 処理 for Button3. 13 replaces the monthly warning with the final output
    ''' prompt, number 1. 12 continues with the monthly completion check. The tests are ordered so
    ''' that a value rewritten by the 13 branch is not picked up again in the same click.
    ''' </summary>
    Private Sub 確認処理(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click

        If 確認番号.Value = 1 Then
            処理.Value = "出力市町村"
        End If

        If 確認番号.Value = 2 Then
            処理.Value = "読込処理"
        End If

        If 確認番号.Value = 13 Then
            確認MES1.Text = "　　　　　　地単データの出力処理を行います。"
            確認MES2.Text = ""
            確認番号.Value = 1
            確認YesNo.Show()

        End If
        If 確認番号.Value = 12 Then
            出力チェック2()
        End If

    End Sub

    ''' <summary>
    ''' Cancel path: deletes every saved upload listed in Session("単FMENU1_FILE"), drops the entry
    ''' and clears YES処理, so an abandoned input leaves no archive on the server.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If Not (Session("単FMENU1_FILE") Is Nothing) Then
            UPFILE = Session("単FMENU1_FILE")
            If Not (UPFILE Is Nothing) Then
                For a As Integer = 0 To UPFILE.Length - 1
                    If System.IO.File.Exists(UPFILE(a).PATH & "\" & UPFILE(a).FNAME) = True Then
                        '削除
                        System.IO.File.Delete(UPFILE(a).PATH & "\" & UPFILE(a).FNAME)
                    End If
                Next
            End If
            Session.Remove("単FMENU1_FILE")
        End If
        YES処理.Value = ""
    End Sub

    ''' <summary>
    ''' Repeats the year checks of Button1_Click. It returns True only when 開始年度 is present and
    ''' forms a date with "/01/01". On failure it sets MSG_STR and MSG_KBN and moves focus to the
    ''' field.
    ''' </summary>
    Private Function 出力チェック() As Boolean
        Dim w開始年度 As String = ""

        出力チェック = False

        Dim w都道府県番号 As String = Val(TCD.Text).ToString("00")
        Dim w保険者番号 As String = Val(HCD.Text).ToString("000")

        w開始年度 = 開始年度.Text & "/01/01"

        'データチェック
        If 開始年度.Text = "" Then
            MSG_STR.Value = "処理年度が未入力です。"
            MSG_KBN.Value = "1"
            開始年度.Focus()
            出力チェック = False
            Exit Function
        End If
        If IsDate(w開始年度) = False Then
            MSG_STR.Value = "年度に誤りがあります。"
            MSG_KBN.Value = "1"
            開始年度.Focus()
            出力チェック = False
            Exit Function
        End If

        出力チェック = True

    End Function
    ''' <summary>
    ''' Completion checks before output, entered with 確認番号 11 or 12. With 11 it looks up the yearly
    ''' record (DIV 'N') for Y/01/01: a "0" flag shows a warning and sets 12; otherwise it sets 12
    ''' and calls itself. With 12 it scans the monthly records (DIV 'G'): any "0" sets 13 and warns,
    ''' otherwise it sets 1 and shows the final output prompt. The 12 block sits above the 11 block,
    ''' so the first call with 11 skips it and only the recursive call runs it.
    ''' </summary>
    Private Function 出力チェック2() As Boolean
        Dim w開始年度 As String = ""
        Dim wS6年度 As String = ""
        Dim i As Integer = 0

        w開始年度 = 開始年度.Text & "/01/01"
        wS6年度 = 開始年度.Text & "/06/01"

        ' ''月別
        If 確認番号.Value = 12 Then

            Dim a As Integer = 0
            ' a runs from 0 to 11 and adds a months to Y/06/01, so the scan covers June of year Y
            ' through May of year Y+1. It stops at the first month whose 完了F is "0".
            For a = 0 To 11 Step 1
                If (cm.Refer("地単状況F", "完了F", "TUKI='" & DateAdd("m", a, DateTime.Parse(wS6年度)) & "' AND TCD=" & TCD.Text & " AND HCD=" & HCD.Text & " AND DIV='G'", "")) = "0" Then
                    i = 1
                    Exit For
                End If
            Next

            If i = 1 Then
                確認MES1.Text = "　　　月次処理で完了していない月度が存在しますが、"
                確認MES2.Text = "　　　　　　　出力してもよろしいですか？"
                確認番号.Value = 13
                確認YesNo.Show()
            Else
                確認MES1.Text = "　　　　　　地単データの出力処理を行います。"
                確認MES2.Text = ""
                確認番号.Value = 1
                確認YesNo.Show()
            End If

        End If

        If 確認番号.Value = 11 Then

            If (cm.Refer("地単状況F", "完了F", "NENDO='" & w開始年度 & "' AND TCD=" & TCD.Text & " AND HCD=" & HCD.Text & " AND DIV='N'", "")) = "0" Then
                確認MES1.Text = "　　　　　　年次処理が完了していませんが、"
                確認MES2.Text = "　　　　　　　出力してもよろしいですか？"
                確認番号.Value = 12
                確認YesNo.Show()
            Else
                確認番号.Value = 12
                Call 出力チェック2()
            End If
        End If
        出力チェック2 = True
    End Function
    ''' <summary>
    ''' Builds the output archive in several steps. It creates a uniquely named folder under
    ''' WorkPath and writes each CSV through the exporter over one open connection. It stops with a
    ''' no-data message when CheckCount stays 0. Otherwise it packs the folder with LHA32.EXE into
    ''' titan_data.lzh, logs the run, and stores the archive name and path in DWNAME and DWPATH for
    ''' Button3. Returns True only when every step completes; each failure sets MSG_STR.
    ''' </summary>
    Private Function 出力市町村() As Boolean
        Dim w都道府県番号 As String = ""
        Dim w保険者番号 As String = ""
        Dim w開始年度 As String = ""
        Dim w実績年度開始 As String = ""
        Dim w実績年度終了 As String = ""

        Dim cn As New PelneniaTransferCsvExporter
        Dim cnOpen As Boolean = False
        Dim tn As Boolean = False

        出力市町村 = False

        w都道府県番号 = Val(TCD.Text).ToString("00")
        w保険者番号 = Val(HCD.Text).ToString("000")

        w開始年度 = 開始年度.Text & "/01/01"
        ' Results period for year Y: from "Y/06/01" to "Y+1/05/01", where DateAdd adds one year to
        ' Y/01/01. Only the AMST010 and AMST020 exports receive this period.
        w実績年度開始 = DateTime.Parse(w開始年度).ToString("yyyy") & "/06/01"
        w実績年度終了 = DateAdd(DateInterval.Year, 1, DateTime.Parse(w開始年度)).ToString("yyyy") & "/05/01"

        Dim ﾜｰｸﾊﾟｽ As String = ConfigurationManager.AppSettings("WorkPath")
        ' The folder name is OUT_, then the 2-digit prefecture and 3-digit insurer, then the date
        ' and a time down to milliseconds. For example, prefecture 5 and insurer 12 give
        ' OUT_05012_ followed by the timestamp, so runs started in different milliseconds get
        ' separate folders.
        Dim 作業ﾌｫﾙﾀﾞ As String = "OUT_" & w都道府県番号 & w保険者番号 & "_" & DateTime.Now.ToString("yyyyMMdd") & "_" & DateTime.Now.ToString("HHmmss") & System.DateTime.Now.Millisecond.ToString("000")
        Try
            '作業フォルダを作成
            System.IO.Directory.CreateDirectory(ﾜｰｸﾊﾟｽ & "\" & 作業ﾌｫﾙﾀﾞ)

            cn.Database.Connect("kokuho")
            cnOpen = True
            ' CheckCount is reset before the exports and read by the no-data test after all of
            ' them have run.
            cn.CheckCount = 0
            ' These paths mix "\" and "/"; Windows file APIs accept either separator.
            cn.AKICNTLOT(ﾜｰｸﾊﾟｽ & "/" & 作業ﾌｫﾙﾀﾞ & "/AKICNTL.CSV", w開始年度, w都道府県番号, w保険者番号)
            cn.AKI0010OT(ﾜｰｸﾊﾟｽ & "/" & 作業ﾌｫﾙﾀﾞ & "/AKI0010.CSV", w開始年度, w保険者番号)
            cn.ExportCollections(ﾜｰｸﾊﾟｽ & "/" & 作業ﾌｫﾙﾀﾞ & "/AKI0020.CSV", w開始年度, w保険者番号)
            cn.ExportBenefitRecords(ﾜｰｸﾊﾟｽ & "/" & 作業ﾌｫﾙﾀﾞ & "/AKI0030.CSV", w開始年度, w保険者番号)
            cn.ExportMealDifferenceCsv(ﾜｰｸﾊﾟｽ & "/" & 作業ﾌｫﾙﾀﾞ & "/AKI0040.CSV", w開始年度, w保険者番号)
            cn.ExportRecords(ﾜｰｸﾊﾟｽ & "/" & 作業ﾌｫﾙﾀﾞ & "/AKI0050.CSV", w開始年度, w保険者番号)
            cn.ExportToCsv(ﾜｰｸﾊﾟｽ & "/" & 作業ﾌｫﾙﾀﾞ & "/AKI0060.CSV", w開始年度, w保険者番号)
            cn.ExportHighCostCareCsv(ﾜｰｸﾊﾟｽ & "/" & 作業ﾌｫﾙﾀﾞ & "/AKI007A.CSV", w開始年度, w保険者番号)
            cn.ExportCsv(ﾜｰｸﾊﾟｽ & "/" & 作業ﾌｫﾙﾀﾞ & "/AKI007B.CSV", w開始年度, w保険者番号)
            cn.ExportToCsv2(ﾜｰｸﾊﾟｽ & "/" & 作業ﾌｫﾙﾀﾞ & "/AKI0110.CSV", w開始年度, w保険者番号)

            cn.AMST010OT(ﾜｰｸﾊﾟｽ & "/" & 作業ﾌｫﾙﾀﾞ & "/AMST010.CSV", w実績年度開始, w実績年度終了, w開始年度, w保険者番号)
            cn.AMST020OT(ﾜｰｸﾊﾟｽ & "/" & 作業ﾌｫﾙﾀﾞ & "/AMST020.CSV", w実績年度開始, w実績年度終了, w開始年度, w保険者番号)
            cn.AMST030OT(ﾜｰｸﾊﾟｽ & "/" & 作業ﾌｫﾙﾀﾞ & "/AMST030.CSV", w開始年度, w保険者番号)
            cn.AMST040OT(ﾜｰｸﾊﾟｽ & "/" & 作業ﾌｫﾙﾀﾞ & "/AMST040.CSV", w保険者番号)

            cn.AKWK010OT(ﾜｰｸﾊﾟｽ & "/" & 作業ﾌｫﾙﾀﾞ & "/AKWK010.CSV", w開始年度, w保険者番号)

            ' Returning here leaves the folder and its CSVs in place; Finally still closes the
            ' connection because cnOpen is True.
            If cn.CheckCount = 0 Then   ''データがなかった場合エラー
                MSG_STR.Value = "出力するデータがありません。" & vbCrLf & vbCrLf & "再度やり直して下さい。"
                MSG_KBN.Value = "1"
                出力市町村 = False
                Exit Function

            End If
            '圧縮処理

            Dim ﾌｧｲﾙ名 As String = "titan_data.lzh"
            ' Each argument is wrapped in double quotes (ChrW(34)), so paths containing spaces
            ' reach LHA32.EXE as single arguments. The archive is created inside the same folder
            ' whose *.* pattern is passed as the source.
            Dim 処理区分 As String = ChrW(34) & "a" & ChrW(34)
            Dim ｵﾌﾟｼｮﾝ As String = ChrW(34) & "-r1 -jp0 -c1 -m1 -n1" & ChrW(34)
            Dim lha作成ﾌﾙﾊﾟｽ As String = ChrW(34) & ﾜｰｸﾊﾟｽ & "\" & 作業ﾌｫﾙﾀﾞ & "\" & ﾌｧｲﾙ名 & ChrW(34)
            Dim 圧縮対象ﾌｫﾙﾀﾞ As String = ""

            圧縮対象ﾌｫﾙﾀﾞ = ChrW(34) & ﾜｰｸﾊﾟｽ & "\" & 作業ﾌｫﾙﾀﾞ & "\" & "*.*" & ChrW(34)

            ' The request waits until LHA32.EXE exits. A non-zero exit code is reported with the
            ' text from ErrorMessage_Unlha32.
            Dim proc As System.Diagnostics.Process = System.Diagnostics.Process.Start(System.Web.HttpContext.Current.Server.MapPath("./") & "/bin/LHA32.EXE", 処理区分 & " " & ｵﾌﾟｼｮﾝ & " " & lha作成ﾌﾙﾊﾟｽ & " " & 圧縮対象ﾌｫﾙﾀﾞ)
            proc.WaitForExit()
            Dim 解凍結果 As Long = proc.ExitCode
            proc.Dispose()
            If 解凍結果 <> 0 Then
                MSG_STR.Value = "ファイルの圧縮に失敗しました。" & "ERR:" & ErrorMessage_Unlha32(解凍結果)
                MSG_KBN.Value = "1"
                出力市町村 = False
                Exit Function
            End If

            ' 書込復帰値 is fixed at 1 here, so of the three log branches only the first one is taken,
            ' and it logs only while 運用 is "1".
            Dim 書込復帰値 As Integer = 1
            If 書込復帰値 = 1 Then
                If 運用.Value = "1" Then
                    Call cm.Log_Put(userid.Value, w開始年度, w開始年度, HNAME.Text, "地単入出力", "データ出力処理（正常終了）", "")
                End If

            End If
            If 書込復帰値 = 2 Then
                Call cm.Log_Put(userid.Value, w開始年度, w開始年度, HNAME.Text, "地単入出力", "データ出力処理（報告に適していないデータ）", "")
            End If
            If 書込復帰値 = 3 Then
                Call cm.Log_Put(userid.Value, w開始年度, w開始年度, HNAME.Text, "地単入出力", "データ出力処理（失敗）", "")
            End If

            DWNAME.Value = ﾌｧｲﾙ名
            ' Full path of the archive for Button3. It lies under WorkPath, so IsInWorkPath
            ' accepts it at download time.
            DWPATH.Value = ﾜｰｸﾊﾟｽ & "\" & 作業ﾌｫﾙﾀﾞ & "/" & ﾌｧｲﾙ名

            ' cnOpen is cleared before disconnecting, so the Finally block does not disconnect a
            ' second time.
            If cnOpen Then
                cnOpen = False
                cn.Database.Disconnect()
            End If

            出力市町村 = True
            Exit Function
        Catch ex As Exception
            ' Any exception, from folder creation through compression, becomes an ERR: message;
            ' Finally still closes the connection if it was opened.
            If tn Then
                tn = False
                cn.Database.RollbackTransaction()
            End If
            MSG_STR.Value = "ERR:" & ex.Message
            MSG_KBN.Value = "1"
            出力市町村 = False
            Exit Function
        Finally
            ' ''コネクション開放
            If cnOpen Then
                cn.Database.Disconnect()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Input step one: checks the chosen file and saves it on the server before the confirmation
    ''' dialog. The name must be at least four characters long and end in .lzh in any letter case,
    ''' such as "DATA.LZH". The length test comes first because Substring(Length - 4, 4) throws on
    ''' shorter names. On success the archive sits in WorkPath/IN_... and is listed in
    ''' Session("単FMENU1_FILE") for 入力市町村.
    ''' </summary>
    Private Function 入力市町村チェック() As Boolean
        Dim w都道府県番号 As String = ""
        Dim w保険者番号 As String = ""
        Dim wDIV As Integer = -1

        入力市町村チェック = False
        w都道府県番号 = Val(TCD.Text).ToString("00")
        w保険者番号 = Val(HCD.Text).ToString("000")
        Dim w年度 As String = 開始年度.Text & "/01/01"

        Dim ﾜｰｸﾊﾟｽ As String = ConfigurationManager.AppSettings("WorkPath")
        Dim 作業ﾌｫﾙﾀﾞ As String = "IN_" & w都道府県番号 & w保険者番号 & "_" & DateTime.Now.ToString("yyyyMMdd") & "_" & DateTime.Now.ToString("HHmmss") & System.DateTime.Now.Millisecond.ToString("000")

        ﾜｰｸﾊﾟｽ = ﾜｰｸﾊﾟｽ & "/" & 作業ﾌｫﾙﾀﾞ
        Try
            '入力ファイル名チェック
            If FileUp市.FileName.Length = 0 Then
                MSG_STR.Value = "入力ファイルを選択して下さい。"
                MSG_KBN.Value = "1"
                入力市町村チェック = False
                Exit Function
            End If

            If 4 > Me.FileUp市.FileName.Length Then
                MSG_STR.Value = "正しい入力ファイルを選択して下さい。"
                MSG_KBN.Value = "1"
                入力市町村チェック = False
                Exit Function
            End If
            If Me.FileUp市.FileName.Substring(Me.FileUp市.FileName.Length - 4, 4).ToLower <> ".lzh" Then
                MSG_STR.Value = "入力ファイルには、圧縮ファイル（拡張子：ＬＺＨ）を指定して下さい。"
                MSG_KBN.Value = "1"
                入力市町村チェック = False
                Exit Function
            End If


            ' The saved name begins with "/", so appending it to the folder path gives the full
            ' file path. Its timestamp stops at seconds, unlike the folder name.
            Dim lha名 As String = "/DATA_" & w都道府県番号 & w保険者番号 & "_" & DateTime.Now.ToString("yyyyMMdd") & "_" & DateTime.Now.ToString("HHmmss") & "up"

            ' wDIV goes from -1 to 0, so after ReDim Preserve the list has exactly one element,
            ' index 0, which is where 入力市町村 reads it.
            wDIV = wDIV + 1
            ReDim Preserve UPFILE(wDIV)
            UPFILE(wDIV).Initialize()
            UPFILE(wDIV).PATH = ﾜｰｸﾊﾟｽ
            UPFILE(wDIV).FNAME = lha名
            UPFILE(wDIV).MOTO = FileUp市.FileName
            ' The session entry is written before the file is saved, so Button4_Click or the next
            ' first load can still find and delete the file if a later step fails.
            If wDIV > -1 Then
                If Not (Session("単FMENU1_FILE") Is Nothing) Then Session.Remove("単FMENU1_FILE")
                Session.Add("単FMENU1_FILE", UPFILE)
            End If

            '作業フォルダを作成
            Try
                ' Upload failures get their own message and return False through Exit Function, so
                ' the outer Catch never sees them.
                System.IO.Directory.CreateDirectory(ﾜｰｸﾊﾟｽ)
                ''アップロードファイルセーブ
                FileUp市.PostedFile.SaveAs(ﾜｰｸﾊﾟｽ & lha名)
            Catch ex As Exception
                MSG_STR.Value = "サーバーへのファイルアップロードに失敗しました。"
                MSG_KBN.Value = "1"
                入力市町村チェック = False
                Exit Function
            End Try
            入力市町村チェック = True
            Exit Function
        Catch ex As Exception
            MSG_STR.Value = "ERR:" & ex.Message
            MSG_KBN.Value = "1"
            入力市町村チェック = False
            Exit Function
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Input step two, run from Button3. It takes the upload from the session and removes the
    ''' entry, extracts the archive with LHA32.EXE into its own folder, deletes the archive, then
    ''' imports every CSV in one transaction. The control file AKICNTL.CSV must match the chosen
    ''' year and insurer before anything is imported. Every outcome, success included, returns False
    ''' and reports through MSG_STR. Finally closes the connection and hides 実行中.
    ''' </summary>
    Private Function 入力市町村() As Boolean
        Dim w都道府県番号 As String = ""
        Dim w保険者番号 As String = ""
        Dim w開始年度 As String = ""

        Dim cn As New PelneniaTransferCsvExporter
        Dim cnOpen As Boolean = False
        Dim tn As Boolean = False

        入力市町村 = False

        w開始年度 = 開始年度.Text & "/01/01"
        w都道府県番号 = Val(TCD.Text).ToString("00")
        w保険者番号 = Val(HCD.Text).ToString("000")

        ' Without the session entry there is nothing to import, so the step ends with an error
        ' message and never reads a path.
        ReDim UPFILE(0)
        UPFILE(0).Initialize()
        If Not (Session("単FMENU1_FILE") Is Nothing) Then
            UPFILE = Session("単FMENU1_FILE")
            Session.Remove("単FMENU1_FILE")
        Else
            MSG_STR.Value = "ERR : Nothing Session '単FMENU1_FILE'"
            MSG_KBN.Value = "1"
            入力市町村 = False
            Exit Function
        End If

        ' Only the first listed upload is used. Its PATH is both the folder holding the archive
        ' and the extraction target.
        Dim lhaPATH As String = UPFILE(0).PATH
        Dim lhaNAME As String = UPFILE(0).FNAME

        Try
            Dim 処理区分 As String = ChrW(34) & "e" & ChrW(34)
            Dim ｵﾌﾟｼｮﾝ As String = ChrW(34) & "-a1 -r2 -jp0 -c1 -m1 -n1" & ChrW(34)
            Dim lha作成ﾌﾙﾊﾟｽ As String = ChrW(34) & lhaPATH & lhaNAME & ChrW(34)
            Dim 圧縮対象ﾌｫﾙﾀﾞ As String = ChrW(34) & lhaPATH & ChrW(34)

            Dim proc As System.Diagnostics.Process = System.Diagnostics.Process.Start(System.Web.HttpContext.Current.Server.MapPath("./") & "/bin/LHA32.EXE", 処理区分 & " " & ｵﾌﾟｼｮﾝ & " " & lha作成ﾌﾙﾊﾟｽ & " " & 圧縮対象ﾌｫﾙﾀﾞ)
            proc.WaitForExit()
            Dim 解凍結果 As Long = proc.ExitCode
            proc.Dispose()

            ' The archive is deleted right after LHA32.EXE exits, whether extraction succeeded or
            ' not, so a failed input has to be uploaded again.
            System.IO.File.Delete(lhaPATH & lhaNAME)

            If 解凍結果 <> 0 Then
                cm.Log_Put(userid.Value, w開始年度, w開始年度, HNAME.Text, "地単入出力", "データ入力：LHA解凍エラー:" & lhaNAME, "")
                MSG_STR.Value = "ファイルの解凍に失敗しました。"
                MSG_KBN.Value = "1"
                入力市町村 = False
                Exit Function
            End If

            cn.Database.Connect("kokuho")
            cnOpen = True
            ' The transaction opens before the first import, so all tables written from the CSVs
            ' below are committed together or rolled back together by the Catch.
            cn.Database.BeginTransaction()
            tn = True
            cn.RecordCount = 0
            cn.WORK_SET()

            '' AKICNTL
            If cn.AKICNTLIN(lhaPATH & "\AKICNTL.CSV") = True Then
                ' Column 29 of the control row must equal the year start as yyyyMMdd, so year Y
                ' must give "Y0101". Column 3 must equal the 3-digit insurer, such as "012". A
                ' mismatch, or AKICNTLIN returning False, stops the run before any data CSV is
                ' imported.
                If cn.SortWork(29, 0) <> DateTime.Parse(w開始年度).ToString("yyyyMMdd") Then
                    MSG_STR.Value = "対象年度のデータではありません。"
                    MSG_KBN.Value = "1"
                    入力市町村 = False
                    Exit Function
                End If
                If cn.SortWork(3, 0) <> Val(w保険者番号).ToString("000") Then
                    MSG_STR.Value = "対象保険者のデータではありません。"
                    MSG_KBN.Value = "1"
                    入力市町村 = False
                    Exit Function
                End If
            Else
                MSG_STR.Value = "「地単事業」のデータではありません。"
                MSG_KBN.Value = "1"
                入力市町村 = False
                Exit Function
            End If

            ' The CSVs are imported in a fixed order and committed only after the last one. An
            ' exception in any of them reaches the Catch, which rolls back every earlier import of
            ' this run.
            If cn.CheckCount >= 0 Then
                cn.ImportCsvFile(lhaPATH & "\\AKI0010.CSV")
                cn.ImportFile(lhaPATH & "\\AKI0020.CSV")
                cn.ImportBenefitCsv(lhaPATH & "\\AKI0030.CSV")
                cn.ImportMealDifferences(lhaPATH & "\\AKI0040.CSV")
                cn.ImportFile2(lhaPATH & "\\AKI0050.CSV")
                cn.ImportCsvFile2(lhaPATH & "\\AKI0060.CSV")
                cn.ImportCsvFile3(lhaPATH & "\\AKI007A.CSV")
                cn.ImportFile3(lhaPATH & "\\AKI007B.CSV")
                cn.ImportFile4(lhaPATH & "\\AKI0110.CSV")
                cn.AMST010IN(lhaPATH & "\\AMST010.CSV")
                cn.AMST020IN(lhaPATH & "\\AMST020.CSV")
                cn.AMST030IN(lhaPATH & "\\AMST030.CSV")
                cn.AMST040IN(lhaPATH & "\\AMST040.CSV")
                cn.ImportAllWork(lhaPATH & "\\AKWK010.CSV")
                ' Each flag is cleared right after its step, so neither the Catch nor the Finally
                ' repeats the commit or the disconnect.
                If tn Then
                    cn.Database.CommitTransaction()
                    tn = False
                End If
                If cnOpen Then
                    cnOpen = False
                    cn.Database.Disconnect()
                End If
            Else
                MSG_STR.Value = "処理を中断しました。"
                MSG_KBN.Value = "1"
                入力市町村 = False
                Exit Function
            End If

            ' Success is logged and reported through MSG_STR; Button3_Click does not look at the
            ' return value.
            cm.Log_Put(userid.Value, w開始年度, w開始年度, HNAME.Text, "地単入出力", "データ入力処理（正常終了）", "")
            MSG_STR.Value = "「地単事業」データ入力処理が完了しました。"
            MSG_KBN.Value = "1"
            入力市町村 = False
            Exit Function
        Catch ex As Exception
            ' Rolls back only while the transaction is still open, that is, after BeginTransaction
            ' and before the commit.
            If tn Then
                tn = False
                cn.Database.RollbackTransaction()
            End If
            MSG_STR.Value = "ERR:" & ex.Message
            MSG_KBN.Value = "1"
            入力市町村 = False
            Exit Function
        Finally
            ' ''コネクション開放
            If cnOpen Then
                cn.Database.Disconnect()
            End If
            実行中.Hide()

        End Try

    End Function

    ''' <summary>
    ''' Marks the yearly network record (DIV 'N') for the given prefecture, insurer and year as read
    ''' by setting 読込Ｆ to 1. When ExecuteSql5 returns zero or less for that update, it inserts a new
    ''' row with 存在有無 1, 圧縮有無 0, 読込Ｆ 1, 読込seq 0 and empty texts. TCD and HCD go through
    ''' Decimal.Parse, so non-numeric codes throw, and quotes in NENDO are doubled. Errors are
    ''' rethrown with "NETF_CR" prefixed, and True is returned only when nothing threw.
    ''' </summary>
    Private Function NETF_CR(ByVal FD As PelneniaTransferCsvExporter, ByVal TCD As String, ByVal HCD As String, ByVal NENDO As String) As Boolean

        Dim sSQL As String = ""
        NETF_CR = False

        Try

            '' ネットF 読込状態
            sSQL = "" & _
                        "UPDATE ﾈｯﾄﾜｰｸＦ" & _
                        "  SET 読込Ｆ = 1"
            sSQL = sSQL & _
                        " WHERE TCD = " & Decimal.Parse(TCD)
            sSQL = sSQL & _
                        "   AND HCD = " & Decimal.Parse(HCD)
            sSQL = sSQL & _
                        "   AND NENDO = '" & Replace(NENDO, "'", "''") & "'"
            sSQL = sSQL & _
                        "   AND DIV   = 'N'"
            If FD.Database.ExecuteSql5(sSQL, -1) <= 0 Then

                sSQL = "" & _
                       "INSERT INTO ﾈｯﾄﾜｰｸＦ(" & _
                       " NENDO" & _
                       ",TCD" & _
                       ",HCD" & _
                       ",DIV" & _
                       ",存在有無" & _
                       ",圧縮ファイル" & _
                       ",圧縮有無" & _
                       ",読込Ｆ" & _
                       ",読込seq" & _
                       ",nendow" & _
                        ",tukiw" & _
                       ") VALUES ("
                sSQL = sSQL & _
                       "'" & Replace(NENDO, "'", "''") & "'"
                sSQL = sSQL & _
                       "," & Decimal.Parse(TCD)
                sSQL = sSQL & _
                       "," & Decimal.Parse(HCD)
                sSQL = sSQL & _
                       ",'" & "N" & "'"
                sSQL = sSQL & _
                       ",1"
                sSQL = sSQL & _
                       ",'" & "" & "'"
                sSQL = sSQL & _
                       ",0"
                sSQL = sSQL & _
                       ",1"
                sSQL = sSQL & _
                       ",0"
                sSQL = sSQL & _
                       ",''"
                sSQL = sSQL & _
                       ",''"
                sSQL = sSQL & _
                       ")"
                FD.Database.ExecuteSql5(sSQL, -1)

            End If


        Catch ex As Exception
            Throw New Exception("NETF_CR" & ex.Message, ex)
        End Try
        NETF_CR = True

    End Function

    '----------------------------------------------------------------------
    ' 機能 : 日付を加算する
    '
    ' 戻り値 : 加算後の日付
    '----------------------------------------------------------------------
    Public Function HIdukeWA(ByVal pDate As String, ByVal KAZU As String, ByVal pYM As String) As String
        ' Adds KAZU years, months or days to pDate, chosen by pYM "Y", "M" or "D". An 8-character
        ' yyyyMMdd value is first rewritten as yyyy/MM/dd before parsing. Empty input comes back
        ' unchanged. Any other pYM returns the parsed date unchanged but in the default ToString
        ' format. A non-numeric KAZU or an unparsable date throws, and the error is rethrown with
        ' the "HizukeWa " prefix.
        Dim ws As String = pDate
        Try
            If pDate = "" Then Return ws
            If Len(pDate) = 8 Then
                pDate = Mid(pDate, 1, 4) & "/" & Mid(pDate, 5, 2) & "/" & Mid(pDate, 7, 2)
            End If
            Dim w日付 As DateTime = DateTime.Parse(pDate)

            If pYM = "Y" Then w日付 = w日付.AddYears(KAZU)
            If pYM = "M" Then w日付 = w日付.AddMonths(KAZU)
            If pYM = "D" Then w日付 = w日付.AddDays(CInt(KAZU))
            ws = w日付.ToString()
            Return ws
        Catch ex As Exception
            Throw New Exception("HizukeWa " & ex.Message, ex)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Screen snapshot kept in Session("NFDMENU1"). MIENAI_SAVE writes, and MIENAI_LOAD reads, the
    ''' same subset of its fields: user, year, codes and names, 処理1, 開始年度, the 入出 pair, NETREPORT
    ''' and NETWORK.
    ''' </summary>
    Public Structure Param_Struct
        Public pUserId As String
        Public p年度 As String
        Public pTCD As String
        Public pTNAME As String
        Public pHCD As String
        Public pHNAME As String
        Public p圧縮ファイル As Boolean
        Public pﾈｯﾄﾜｰｸ報告 As Boolean
        Public p処理1 As String
        Public p開始年度 As String
        Public p終了年度 As String
        Public p入出1 As Boolean
        Public p入出2 As Boolean
        Public p形式1 As Boolean
        Public p形式2 As Boolean
        Public p保険者1 As Boolean
        Public p保険者2 As Boolean
        Public p種別1 As Boolean
        Public p種別2 As Boolean
        Public p様式1 As Boolean
        Public p様式2 As Boolean
        Public p状況1 As Boolean
        Public p状況2 As Boolean
        Public pNETREPORT As String
        Public pNETWORK As String
        Public p出力先1 As Boolean
        Public p出力先2 As Boolean
    End Structure


End Class
