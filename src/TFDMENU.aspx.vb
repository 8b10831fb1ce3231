' Drives an ASP.NET Web Forms page that loads one uploaded CSV file for a chosen month into the
' TFPDDATA table through a PelneniaTransferCsvExporter. The 実行 button checks the month and the
' file name, saves the upload to the WorkPath folder and keeps its location in
' Session("月FMENU1_FILE"). A yes/no dialog and the hidden 処理, 確認番号 and DEL fields then chain
' Button2 and Button3 postbacks through 入力済確認, which looks for existing data, and 入力市町村, which
' does the import. The import runs in one database transaction: optional delete, CSV read, row
' numbering, a zero row for each DIV from 1 to 5, the group updates and the TGFD更 passes, then
' commit. Session("Param") must be present on the first load, and Page_Load or the cancel button
' deletes an upload still listed in the session.
Imports System.Data.Odbc
Imports System.IO
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports Microsoft.Reporting.WebForms
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class TFDMENU
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Page fields are rebuilt on every request and are filled from Session("Param") only on the
    ''' first, non-postback load; on postbacks they keep these initial values, so anything that must
    ''' survive a round trip travels in hidden fields such as userid, TCD_SV and HCD_SV or in the
    ''' session.
    ''' </summary>
    Private SKIP_FLG As Boolean = False
    Private guserid As String = ""
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer = 0
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer = 0
    Private gﾈﾝｹﾞﾂ As Date = New DateTime
    Private gﾈﾝﾄﾞ As Date = New DateTime
    Private gｽｳﾁ1 As Integer = 0
    Private gｽｳﾁ16 As Integer = 0
    Private gｽｳﾁ21 As Integer = 0
    Private gdiv As Integer = 0
    Private gmenu As String = ""

    Private gikbn1 As Integer = 0
    Private gikbn2 As Integer = 0
    Private gikbn3 As Integer = 0
    Private gskbn1 As String = ""
    Private gskbn2 As String = ""
    Private gskbn3 As String = ""

    Private gchkkey As String = ""
    Private gupdchk(8) As String

    ''' <summary>
    ''' cm serves the first-load setup: configuration and name lookups through Refer and the era
    ''' label through GetWareki. pm receives the Session("Param") structure in Page_Load.
    ''' </summary>
    Dim cm As ClsCommon = New ClsCommon
    Private pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct
    Dim gopt1 As String = ""

    ''' <summary>
    ''' Result codes that ErrorMessage_Unlha32 pairs with text; the 1 to 5 codes and the block from
    ''' 32773 upward are matched by value, so changing a number here changes which message a caller
    ''' gets.
    ''' </summary>
    Const ERROR_DISK_SPACE = 32773      'ディスクの空き容量が足りません｡
    Const ERROR_READ_ONLY = 32774       '読込専用の同名ファイルが存在しています。
    Const ERROR_USER_SKIP = 32775       'ユーザによりディレクトリ作成がキャンセルされました｡
    Const ERROR_UNKNOWN_TYPE = 32776    '特殊属性のファイルへ上書きできませんでした。
    Const ERROR_METHOD = 32777          'サポートされていない圧縮方法が使用されています。
    Const ERROR_PASSWORD_FILE = 32778
    Const ERROR_VERSION = 32779         'サポートされていないバージョンが使用されています。
    Const ERROR_FILE_CRC = 32780        'ファイルのCRCが書庫の情報と異なっています。
    Const ERROR_FILE_OPEN = 32781       'ファイルの内部的なオープンエラーです。
    Const ERROR_MORE_FRESH = 32782      '展開先に同名のファイルが存在しています。
    Const ERROR_NOT_EXIST = 32783       'ファイルが展開先に存在しません｡
    Const ERROR_ALREADY_EXIST = 32784   '同名のファイルが展開先に既に存在しています｡
    Const ERROR_TOO_MANY_FILES = 32785  '作成でディレクトリを作ることができませんでした。
    Const ERROR_FILE_NOTFOUND = 1       'ファイルが見つかりません
    Const ERROR_NOT_INSTALL = 2         'Unlha32.dllがインストールされていません
    Const ERROR_PROSESS_DOING = 3      'DLLが動作中
    Const ERROR_NOT_ARC = 4             '対応書庫ではありません
    Const ERROR_NOT_CMD = 5             'コマンド引数が正しくない
    Const ERROR_MAKEDIRECTORY = 32786   'ディレクトリの作成に失敗しました｡
    Const ERROR_CANNOT_WRITE = 32787    'ファイルの書き込みに失敗しました。
    Const ERROR_HUFFMAN_CODE = 32788    '書庫が壊れています｡
    Const ERROR_COMMENT_HEADER = 32789  'コメントヘッダが不正です.
    Const ERROR_HEADER_CRC = 32790      'ヘッダのCRCが一致しません。
    Const ERROR_HEADER_BROKEN = 32791   '書庫のヘッダが破損しています｡
    Const ERROR_ARC_FILE_OPEN = 32792   '書庫のオープンに失敗しました。
    Const ERROR_NOT_ARC_FILE = 32793    '書庫が指定されていません。
    Const ERROR_CANNOT_READ = 32794     'ファイルの読み込みに失敗しました。
    Const ERROR_FILE_STYLE = 32795      'このファイルはLZH書庫ではありません。
    Const ERROR_COMMAND_NAME = 32796    'コマンドに誤りがあります。
    Const ERROR_MORE_HEAP_MEMORY = 32797 '作業メモリを確保できませんでした。
    Const ERROR_ENOUGH_MEMORY = 32798   '処理結果のバッファを確保できませんでした。
    Const ERROR_ALREADY_RUNNING = 32799 'UNLHA32.DLL が既に動作中です。
    Const ERROR_USER_CANCEL = 32800     'ユーザにより、処理がキャンセルされました。
    Const ERROR_HARC_ISNOT_OPENED = 32801 'HARCハンドルが不正です。
    Const ERROR_NOT_SEARCH_MODE = 32802 '書庫の検索に失敗しました。
    Const ERROR_NOT_SUPPORT = 32803     'サポートされていないAPIです。
    Const ERROR_TIME_STAMP = 32804      '日時指定に誤りがあります。
    Const ERROR_TMP_OPEN = 32805        '作業ファイルが開けません。
    Const ERROR_LONG_FILE_NAME = 32806  'パス名が長すぎます。
    Const ERROR_ARC_READ_ONLY = 32807   '読込専用の書庫です。
    Const ERROR_SAME_NAME_FILE = 32808  '書庫に同じ名前のファイルが存在しています。
    Const ERROR_NOT_FIND_ARC_FILE = 32809 '指定された書庫ファイルが見つかりません。
    Const ERROR_RESPONSE_READ = 32810   'レスポンスファイルからの読込に失敗しました。
    Const ERROR_NOT_FILENAME = 32811    'ファイル名指定がありません。
    Const ERROR_TMP_COPY = 32812        '作業用書庫へコピーできません。
    Const ERROR_EOF = 32813             '予期しない箇所でファイルの終わりが検知されたました｡
    Const ERROR_ADD_TO_LARC = 32814     'この書庫は操作できません。
    Const ERROR_TMP_BACK_SPACE = 32815  '作業中にディスクの空き容量がなくなりました。
    Const ERROR_SHARING = 32816         'ファイルの共有エラーが発生しました。
    Const ERROR_NOT_FIND_FILE = 32817   'ファイルが見当たりません。
    Const ERROR_LOG_FILE = 32818        'ログファイルへの書き込みに失敗しました｡
    Const ERROR_NO_DEVICE = 32819       'デバイス(ドライブ) にアクセスできません。
    Const ERROR_GET_ATTRIBUTES = 32820  'ファイルの属性取得に失敗しました｡
    Const ERROR_SET_ATTRIBUTES = 32821  'ファイルの属性変更に失敗しました。
    Const ERROR_GET_INFORMATION = 32822 'ファイルの情報取得に失敗しました。
    Const ERROR_GET_POINT = 32823       'ファイル操作に失敗しました。
    Const ERROR_SET_POINT = 32824       'ファイル操作に失敗しました。
    Const ERROR_CONVERT_TIME = 32825    'タイムスタンプの変換に失敗しました。
    Const ERROR_GET_TIME = 32826        'タイムスタンプの取得に失敗しました。
    Const ERROR_SET_TIME = 32827        'タイムスタンプの設定に失敗しました。
    Const ERROR_CLOSE_FILE = 32828      'ファイルをクローズできませんでした。
    Const ERROR_HEAP_MEMORY = 32829     'ヒープメモリの解放に失敗しました。
    Const ERROR_HANDLE = 32830          'FindClose の呼び出しに失敗しました｡
    Const ERROR_TIME_STAMP_RANGE = 32831 'タイムスタンプが不正です。
    Const ERROR_MAKE_ARCHIVE = 32832    '書庫が正常に作成できませんでした。
    Const ERROR_NOT_CONFIRM_NAME = 32833 'パス名が正しく記録できませんでした。
    Const ERROR_UNEXPECTED_EOF = 32834  'ヘッダ読み込みに失敗しました｡
    Const ERROR_INVALID_END_MARK = 32835 '不正な終了情報が書庫のエンドマークとして記録されています。
    Const ERROR_INVOLVED_LZH = 32836    '他の書庫に格納されている LZH書庫です。
    Const ERROR_NO_END_MARK = 32837     '必要な終了情報が書庫のエンドマークとして記録されていません。
    Const ERROR_HDR_INVALID_SIZE = 32838 '不正なヘッダサイズです。
    Const ERROR_UNKNOWN_LEVEL = 32839   'unlha32.DLL で扱えないヘッダ形式です。
    Const ERROR_BROKEN_DATA = 32840     ' 格納ファイルが壊れています。
    Const ERROR_INVALID_PATH = 32841    'パスが基準ディレクトリやルートディレクトリを越えています。
    Const ERROR_TOO_BIG = 32842         'ファイルサイズが大きすぎます。
    Const ERROR_EXECUTABLE_FILE = 32843 'この拡張子は抑止されています。
    Const ERROR_INVALID_VALUE = 32844   'パラメータの整合性がとれません。
    Const ERROR_HDR_EXPLOIT = 32845     '不正なヘッダが見つかりました。

    ''' <summary>
    ''' Shared, so it needs no page instance. Select Case compares errCode with each constant in
    ''' turn and returns the text of the first match.
    ''' </summary>
    Public Shared Function ErrorMessage_Unlha32(ByVal errCode As Long) As String
        Dim Message As String
        Select errCode
            ' Zero is the success result and gets its own message before any error code is tested.
            Case Is = 0
                Message = "正常に処理が終了しました。"

            Case Is = ERROR_FILE_NOTFOUND
                Message = "'ファイルが見つかりません"
            Case Is = ERROR_NOT_INSTALL
                Message = "Unlha32.dllがインストールされていません"
            Case Is = ERROR_PROSESS_DOING
                Message = "DLLが動作中"
            Case Is = ERROR_NOT_ARC
                Message = "対応書庫ではありません"
            Case Is = ERROR_NOT_CMD
                Message = "コマンド引数が正しくない"

            Case Is = ERROR_DISK_SPACE
                Message = "ディスクの空き容量が足りません。"
            Case Is = ERROR_READ_ONLY
                Message = "読込専用の同名ファイルが存在しています。"
            Case Is = ERROR_USER_SKIP
                Message = "ユーザによりディレクトリ作成がキャンセルされました。"
            Case Is = ERROR_UNKNOWN_TYPE
                Message = "特殊属性のファイルへ上書きできませんでした。"

            Case Is = ERROR_FILE_CRC
                Message = "ファイルのCRCが書庫の情報と異なっています。"
            Case Is = ERROR_FILE_OPEN
                Message = "ファイルの内部的なオープンエラーです。"
            Case Is = ERROR_MORE_FRESH
                Message = "展開先に同名のファイルが存在しています。"
            Case Is = ERROR_NOT_EXIST
                Message = "ファイルが展開先に存在しません｡"
            Case Is = ERROR_ALREADY_EXIST
                Message = "同名のファイルが展開先に既に存在しています｡"
            Case Is = ERROR_MAKEDIRECTORY
                Message = "ディレクトリの作成に失敗しました｡"
            Case Is = ERROR_CANNOT_WRITE
                Message = "ファイルの書き込みに失敗しました。"
            Case Is = ERROR_HUFFMAN_CODE
                Message = "書庫が壊れています｡"
            Case Is = ERROR_HEADER_CRC
                Message = "ヘッダのCRCが一致しません。"
            Case Is = ERROR_HEADER_BROKEN
                Message = "書庫のヘッダが破損しています｡"
            Case Is = ERROR_ARC_FILE_OPEN
                Message = "書庫のオープンに失敗しました。"
            Case Is = ERROR_NOT_ARC_FILE
                Message = "書庫が指定されていません。"
            Case Is = ERROR_CANNOT_READ
                Message = "ファイルの読み込みに失敗しました。"
            Case Is = ERROR_FILE_STYLE
                Message = "このファイルはLZH書庫ではありません。"
            Case Is = ERROR_COMMAND_NAME
                Message = "コマンドに誤りがあります。"
            Case Is = ERROR_MORE_HEAP_MEMORY
                Message = "作業メモリを確保できませんでした。"
            Case Is = ERROR_ENOUGH_MEMORY
                Message = "処理結果のバッファを確保できませんでした。"
            Case Is = ERROR_ALREADY_RUNNING
                Message = "UNLHA32.DLL が既に動作中です。"
            Case Is = ERROR_USER_CANCEL
                Message = "ユーザにより、処理がキャンセルされました。"
            Case Is = ERROR_HARC_ISNOT_OPENED
                Message = "HARCハンドルが不正です。"
            Case Is = ERROR_NOT_SEARCH_MODE
                Message = "書庫の検索に失敗しました。"
            Case Is = ERROR_NOT_SUPPORT
                Message = "サポートされていないAPIです。"
            Case Is = ERROR_TIME_STAMP
                Message = "日時指定に誤りがあります。"
            Case Is = ERROR_TMP_OPEN
                Message = "作業ファイルが開けません。"
            Case Is = ERROR_LONG_FILE_NAME
                Message = "パス名が長すぎます。"
            Case Is = ERROR_ARC_READ_ONLY
                Message = "読込専用の書庫です。"
            Case Is = ERROR_SAME_NAME_FILE
                Message = "書庫に同じ名前のファイルが存在しています。"
            Case Is = ERROR_NOT_FIND_ARC_FILE
                Message = "指定された書庫ファイルが見つかりません。"
            Case Is = ERROR_RESPONSE_READ
                Message = "レスポンスファイルからの読込に失敗しました。"
            Case Is = ERROR_NOT_FILENAME
                Message = "ファイルが指定されていません｡"
            Case Is = ERROR_TMP_COPY
                Message = "作業用書庫へコピーできません。"
            Case Is = ERROR_EOF
                Message = "予期しない箇所でファイルの終わりが検知されたました｡"
            Case Is = ERROR_ADD_TO_LARC
                Message = "この書庫は操作できません。"
            Case Is = ERROR_TMP_BACK_SPACE
                Message = "作業中にディスクの空き容量がなくなりました。"
            Case Is = ERROR_SHARING
                Message = "ファイルの共有エラーが発生しました。"
            Case Is = ERROR_NOT_FIND_FILE
                Message = "ファイルが見当たりません。"
            Case Is = ERROR_LOG_FILE
                Message = "ログファイルへの書き込みに失敗しました｡"
            Case Is = ERROR_NO_DEVICE
                Message = "デバイス(ドライブ) にアクセスできません。"
            Case Is = ERROR_GET_ATTRIBUTES
                Message = "ファイルの属性取得に失敗しました｡"
            Case Is = ERROR_SET_ATTRIBUTES
                Message = "ファイルの属性変更に失敗しました。"
            Case Is = ERROR_GET_INFORMATION
                Message = "ファイルの情報取得に失敗しました。"
            Case Is = ERROR_GET_POINT
                Message = "ファイル操作に失敗しました。"
            Case Is = ERROR_SET_POINT
                Message = "ファイル操作に失敗しました。"
            Case Is = ERROR_CONVERT_TIME
                Message = "タイムスタンプの変換に失敗しました。"
            Case Is = ERROR_GET_TIME
                Message = "タイムスタンプの取得に失敗しました。"
            Case Is = ERROR_SET_TIME
                Message = "タイムスタンプの設定に失敗しました。"
            Case Is = ERROR_CLOSE_FILE
                Message = "ファイルをクローズできませんでした。"
            Case Is = ERROR_HEAP_MEMORY
                Message = "ヒープメモリの解放に失敗しました。"
            Case Is = ERROR_HANDLE
                Message = "FindClose の呼び出しに失敗しました｡"
            Case Is = ERROR_TIME_STAMP_RANGE
                Message = "タイムスタンプが不正です。"
            Case Is = ERROR_MAKE_ARCHIVE
                Message = "書庫が正常に作成できませんでした。"
            Case Is = ERROR_NOT_CONFIRM_NAME
                Message = "パス名が正しく記録できませんでした。"
            Case Is = ERROR_UNEXPECTED_EOF
                Message = "ヘッダ読み込みに失敗しました｡"
            Case Is = ERROR_INVALID_END_MARK
                Message = "不正な終了情報が書庫のエンドマークとして記録されています。"
            Case Is = ERROR_INVOLVED_LZH
                Message = "他の書庫に格納されている LZH書庫です。"
            Case Is = ERROR_NO_END_MARK
                Message = "必要な終了情報が書庫のエンドマークとして記録されていません。"
            Case Is = ERROR_HDR_INVALID_SIZE
                Message = "不正なヘッダサイズです。"
            Case Is = ERROR_UNKNOWN_LEVEL
                Message = "unlha32.DLL で扱えないヘッダ形式です。"
            Case Is = ERROR_BROKEN_DATA
                Message = " 格納ファイルが壊れています。"
            Case Is = ERROR_INVALID_PATH
                Message = "パスが基準ディレクトリやルートディレクトリを越えています。"
            Case Is = ERROR_TOO_BIG
                Message = "ファイルサイズが大きすぎます。"
            Case Is = ERROR_EXECUTABLE_FILE
                Message = "この拡張子は抑止されています。"
            Case Is = ERROR_INVALID_VALUE
                Message = "パラメータの整合性がとれません。"
            Case Is = ERROR_HDR_EXPLOIT
                Message = "不正なヘッダが見つかりました。"
            ' Any value with no matching Case, negative numbers included, gets this generic text,
            ' so Message is always assigned and the function never returns Nothing.
            Case Else
                Message = "登録されていないエラーが発生しました。"
        End Select
        Return Message
    End Function

    ''' <summary>
    ''' Only the first GET does setup; postbacks skip everything here and leave the controls to view
    ''' state and hidden fields.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then

            ' With no Param structure in the session the user is sent to the login page with
            ' mode=timeout; Response.Redirect with one argument ends the response, so the copies
            ' below run only when the session holds the structure.
            If Session("Param") Is Nothing Then
                Response.Redirect("../KLKYO/login.aspx?mode=timeout")
            Else
                pm = CType(Session("Param"), ClsCommon.Param_Struct)
            End If
            guserid = pm.guserid
            gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
            gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
            gdiv = pm.gdiv
            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            gmenu = pm.gmenu

            gikbn1 = pm.gikbn1
            gikbn2 = pm.gikbn2
            gikbn3 = pm.gikbn3
            gskbn1 = pm.gskbn1
            gskbn2 = pm.gskbn2
            gskbn3 = pm.gskbn3
            gopt1 = pm.gopt1

            ' ｽｳﾁ16 and ｽｳﾁ21 are taken from gikbn1 and gikbn2, not from fields of their own, and
            ' reach the client through the hidden fields set in MIENAI_SET_FIRST.
            gｽｳﾁ16 = pm.gikbn1
            gｽｳﾁ21 = pm.gikbn2

            ' MIENAI_SET_FIRST must come after the copies above because it pushes these page
            ' fields into the controls.
            MIENAI_SET_FIRST()

            ' NET読選G is a one-shot flag: it is removed as soon as it is seen, so it affects only
            ' the load that finds it.
            If Not Session("NET読選G") Is Nothing Then
                Session.Remove("NET読選G")
                処理.Value = "読込処理"
            ElseIf Not Session("月FMENU1_FILE") Is Nothing Then
                ' An upload list still in the session on a fresh load was never taken by 入力市町村,
                ' which removes it; each listed file that still exists is deleted and the key
                ' dropped so a new run starts with no stale file.
                UPFILE = Session("月FMENU1_FILE")
                If Not UPFILE Is Nothing Then
                    For I = 0 To UPFILE.Length - 1
                        ' PATH and FNAME are joined with a backslash here, the same way 入力市町村チェック
                        ' built the path when it saved the file.
                        If File.Exists(UPFILE(I).PATH & "\" & UPFILE(I).FNAME) Then
                            File.Delete(UPFILE(I).PATH & "\" & UPFILE(I).FNAME)
                        End If
                    Next
                End If
                Session.Remove("月FMENU1_FILE")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the first screen: fixed settings, hidden copies of the session values, display text
    ''' for the month and names, then the optional restore and finally the message line.
    ''' </summary>
    Private Sub MIENAI_SET_FIRST()

        Dim wareki As String = ""
        bodyid.Style("background-color") = "#F0F8F1"

        運用.Value = "1"
        ﾈｯﾄ選択.Value = cm.Refer("運用環境", "NETSELECT", "", "")
        NETREPORT.Value = cm.Refer("運用環境", "NETREPORT", "", "")
        NETWORK.Value = cm.Refer("運用環境", "NETWORK", "", "")

        'テキスト属性
        TNAME.ReadOnly = True
        HNAME.ReadOnly = True

        ' With 運用 at 1, FileUp市 is the visible upload control, and it is the one 入力市町村チェック reads.
        If 運用.Value = "1" Then
            FileUp市.Visible = True
            FileUp県.Visible = False
        Else
            FileUp市.Visible = False
            FileUp県.Visible = True
        End If

        処理対象年月.Attributes.Add("onfocus", "this.select();")
        処理対象年月.Focus()

        ' These hidden fields give later postbacks the session values, because the page fields are
        ' filled only on the first load.
        userid.Value = guserid
        menu.Value = gmenu
        ｽｳﾁ16.Value = gｽｳﾁ16
        ｽｳﾁ21.Value = gｽｳﾁ21
        TCD_SV.Value = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        HCD_SV.Value = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        年度_SV.Value = gﾈﾝﾄﾞ

        opt1.Value = gopt1

        wareki = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")
        wareki = wareki.Substring(0, 2) & wareki.Substring(3, wareki.Length - 1 - 2).Trim()

        年月.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")
        処理対象年月.Text = gﾈﾝｹﾞﾂ.ToString("yyyy/MM")

        ' TCD is padded to two digits and HCD to three, e.g. 7 becomes 07 and 12 becomes 012, and
        ' the padded texts go straight into the filter strings of the name lookups.
        TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
        TNAME.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
        If 運用.Value = "1" Then
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNAME.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " AND HCD = " & HCD.Text, "")
        End If

        ' SKIP_FLG is True only for this span; HOUKOKU_CHK and the line after the restore both set
        ' it back to False.
        SKIP_FLG = True
        終了.OnClientClick = ""

        'ボタンセットを決定

        Call HOUKOKU_CHK()

        ' The TFDMENU session entry is the signal to restore; MIENAI_LOAD copies saved values into
        ' the controls and then removes that entry, so the restore happens once.
        If Not Session("TFDMENU") Is Nothing Then

            MIENAI_LOAD()

        End If

        'CheckBox処理
        SKIP_FLG = False

        ' MES_DSP runs last so the message line is set after any restore.
        MES_DSP()

    End Sub

    ''' <summary>
    ''' Captures the current screen into a new Param_Struct and stores it under TFDMENU, replacing
    ''' any earlier entry, so a later first load sees the key and restores.
    ''' </summary>
    Private Sub MIENAI_SAVE()

        Dim wPM As Param_Struct = New Param_Struct

        wPM.pUserId = userid.Value
        wPM.p年月 = 年月.Text
        wPM.pTCD = TCD.Text
        wPM.pTNAME = TNAME.Text
        wPM.pHCD = HCD.Text
        wPM.pHNAME = HNAME.Text
        wPM.p開始年月 = 処理対象年月.Text

        wPM.pTCD_SV = TCD_SV.Value
        wPM.pHCD_SV = HCD_SV.Value

        If Not Session("TFDMENU") Is Nothing Then
            Session.Remove("TFDMENU")
        End If
        Session.Add("TFDMENU", wPM)

    End Sub

    ''' <summary>
    ''' Copies a saved Param_Struct back into the controls; it reads the GFDMENU1 session entry and
    ''' afterwards removes the TFDMENU entry that caused the call.
    ''' </summary>
    Private Sub MIENAI_LOAD()

        Dim wPM As Param_Struct = New Param_Struct

        ' CType of a missing session entry to a Structure gives a default instance, whose string
        ' fields are Nothing.
        wPM = CType(Session("GFDMENU1"), Param_Struct)

        userid.Value = wPM.pUserId
        年月.Text = wPM.p年月
        TCD.Text = wPM.pTCD
        TNAME.Text = wPM.pTNAME
        HCD.Text = wPM.pHCD
        HNAME.Text = wPM.pHNAME
        処理対象年月.Text = wPM.p開始年月

        TCD_SV.Value = wPM.pTCD_SV
        HCD_SV.Value = wPM.pHCD_SV

        If Not Session("TFDMENU") Is Nothing Then
            Session.Remove("TFDMENU")
        End If

    End Sub
    ''' <summary>
    ''' Second stage of the import, chosen by the hidden 処理 value that 確認処理 or an earlier pass set.
    ''' 入力市町村 performs the load; 入力済確認 either asks to overwrite (result 1), switches 処理 to 入力市町村 and
    ''' returns so the next Button3 postback imports without deleting (result 0), or, for any other
    ''' result, falls through and clears 処理.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        If 処理.Value = "入力市町村" Then
            Call 入力市町村()
            実行中.Hide()
        End If
        If 処理.Value = "入力済確認" Then
            Dim rtn As Integer = 入力済確認()
            ' DEL is reset to 0 after each check, so a delete before import happens only when the
            ' user confirms the overwrite dialog, where 確認処理 sets DEL to 1.
            DEL.Value = "0"
            実行中.Hide()
            ' Result 1 means TFPDDATA already holds nonzero DIV 1 rows for this month; 確認番号 3
            ' marks the dialog so 確認処理 routes the answer to the overwrite path.
            If rtn = 1 Then
                確認MES1.Text = "連合会データが既に読み込まれています。"
                確認MES2.Text = "　再度、読み込んでもよろしいですか？"
                確認番号.Value = 3
                確認YesNo.Show()
            End If
            ' Exit Sub skips the clearing line below so 処理 keeps 入力市町村 for the following postback;
            ' 入力済確認 also returns 0 when the upload list is missing from the session.
            If rtn = 0 Then
                処理.Value = "入力市町村"
                Exit Sub
            End If
        End If
        処理.Value = ""

    End Sub
    ''' <summary>
    ''' ret through ret6 are checked in order and the first non-empty one becomes the 処理1 text; only
    ''' ret2 is assigned, so the line shows the CSV import message, and giving an earlier ret a
    ''' value would take priority over it.
    ''' </summary>
    Private Sub MES_DSP()
        Dim ret As String = ""
        Dim ret1 As String = ""
        Dim ret2 As String = ""
        Dim ret3 As String = ""
        Dim ret4 As String = ""
        Dim ret5 As String = ""
        Dim ret6 As String = ""

        ret2 = "データを読み込みます。（ＣＳＶ形式）"

        If ret <> "" Then
            処理1.Text = ret
            Exit Sub
        End If
        If ret1 <> "" Then
            処理1.Text = ret1
            Exit Sub
        End If
        If ret2 <> "" Then
            処理1.Text = ret2
            Exit Sub
        End If
        If ret3 <> "" Then
            処理1.Text = ret3
            Exit Sub
        End If
        If ret4 <> "" Then
            処理1.Text = ret4
            Exit Sub
        End If
        If ret5 <> "" Then
            処理1.Text = ret5
            Exit Sub
        End If
        If ret6 <> "" Then
            処理1.Text = ret6
            Exit Sub
        End If
        処理1.Text = ""
    End Sub
    ''' <summary>
    ''' Leaves the page without touching the uploaded file or the session list.
    ''' </summary>
    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click
        Response.Redirect("TG00画.aspx")
    End Sub
    ''' <summary>
    ''' Only lowers SKIP_FLG; MIENAI_SET_FIRST calls it at the point where the button set is chosen.
    ''' </summary>
    Private Sub HOUKOKU_CHK()
        'CheckBox処理
        SKIP_FLG = False
    End Sub

    '「読込」ボタン
    Protected Sub Button1_Click(sender As Object, e As EventArgs) Handles 実行.Click

        ' Button1_Click handles 実行 despite its name. The month text plus /01 gives a full date
        ' string, e.g. yyyy/MM becomes yyyy/MM/01, which IsDate then checks.
        Dim wdate As String = 処理対象年月.Text & "/01"

        ' UPFILE starts each run as one blank entry; 入力市町村チェック resizes it to hold the saved upload
        ' before storing it in the session.
        UPFILE = New tag_FILE() {New tag_FILE}
        UPFILE(0).Initialize()

        ' Each failed check writes MSG_STR with MSG_KBN 1, the pair every error path on this page
        ' uses, puts focus back on the month box and stops before any upload.
        If 処理対象年月.Text = "" Then
            MSG_STR.Value = "処理年月が未入力です。"
            MSG_KBN.Value = "1"
            処理対象年月.Focus()
            Exit Sub
        End If
        If IsDate(wdate) = False Then
            MSG_STR.Value = "年月に誤りがあります。"
            MSG_KBN.Value = "1"
            処理対象年月.Focus()
            Exit Sub
        End If

        ' Only a checked and saved upload opens the first dialog; 確認番号 2 tells 確認処理 that a yes
        ' leads to the existing-data check.
        If 入力市町村チェック() = True Then
            確認MES1.Text = "　　　　　　「連合会」データ入力処理を行います。"
            確認MES2.Text = ""
            確認番号.Value = 2
            確認YesNo.Show()
        End If

    End Sub
    ''' <summary>
    ''' Turns the dialog's Button2 answer into a 処理 value for the next Button3 postback: 2 asks for
    ''' the existing-data check, 3 asks for the import with DEL 1 so old rows are deleted first. Any
    ''' other 確認番号 changes nothing.
    ''' </summary>
    Private Sub 確認処理(sender As Object, e As EventArgs) Handles Button2.Click

        If 確認番号.Value = 2 Then
            処理.Value = "入力済確認"
        End If
        If 確認番号.Value = 3 Then
            処理.Value = "入力市町村"
            DEL.Value = "1"
        End If
    End Sub
    ''【ｷｬﾝｾﾙ】アップロードファイルを削除する
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Button4 is the cancel path and does the same cleanup as Page_Load: each listed file that
        ' still exists is deleted, the session key is dropped and YES処理 is cleared.
        If Not Session("月FMENU1_FILE") Is Nothing Then
            UPFILE = Session("月FMENU1_FILE")
            If Not UPFILE Is Nothing Then
                For I = 0 To UPFILE.Length - 1
                    If File.Exists(UPFILE(I).PATH & "\" & UPFILE(I).FNAME) Then
                        File.Delete(UPFILE(I).PATH & "\" & UPFILE(I).FNAME)
                    End If
                Next
            End If
            Session.Remove("月FMENU1_FILE")
        End If
        YES処理.Value = ""
    End Sub

    ''' <summary>
    ''' One uploaded file. FNAME starts with a slash, so PATH &amp; FNAME in 入力済確認 and 入力市町村 forms
    ''' the full path without another separator.
    ''' </summary>
    Private Structure tag_FILE
        Public PATH As String       'サーバのフォルダー
        Public FNAME As String      'サーバファイル名
        Public MOTO As String       '入力のフルパス
        Public Sub Initialize()
            PATH = ""
            FNAME = ""
            MOTO = ""
        End Sub
    End Structure
    ''' <summary>
    ''' Page instances are rebuilt per request, so UPFILE carries nothing between postbacks; the
    ''' array stored in Session("月FMENU1_FILE") is what 入力済確認, 入力市町村, Button4_Click and Page_Load
    ''' read.
    ''' </summary>
    Private UPFILE() As tag_FILE
    ''' <summary>
    ''' Checks the chosen file and saves it to the server. The result is True only when the file
    ''' passed every check and was saved and recorded in the session; the function value starts
    ''' False, so an exception caught by the outer handler also returns False.
    ''' </summary>
    Private Function 入力市町村チェック() As Boolean

        入力市町村チェック = False

        Dim wTCD As String = ""         '都道府県番号
        Dim wHCD As String = ""         '保険者番号

        Dim iFC As Integer = -1         'ファイル数カウント

        Dim gTgmvp1Path As String = System.Configuration.ConfigurationManager.AppSettings("WorkPath")

        Try

            '()内処理
            wTCD = Val(TCD.Text).ToString("00")
            ' Val turns the screen codes into numbers and the formats pad them, e.g. TCD 7 and HCD
            ' 12 give 07 and 012; text with no leading digits gives 0, so 00 or 000.
            wHCD = Val(HCD.Text).ToString("000")

            'ファイルの存在チェック
            If FileUp市.FileName.Length = 0 Then
                MSG_STR.Value = "入力ファイルを選択して下さい。"
                MSG_KBN.Value = "1"
                Return False
            End If

            ' A name shorter than four characters cannot hold the .csv extension, and this check
            ' also keeps the Substring below from getting a negative start.
            If FileUp市.FileName.Length < 4 Then
                MSG_STR.Value = "正しい入力ファイルを選択して下さい。"
                MSG_KBN.Value = "1"
                Return False
            End If
            ' The extension test ignores case, so a name ending in .CSV or .Csv passes.
            If FileUp市.FileName.Substring(FileUp市.FileName.Length - 4, 4).ToLower <> ".csv" Then
                MSG_STR.Value = "ＣＳＶファイルを選択して下さい。"
                MSG_KBN.Value = "1"
                Return False
            End If
            ' The name must equal TG, the padded TCD and HCD, the month as yyyyMM and .CSV,
            ' compared after ToUpper; e.g. TCD 07, HCD 012 and month yyyy/MM need
            ' TG07012yyyyMM.CSV in any case. DateTime.Parse here relies on Button1_Click having
            ' already checked the same month string with IsDate.
            If FileUp市.FileName.ToUpper <> "TG" & wTCD & wHCD & DateTime.Parse(処理対象年月.Text & "/01").ToString("yyyyMM") & ".CSV" Then
                MSG_STR.Value = "指定した年月のＣＳＶファイルを選択して下さい。"
                MSG_KBN.Value = "1"
                Return False
            End If

            ' The server name joins the codes with the current date and time to the second and
            ' ends in up, e.g. /DATA_07012_yyyyMMdd_HHmmssup, keeping the leading slash in FNAME.
            Dim gFname上 As String = "/DATA_" & wTCD & wHCD & "_" & DateTime.Now.ToString("yyyyMMdd") & "_" & DateTime.Now.ToString("HHmmss") & "up"

            Try
                ' SaveAs writes under the WorkPath app setting; any failure here gives the upload
                ' error message and False, and nothing is added to the session.
                FileUp市.PostedFile.SaveAs(gTgmvp1Path & "\" & gFname上)

                ' iFC starts at -1, so the first file lands at index 0 and ReDim Preserve sizes
                ' UPFILE to exactly one entry.
                iFC = iFC + 1
                ReDim Preserve UPFILE(iFC)
                UPFILE(iFC).Initialize()
                UPFILE(iFC).PATH = gTgmvp1Path
                UPFILE(iFC).FNAME = gFname上
                UPFILE(iFC).MOTO = FileUp市.FileName

                ' The new list replaces any earlier one in the session, so only the latest upload
                ' is tracked.
                If iFC > -1 Then
                    If Not Session("月FMENU1_FILE") Is Nothing Then
                        Session.Remove("月FMENU1_FILE")
                    End If
                    Session.Add("月FMENU1_FILE", UPFILE)
                End If
            Catch ex As Exception
                MSG_STR.Value = "サーバーへのファイルアップロードに失敗しました。"
                MSG_KBN.Value = "1"
                Return False
            End Try

            Return True

        Catch ex As Exception
            ' Errors outside the save block surface as ERR: plus the exception text, while the
            ' function value stays False.
            MSG_STR.Value = "ERR:" & ex.Message
            MSG_KBN.Value = "1"
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Checks whether the month already holds data before importing. Returns 0 when TFPDDATA_件数
    ''' finds no matching rows and also when the upload list is missing from the session, 1 when
    ''' matching rows exist, and 9 when the CSV yields no records or anything throws; no transaction
    ''' is opened here.
    ''' </summary>
    Private Function 入力済確認() As Integer

        Dim wTCD As String = ""         '都道府県番号
        Dim wHCD As String = ""         '保険者番号
        Dim wTUKI As String = ""

        Dim rtnV As Integer = 9
        Dim wCM As ClsCommon = New ClsCommon
        Dim FD As PelneniaTransferCsvExporter = New PelneniaTransferCsvExporter

        ' FC_open records that Connect succeeded, so Finally disconnects only an opened
        ' connection; the early returns rely on Finally, and the success path clears the flag
        ' after its own Disconnect so the connection is not closed twice.
        Dim FC_open As Boolean = False
        入力済確認 = 9

        Dim WPATH As String = ""
        Dim WFNAME As String = ""

        Try

            wTCD = Val(TCD.Text).ToString("00")
            wHCD = Val(HCD.Text).ToString("000")

            UPFILE = New tag_FILE() {New tag_FILE}
            UPFILE(0).Initialize()
            ' Only the first listed file is used, and the list stays in the session because 入力市町村
            ' still needs it.
            If Not Session("月FMENU1_FILE") Is Nothing Then
                UPFILE = Session("月FMENU1_FILE")
            Else
                MSG_STR.Value = "ERR : Nothing Session '月FMENU1_FILE'"
                MSG_KBN.Value = "1"
                Return 0
            End If
            WPATH = UPFILE(0).PATH
            WFNAME = UPFILE(0).FNAME

            wTUKI = 処理対象年月.Text & "/01"

            FD.Database.Connect("kokuho")
            FC_open = True

            ' RecordCount is zeroed and the work area prepared before TFPD読込, so the count
            ' reflects only this file.
            FD.RecordCount = 0
            'ワーク作成
            FD.WORK_SET()

            Call FD.TFPD読込(WPATH & WFNAME)

            If FD.RecordCount > 0 Then

                ' TUKI is passed as the yyyy/MM/01 text and the codes as numbers, so the query
                ' compares TCD and HCD numerically; e.g. 07 and 012 become 7 and 12.
                rtnV = TFPDDATA_件数(FD, Val(wTCD), Val(wHCD), wTUKI)
                If rtnV <> 0 Then
                    Return rtnV
                End If

            Else
                ' A file with no records stops the flow with result 9, which Button3_Click handles
                ' by clearing 処理.
                MSG_STR.Value = "処理を中断しました。"
                MSG_KBN.Value = "1"
                Return 9
            End If

            If FC_open = True Then
                FC_open = False
                FD.Database.Disconnect()
            End If

            Return 0

        Catch ex As Exception
            MSG_STR.Value = "ERR:" & ex.Message
            MSG_KBN.Value = "1"
            Return 9
        Finally
            If FC_open = True Then
                FD.Database.Disconnect()
            End If
        End Try

    End Function
    ''' <summary>
    ''' Counts TFPDDATA rows for the codes and month with DIV 1 and a nonzero T51+T52+T53. Returns 0
    ''' for a zero count and 9 on an exception; otherwise the function value set to 1 at the start
    ''' is returned, which covers any positive count.
    ''' </summary>
    Private Function TFPDDATA_件数(ByRef FD As PelneniaTransferCsvExporter, ByVal TCD As Integer, ByVal HCD As Integer, ByVal TUKI As String) As Integer

        Dim SqlCmd As String = ""
        Dim Ds As OdbcDataReader = Nothing
        TFPDDATA_件数 = 1

        Try
            '件数を求める
            SqlCmd = ""
            SqlCmd = SqlCmd & " SELECT COUNT(*) AS CNT"
            SqlCmd = SqlCmd & " FROM TFPDDATA"
            SqlCmd = SqlCmd & " WHERE TCD=" & TCD
            SqlCmd = SqlCmd & "   AND HCD=" & HCD
            ' Single quotes in TUKI are doubled so the month stays one SQL string literal.
            SqlCmd = SqlCmd & "   AND TUKI='" & Replace(TUKI, "'", "''") & "'"
            SqlCmd = SqlCmd & "   AND DIV=1"
            SqlCmd = SqlCmd & "   AND T51+T52+T53+0<>0"
            Ds = FD.Database.ExecuteSql2(SqlCmd, -1)

            ' COUNT(*) returns one row even when nothing matches, so the CNT test decides the
            ' result.
            If Ds.HasRows Then
                Ds.Read()
                If Ds("CNT") = 0 Then
                    Return 0
                End If
            End If

        Catch ex As Exception
            MSG_STR.Value = "ERR:" & ex.Message
            MSG_KBN.Value = "1"
            Return 9
        End Try

    End Function
    ''' <summary>
    ''' Fills the work array for each CSV row before the selection is saved: sequence number, year
    ''' start, month, codes and a DIV band. SortWork is indexed as (column, row), and the loop stops
    ''' at the first row whose columns 13 to 22 are all empty, so rows after such a row are never
    ''' numbered.
    ''' </summary>
    Private Function TFPD更新(ByRef FD As PelneniaTransferCsvExporter, ByVal TCD As Integer, ByVal HCD As Integer, ByVal TUKI As String) As Boolean

        Dim li As Integer = 0
        Dim dt As Date
        Dim sMotouki As String = ""

        TFPD更新 = False

        Try

            For I = 0 To FD.SortWork.GetLength(1) - 1
                If FD.SortWork(13, I) = "" And _
                   FD.SortWork(14, I) = "" And _
                   FD.SortWork(15, I) = "" And _
                   FD.SortWork(16, I) = "" And _
                   FD.SortWork(17, I) = "" And _
                   FD.SortWork(18, I) = "" And _
                   FD.SortWork(19, I) = "" And _
                   FD.SortWork(20, I) = "" And _
                   FD.SortWork(21, I) = "" And _
                   FD.SortWork(22, I) = "" Then Exit For
                ' The year start depends on the month: above 5 keeps the TUKI year, 5 or below
                ' takes the year before; e.g. yyyy/06/01 gives yyyy/01/01, while yyyy/04/01 gives
                ' the previous year's /01/01.
                dt = DateTime.Parse(TUKI)
                If Val(dt.ToString("MM")) > 5 Then
                    dt = DateTime.Parse(TUKI)
                    sMotouki = dt.ToString("yyyy") & "/01/01"
                Else
                    dt = DateAdd(DateInterval.Year, -1, DateTime.Parse(TUKI))
                    sMotouki = dt.ToString("yyyy") & "/01/01"

                End If

                ' li counts only the rows actually processed, starting at 1, and becomes column 5
                ' and the basis of the band in column 9.
                li = li + 1
                ' Columns 0 and 1 hold era forms from FD.GetWareki2, with JJ for the year start
                ' and JJMM for the month; columns 29 and 30 keep the same two dates as plain
                ' strings.
                FD.SortWork(0, I) = FD.GetWareki2(DateTime.Parse(sMotouki), "JJ")
                FD.SortWork(1, I) = FD.GetWareki2(DateTime.Parse(TUKI), "JJMM")
                FD.SortWork(2, I) = TCD
                FD.SortWork(3, I) = HCD
                FD.SortWork(4, I) = "電"
                FD.SortWork(5, I) = li
                FD.SortWork(6, I) = 1

                ' Rows are split into bands of 17 by li: 1-17 to 1, 18-34 to 2, 35-51 to 3, 52-68
                ' to 4, and 69 onward all to 5; e.g. li 20 gets 2 and li 90 gets 5. These match
                ' the DIV values 1 to 5 that 入力市町村 prepares.
                Select Case True
                    Case (li >= 1 And li <= 17)
                        FD.SortWork(9, I) = "1"
                    Case (li >= 18 And li <= 34)
                        FD.SortWork(9, I) = "2"
                    Case (li >= 35 And li <= 51)
                        FD.SortWork(9, I) = "3"
                    Case (li >= 52 And li <= 68)
                        FD.SortWork(9, I) = "4"
                    Case (li >= 69)
                        FD.SortWork(9, I) = "5"
                End Select
                FD.SortWork(29, I) = sMotouki
                FD.SortWork(30, I) = TUKI

            Next

        Catch ex As Exception
            MSG_STR.Value = "ERR:" & ex.Message
            MSG_KBN.Value = "1"
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Runs the import in one transaction: take the upload list out of the session, connect and
    ''' begin, prepare the work area, optionally delete the month, read the CSV, number its rows,
    ''' save the selection, make sure each DIV row exists, run the group updates and TGFD更 passes,
    ''' then commit, log and report. An exception that reaches this method rolls back, and the
    ''' function value is True only after a completed import.
    ''' </summary>
    Private Function 入力市町村() As Boolean

        Dim wTCD As String = ""         '都道府県番号
        Dim wHCD As String = ""         '保険者番号
        Dim wTUKI As String = ""        '処理年月

        Dim wCM As ClsCommon = New ClsCommon
        Dim FD As PelneniaTransferCsvExporter = New PelneniaTransferCsvExporter
        Dim O_DBC As New ClsKousin月年

        ' FD_aft marks an open transaction and FC_open an open connection; each is cleared after
        ' its commit or disconnect so the Catch and Finally blocks undo only what is still open.
        Dim FD_aft As Boolean = False
        Dim FC_open As Boolean = False

        入力市町村 = False

        Dim WPATH As String = ""
        Dim WFNAME As String = ""

        Try

            wTCD = Val(TCD.Text).ToString("00")
            wHCD = Val(HCD.Text).ToString("000")

            If wHCD = "000" Then
                wHCD = ""
            End If

            UPFILE = New tag_FILE() {New tag_FILE}
            UPFILE(0).Initialize()
            ' The list is removed from the session as it is taken, so running the import again
            ' needs a new upload.
            If Not Session("月FMENU1_FILE") Is Nothing Then
                UPFILE = Session("月FMENU1_FILE")
                Session.Remove("月FMENU1_FILE")
            Else
                MSG_STR.Value = "ERR : Nothing Session '月FMENU1_FILE'"
                MSG_KBN.Value = "1"
                Return False
            End If
            WPATH = UPFILE(0).PATH
            WFNAME = UPFILE(0).FNAME

            wTUKI = 処理対象年月.Text & "/01"

            FD.Database.Connect("kokuho")

            FC_open = True

            ' Everything from the delete through the TGFD更 passes is issued on FD.Database after
            ' BeginTransaction, so the rollback in Catch covers any of it when an exception
            ' reaches this method.
            FD.Database.BeginTransaction()
            FD_aft = True

            FD.RecordCount = 0
            'ワーク作成
            FD.WORK_SET()

            ' DEL is 1 only after the overwrite dialog was confirmed, so existing rows for the
            ' codes and month are deleted before the new file is read.
            If DEL.Value = "1" Then
                Call TAFPD削(FD, wTUKI, CInt(wTCD), CInt(wHCD))
            End If

            Call FD.TFPD読込(WPATH & WFNAME)

            ' The order matters: TFPD更新 must fill li and the DIV bands before
            ' SaveSortWorkSelection, and the five TFPD出力 calls create any missing DIV row before
            ' the group updates run.
            If FD.RecordCount > 0 Then

                Call TFPD更新(FD, CInt(wTCD), CInt(wHCD), wTUKI)
                Call FD.SaveSortWorkSelection() '年度ができた後に

                ' Each call inserts a zero-filled row for one DIV only when the month has no row
                ' for it yet, so after the five calls DIV 1 to 5 each exist when the codes are
                ' found in 保険者マスタ.
                Call TFPD出力(FD, wTUKI, CInt(wTCD), CInt(wHCD), 1)
                Call TFPD出力(FD, wTUKI, CInt(wTCD), CInt(wHCD), 2)
                Call TFPD出力(FD, wTUKI, CInt(wTCD), CInt(wHCD), 3)
                Call TFPD出力(FD, wTUKI, CInt(wTCD), CInt(wHCD), 4)
                Call TFPD出力(FD, wTUKI, CInt(wTCD), CInt(wHCD), 5)

                ' Each group call receives five li numbers 17 apart, one from each DIV band set by
                ' TFPD更新, e.g. group 1 gets 1, 18, 35, 52 and 69; the seventeen calls together
                ' cover every li from 1 to 85.
                Call FD.UpdateTfpdGroup1("1", "18", "35", "52", "69")
                Call FD.UpdateTfpdGroup2("2", "19", "36", "53", "70")
                Call FD.UpdateTfpdGroup3("3", "20", "37", "54", "71")
                Call FD.UpdateTfpdGroup4("4", "21", "38", "55", "72")
                Call FD.UpdateTfpdGroup5("5", "22", "39", "56", "73")
                Call FD.UpdateTfpdGroup6("6", "23", "40", "57", "74")
                Call FD.UpdateTfpdGroup7("7", "24", "41", "58", "75")
                Call FD.UpdateTfpdGroup8("8", "25", "42", "59", "76")
                Call FD.UpdateTfpdGroup9("9", "26", "43", "60", "77")
                Call FD.UpdateFpdBlock010("10", "27", "44", "61", "78")
                Call FD.UpdateFpdBlock011("11", "28", "45", "62", "79")
                Call FD.UpdateFpdBlock012("12", "29", "46", "63", "80")
                Call FD.UpdateFpdBlock013("13", "30", "47", "64", "81")
                Call FD.UpdateFpdBlock014("14", "31", "48", "65", "82")
                Call FD.UpdateFpdBlock015("15", "32", "49", "66", "83")
                Call FD.UpdateFpdBlock016("16", "33", "50", "67", "84")
                Call FD.UpdateFpdBlock017("17", "34", "51", "68", "85")


                'ワークからTFGD
                Call FD.TGFD更(wTUKI, CInt(wTCD), CInt(wHCD), 1)
                ' The TGFD更 calls, one for each DIV from 1 to 5, run only after all group updates
                ' have been issued.
                Call FD.TGFD更(wTUKI, CInt(wTCD), CInt(wHCD), 2)
                Call FD.TGFD更(wTUKI, CInt(wTCD), CInt(wHCD), 3)
                Call FD.TGFD更(wTUKI, CInt(wTCD), CInt(wHCD), 4)
                Call FD.TGFD更(wTUKI, CInt(wTCD), CInt(wHCD), 5)

                ' Commit comes before the log entry and the completion message, so an exception
                ' from Log_Put leaves the data committed and only reports the error.
                If FD_aft = True Then
                    FD.Database.CommitTransaction()
                    FD_aft = False
                End If
                If FC_open = True Then
                    FC_open = False
                    FD.Database.Disconnect()
                End If
            Else
                ' With no records the import stops with the interrupted message and False; the
                ' Finally block still closes the connection.
                MSG_STR.Value = "処理を中断しました。"
                MSG_KBN.Value = "1"
                Return False
            End If

            ' Log_Put records the user, the month twice, the HNAME text and fixed labels for a
            ' normal end.
            wCM.Log_Put(userid.Value, wTUKI, wTUKI, HNAME.Text, "連合会フロッピィ処理", "データ入力処理（正常終了）", "")

            MSG_STR.Value = "「連合会」データ入力処理が完了しました。"
            MSG_KBN.Value = "1"

            If FC_open = True Then
                FC_open = False
                FD.Database.Disconnect()
            End If
            Return True

        Catch ex As Exception
            If FD_aft = True Then
                FD_aft = False
                FD.Database.RollbackTransaction()
            End If
            MSG_STR.Value = "ERR:" & ex.Message
            MSG_KBN.Value = "1"
        Finally
            If FC_open = True Then
                FD.Database.Disconnect()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Deletes every TFPDDATA row for the codes and month, whatever its DIV, on the FD.Database
    ''' that 入力市町村 opened a transaction on. Returns True only after ExecuteSql5 returns; an
    ''' exception sets the error message and leaves False.
    ''' </summary>
    Private Function TAFPD削(ByVal FD As PelneniaTransferCsvExporter, ByVal TUKI As String, ByVal TCD As Integer, ByVal HCD As Integer) As Boolean

        Dim SQLCMD As String = ""

        TAFPD削 = False

        Try

            SQLCMD = ""
            SQLCMD = SQLCMD & " DELETE FROM TFPDDATA"
            SQLCMD = SQLCMD & " WHERE TCD=" & TCD
            SQLCMD = SQLCMD & "   AND HCD=" & HCD
            SQLCMD = SQLCMD & "   AND TUKI='" & Replace(TUKI, "'", "''") & "'"

            FD.Database.ExecuteSql5(SQLCMD, -1)

            TAFPD削 = True

        Catch ex As Exception
            MSG_STR.Value = "ERR:" & ex.Message
            MSG_KBN.Value = "1"
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Makes sure a TFPDDATA row exists for one DIV of the month: the SELECT returns the 保険者マスタ
    ''' rows for the codes only while no row with that DIV and TUKI exists, and one zero-filled row
    ''' is inserted for each row returned.
    ''' </summary>
    Private Function TFPD出力(ByVal FD As PelneniaTransferCsvExporter, ByVal TUKI As String, ByVal TCD As Integer, ByVal HCD As Integer, ByVal DIV As Integer) As Boolean

        Dim rDs As OdbcDataReader = Nothing
        Dim SQLCMD As String = ""
        Dim SyoDate As String = ""

        TFPD出力 = False


        ' Same year-start rule as TFPD更新: a month above 5 keeps the TUKI year, otherwise the
        ' previous year is used, and the result is always a /01/01 date.
        If Val(DateTime.Parse(TUKI).ToString("MM")) > 5 Then
            SyoDate = DateTime.Parse(TUKI).ToString("yyyy") & "/01/01"
        Else
            SyoDate = DateAdd(DateInterval.Year, -1, DateTime.Parse(TUKI)).ToString("yyyy") & "/01/01"
        End If

        Try

            SQLCMD = ""
            SQLCMD = SQLCMD & " SELECT * FROM 保険者マスタ"
            SQLCMD = SQLCMD & " WHERE TCD=" & TCD
            SQLCMD = SQLCMD & "   AND HCD=" & HCD
            SQLCMD = SQLCMD & "   AND NOT EXISTS(SELECT TUKI FROM TFPDDATA WHERE TCD=" & TCD & " AND HCD=" & HCD & " AND DIV=" & DIV & " AND TUKI='" & Replace(TUKI, "'", "''") & "')"
            ' The NOT EXISTS subquery does not depend on the master row, so either every matching
            ' master row comes back or none does.
            rDs = FD.Database.ExecuteSql2(SQLCMD, -1)

            ' HasRows guards the loop; an empty result inserts nothing and the function still
            ' returns True.
            If rDs.HasRows Then
                While rDs.Read

                    SQLCMD = ""
                    ' The column list holds NENDO through DIV, 180 T columns from T11 to T288,
                    ' then SEL and CDATE; the VALUES part must keep the same count and order.
                    SQLCMD = SQLCMD & " INSERT INTO TFPDDATA"
                    SQLCMD = SQLCMD & " ( NENDO"
                    SQLCMD = SQLCMD & "  ,TUKI"
                    SQLCMD = SQLCMD & "  ,TCD"
                    SQLCMD = SQLCMD & "  ,HCD"
                    SQLCMD = SQLCMD & "  ,DIV"
                    SQLCMD = SQLCMD & "  ,T11"
                    SQLCMD = SQLCMD & "  ,T12"
                    SQLCMD = SQLCMD & "  ,T13"
                    SQLCMD = SQLCMD & "  ,T21"
                    SQLCMD = SQLCMD & "  ,T22"
                    SQLCMD = SQLCMD & "  ,T23"
                    SQLCMD = SQLCMD & "  ,T31"
                    SQLCMD = SQLCMD & "  ,T32"
                    SQLCMD = SQLCMD & "  ,T33"
                    SQLCMD = SQLCMD & "  ,T41"
                    SQLCMD = SQLCMD & "  ,T42"
                    SQLCMD = SQLCMD & "  ,T43"
                    SQLCMD = SQLCMD & "  ,T51"
                    SQLCMD = SQLCMD & "  ,T52"
                    SQLCMD = SQLCMD & "  ,T53"
                    SQLCMD = SQLCMD & "  ,T54"
                    SQLCMD = SQLCMD & "  ,T55"
                    SQLCMD = SQLCMD & "  ,T56"
                    SQLCMD = SQLCMD & "  ,T57"
                    SQLCMD = SQLCMD & "  ,T58"
                    SQLCMD = SQLCMD & "  ,T61"
                    SQLCMD = SQLCMD & "  ,T62"
                    SQLCMD = SQLCMD & "  ,T63"
                    SQLCMD = SQLCMD & "  ,T64"
                    SQLCMD = SQLCMD & "  ,T65"
                    SQLCMD = SQLCMD & "  ,T66"
                    SQLCMD = SQLCMD & "  ,T67"
                    SQLCMD = SQLCMD & "  ,T68"
                    SQLCMD = SQLCMD & "  ,T71"
                    SQLCMD = SQLCMD & "  ,T72"
                    SQLCMD = SQLCMD & "  ,T73"
                    SQLCMD = SQLCMD & "  ,T74"
                    SQLCMD = SQLCMD & "  ,T75"
                    SQLCMD = SQLCMD & "  ,T76"
                    SQLCMD = SQLCMD & "  ,T77"
                    SQLCMD = SQLCMD & "  ,T78"
                    SQLCMD = SQLCMD & "  ,T81"
                    SQLCMD = SQLCMD & "  ,T82"
                    SQLCMD = SQLCMD & "  ,T83"
                    SQLCMD = SQLCMD & "  ,T84"
                    SQLCMD = SQLCMD & "  ,T85"
                    SQLCMD = SQLCMD & "  ,T86"
                    SQLCMD = SQLCMD & "  ,T87"
                    SQLCMD = SQLCMD & "  ,T88"
                    SQLCMD = SQLCMD & "  ,T91"
                    SQLCMD = SQLCMD & "  ,T92"
                    SQLCMD = SQLCMD & "  ,T93"
                    SQLCMD = SQLCMD & "  ,T94"
                    SQLCMD = SQLCMD & "  ,T95"
                    SQLCMD = SQLCMD & "  ,T96"
                    SQLCMD = SQLCMD & "  ,T97"
                    SQLCMD = SQLCMD & "  ,T98"
                    SQLCMD = SQLCMD & "  ,T101"
                    SQLCMD = SQLCMD & "  ,T102"
                    SQLCMD = SQLCMD & "  ,T103"
                    SQLCMD = SQLCMD & "  ,T104"
                    SQLCMD = SQLCMD & "  ,T105"
                    SQLCMD = SQLCMD & "  ,T106"
                    SQLCMD = SQLCMD & "  ,T107"
                    SQLCMD = SQLCMD & "  ,T108"
                    SQLCMD = SQLCMD & "  ,T111"
                    SQLCMD = SQLCMD & "  ,T112"
                    SQLCMD = SQLCMD & "  ,T113"
                    SQLCMD = SQLCMD & "  ,T114"
                    SQLCMD = SQLCMD & "  ,T115"
                    SQLCMD = SQLCMD & "  ,T116"
                    SQLCMD = SQLCMD & "  ,T117"
                    SQLCMD = SQLCMD & "  ,T118"
                    SQLCMD = SQLCMD & "  ,T121"
                    SQLCMD = SQLCMD & "  ,T122"
                    SQLCMD = SQLCMD & "  ,T123"
                    SQLCMD = SQLCMD & "  ,T124"
                    SQLCMD = SQLCMD & "  ,T125"
                    SQLCMD = SQLCMD & "  ,T126"
                    SQLCMD = SQLCMD & "  ,T127"
                    SQLCMD = SQLCMD & "  ,T128"
                    SQLCMD = SQLCMD & "  ,T131"
                    SQLCMD = SQLCMD & "  ,T132"
                    SQLCMD = SQLCMD & "  ,T133"
                    SQLCMD = SQLCMD & "  ,T134"
                    SQLCMD = SQLCMD & "  ,T135"
                    SQLCMD = SQLCMD & "  ,T136"
                    SQLCMD = SQLCMD & "  ,T137"
                    SQLCMD = SQLCMD & "  ,T138"
                    SQLCMD = SQLCMD & "  ,T141"
                    SQLCMD = SQLCMD & "  ,T142"
                    SQLCMD = SQLCMD & "  ,T143"
                    SQLCMD = SQLCMD & "  ,T144"
                    SQLCMD = SQLCMD & "  ,T145"
                    SQLCMD = SQLCMD & "  ,T146"
                    SQLCMD = SQLCMD & "  ,T147"
                    SQLCMD = SQLCMD & "  ,T148"
                    SQLCMD = SQLCMD & "  ,T151"
                    SQLCMD = SQLCMD & "  ,T152"
                    SQLCMD = SQLCMD & "  ,T153"
                    SQLCMD = SQLCMD & "  ,T154"
                    SQLCMD = SQLCMD & "  ,T155"
                    SQLCMD = SQLCMD & "  ,T156"
                    SQLCMD = SQLCMD & "  ,T157"
                    SQLCMD = SQLCMD & "  ,T158"
                    SQLCMD = SQLCMD & "  ,T161"
                    SQLCMD = SQLCMD & "  ,T162"
                    SQLCMD = SQLCMD & "  ,T163"
                    SQLCMD = SQLCMD & "  ,T164"
                    SQLCMD = SQLCMD & "  ,T165"
                    SQLCMD = SQLCMD & "  ,T166"
                    SQLCMD = SQLCMD & "  ,T171"
                    SQLCMD = SQLCMD & "  ,T172"
                    SQLCMD = SQLCMD & "  ,T173"
                    SQLCMD = SQLCMD & "  ,T174"
                    SQLCMD = SQLCMD & "  ,T175"
                    SQLCMD = SQLCMD & "  ,T176"
                    SQLCMD = SQLCMD & "  ,T181"
                    SQLCMD = SQLCMD & "  ,T182"
                    SQLCMD = SQLCMD & "  ,T183"
                    SQLCMD = SQLCMD & "  ,T184"
                    SQLCMD = SQLCMD & "  ,T185"
                    SQLCMD = SQLCMD & "  ,T186"
                    SQLCMD = SQLCMD & "  ,T191"
                    SQLCMD = SQLCMD & "  ,T192"
                    SQLCMD = SQLCMD & "  ,T193"
                    SQLCMD = SQLCMD & "  ,T194"
                    SQLCMD = SQLCMD & "  ,T195"
                    SQLCMD = SQLCMD & "  ,T196"
                    SQLCMD = SQLCMD & "  ,T201"
                    SQLCMD = SQLCMD & "  ,T202"
                    SQLCMD = SQLCMD & "  ,T203"
                    SQLCMD = SQLCMD & "  ,T204"
                    SQLCMD = SQLCMD & "  ,T205"
                    SQLCMD = SQLCMD & "  ,T206"
                    SQLCMD = SQLCMD & "  ,T211"
                    SQLCMD = SQLCMD & "  ,T212"
                    SQLCMD = SQLCMD & "  ,T213"
                    SQLCMD = SQLCMD & "  ,T214"
                    SQLCMD = SQLCMD & "  ,T215"
                    SQLCMD = SQLCMD & "  ,T216"
                    SQLCMD = SQLCMD & "  ,T221"
                    SQLCMD = SQLCMD & "  ,T222"
                    SQLCMD = SQLCMD & "  ,T223"
                    SQLCMD = SQLCMD & "  ,T224"
                    SQLCMD = SQLCMD & "  ,T225"
                    SQLCMD = SQLCMD & "  ,T226"
                    SQLCMD = SQLCMD & "  ,T231"
                    SQLCMD = SQLCMD & "  ,T232"
                    SQLCMD = SQLCMD & "  ,T233"
                    SQLCMD = SQLCMD & "  ,T234"
                    SQLCMD = SQLCMD & "  ,T235"
                    SQLCMD = SQLCMD & "  ,T236"
                    SQLCMD = SQLCMD & "  ,T241"
                    SQLCMD = SQLCMD & "  ,T242"
                    SQLCMD = SQLCMD & "  ,T243"
                    SQLCMD = SQLCMD & "  ,T244"
                    SQLCMD = SQLCMD & "  ,T245"
                    SQLCMD = SQLCMD & "  ,T246"
                    SQLCMD = SQLCMD & "  ,T251"
                    SQLCMD = SQLCMD & "  ,T252"
                    SQLCMD = SQLCMD & "  ,T253"
                    SQLCMD = SQLCMD & "  ,T254"
                    SQLCMD = SQLCMD & "  ,T255"
                    SQLCMD = SQLCMD & "  ,T256"
                    SQLCMD = SQLCMD & "  ,T261"
                    SQLCMD = SQLCMD & "  ,T262"
                    SQLCMD = SQLCMD & "  ,T263"
                    SQLCMD = SQLCMD & "  ,T264"
                    SQLCMD = SQLCMD & "  ,T265"
                    SQLCMD = SQLCMD & "  ,T266"
                    SQLCMD = SQLCMD & "  ,T271"
                    SQLCMD = SQLCMD & "  ,T272"
                    SQLCMD = SQLCMD & "  ,T273"
                    SQLCMD = SQLCMD & "  ,T274"
                    SQLCMD = SQLCMD & "  ,T275"
                    SQLCMD = SQLCMD & "  ,T276"
                    SQLCMD = SQLCMD & "  ,T281"
                    SQLCMD = SQLCMD & "  ,T282"
                    SQLCMD = SQLCMD & "  ,T283"
                    SQLCMD = SQLCMD & "  ,T284"
                    SQLCMD = SQLCMD & "  ,T285"
                    SQLCMD = SQLCMD & "  ,T286"
                    SQLCMD = SQLCMD & "  ,T287"
                    SQLCMD = SQLCMD & "  ,T288"
                    SQLCMD = SQLCMD & "  ,SEL"
                    SQLCMD = SQLCMD & "  ,CDATE"
                    SQLCMD = SQLCMD & ") VALUES ("
                    SQLCMD = SQLCMD & " '" & SyoDate & "'"
                    SQLCMD = SQLCMD & ",'" & Replace(TUKI, "'", "''") & "'"
                    SQLCMD = SQLCMD & "," & TCD
                    SQLCMD = SQLCMD & "," & HCD
                    SQLCMD = SQLCMD & "," & DIV
                    ' 180 zeros, one per T column listed above: 12 in T11 to T43, 8 in T51 to T58,
                    ' 80 in T61 to T158, 72 in T161 to T276 and 8 in T281 to T288; adding or
                    ' removing a T column means changing this bound.
                    For I = 1 To 180
                        SQLCMD = SQLCMD & ",0"
                    Next
                    ' This zero goes to SEL, and CDATE gets today's date as yyyy/MM/dd.
                    SQLCMD = SQLCMD & ",0"
                    SQLCMD = SQLCMD & ",'" & DateTime.Now.ToString("yyyy/MM/dd") & "'"
                    SQLCMD = SQLCMD & ")"

                    FD.Database.ExecuteSql5(SQLCMD, -1)

                End While
            End If
            rDs = Nothing
            TFPD出力 = True

        Catch ex As Exception
            MSG_STR.Value = "ERR:" & ex.Message
            MSG_KBN.Value = "1"
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Recomputes the total and balance columns of every TFPDDATA row for the month and codes, one
    ''' UPDATE per row read. Each value is built from the row as it was read, so a column set
    ''' earlier in the same statement, such as T51, is not seen by later expressions; T151 and T281
    ''' use the T51 stored in the table.
    ''' </summary>
    Private Function Tgfd更(ByVal FD As PelneniaTransferCsvExporter, ByVal TUKI As String, ByVal TCD As Integer, ByVal HCD As Integer) As Boolean

        Dim rDs As OdbcDataReader = Nothing
        Dim SQLCMD As String = ""
        Dim SyoDate As String = ""

        Tgfd更 = False

        If Val(DateTime.Parse(TUKI).ToString("MM")) > 5 Then
            SyoDate = DateTime.Parse(TUKI).ToString("yyyy") & "/01/01"
        Else
            SyoDate = DateAdd(DateInterval.Year, -1, DateTime.Parse(TUKI)).ToString("yyyy") & "/01/01"
        End If

        Try

            SQLCMD = ""
            SQLCMD = SQLCMD & " SELECT * FROM TFPDDATA"
            SQLCMD = SQLCMD & " WHERE TUKI='" & Replace(TUKI, "'", "''") & "'"
            SQLCMD = SQLCMD & "   AND TCD=" & TCD
            SQLCMD = SQLCMD & "   AND HCD=" & HCD
            rDs = FD.Database.ExecuteSql2(SQLCMD, -1)

            ' HasRows guards the loop; with no rows nothing is updated and the function still
            ' returns True.
            If rDs.HasRows Then
                While rDs.Read

                    SQLCMD = ""
                    SQLCMD = SQLCMD & " UPDATE TFPDDATA SET"
                    ' + and - bind tighter than &, so each expression is evaluated before it is
                    ' appended; e.g. T11 to T41 of 1, 2, 3 and 4 write T51 = 10.
                    SQLCMD = SQLCMD & " T51	= " & rDs("T11") + rDs("T21") + rDs("T31") + rDs("T41")
                    SQLCMD = SQLCMD & ",T52	=" & rDs("T12") + rDs("T22") + rDs("T32")
                    SQLCMD = SQLCMD & ",T53	=" & rDs("T13") + rDs("T23") + rDs("T33") + rDs("T43")
                    ' T58 and T288 both take the same nine-column sum of T68 through T148.
                    SQLCMD = SQLCMD & ",T58	=" & rDs("T68") + rDs("T78") + rDs("T88") + rDs("T98") + rDs("T108") + rDs("T118") + rDs("T128") + rDs("T138") + rDs("T148")
                    ' Each balance subtracts nine columns from a stored total; e.g. a T51 of 100
                    ' with 5 in each of T61 to T141 gives T151 = 55.
                    SQLCMD = SQLCMD & ",T151 =" & rDs("T51") - rDs("T61") - rDs("T71") - rDs("T81") - rDs("T91") - rDs("T101") - rDs("T111") - rDs("T121") - rDs("T131") - rDs("T141")
                    SQLCMD = SQLCMD & ",T152 =" & rDs("T52") - rDs("T62") - rDs("T72") - rDs("T82") - rDs("T92") - rDs("T102") - rDs("T112") - rDs("T122") - rDs("T132") - rDs("T142")
                    SQLCMD = SQLCMD & ",T153 =" & rDs("T53") - rDs("T63") - rDs("T73") - rDs("T83") - rDs("T93") - rDs("T103") - rDs("T113") - rDs("T123") - rDs("T133") - rDs("T143")
                    SQLCMD = SQLCMD & ",T154 =" & rDs("T54") - rDs("T64") - rDs("T74") - rDs("T84") - rDs("T94") - rDs("T104") - rDs("T114") - rDs("T124") - rDs("T134") - rDs("T144")
                    SQLCMD = SQLCMD & ",T155 =" & rDs("T55") - rDs("T65") - rDs("T75") - rDs("T85") - rDs("T95") - rDs("T105") - rDs("T115") - rDs("T125") - rDs("T135") - rDs("T145")
                    SQLCMD = SQLCMD & ",T156 =" & rDs("T56") - rDs("T66") - rDs("T76") - rDs("T86") - rDs("T96") - rDs("T106") - rDs("T116") - rDs("T126") - rDs("T136") - rDs("T146")
                    SQLCMD = SQLCMD & ",T157 =" & rDs("T57") - rDs("T67") - rDs("T77") - rDs("T87") - rDs("T97") - rDs("T107") - rDs("T117") - rDs("T127") - rDs("T137") - rDs("T147")
                    SQLCMD = SQLCMD & ",T158 =" & rDs("T58") - rDs("T68") - rDs("T78") - rDs("T88") - rDs("T98") - rDs("T108") - rDs("T118") - rDs("T128") - rDs("T138") - rDs("T148")
                    ' T165 to T255 and T275 follow one pattern, position 3 minus positions 4 and 6
                    ' of the same group; e.g. T163 20, T164 5 and T166 3 give T165 = 12.
                    SQLCMD = SQLCMD & ",T165 =" & rDs("T163") - rDs("T164") - rDs("T166")
                    SQLCMD = SQLCMD & ",T175 =" & rDs("T173") - rDs("T174") - rDs("T176")
                    SQLCMD = SQLCMD & ",T185 =" & rDs("T183") - rDs("T184") - rDs("T186")
                    SQLCMD = SQLCMD & ",T195 =" & rDs("T193") - rDs("T194") - rDs("T196")
                    SQLCMD = SQLCMD & ",T205 =" & rDs("T203") - rDs("T204") - rDs("T206")
                    SQLCMD = SQLCMD & ",T215 =" & rDs("T213") - rDs("T214") - rDs("T216")
                    SQLCMD = SQLCMD & ",T225 =" & rDs("T223") - rDs("T224") - rDs("T226")
                    SQLCMD = SQLCMD & ",T235 =" & rDs("T233") - rDs("T234") - rDs("T236")
                    SQLCMD = SQLCMD & ",T245 =" & rDs("T243") - rDs("T244") - rDs("T246")
                    SQLCMD = SQLCMD & ",T255 =" & rDs("T253") - rDs("T254") - rDs("T256")
                    ' T261 to T266 add the matching position across the ten groups from T161 to
                    ' T256; T265 uses the stored T165 to T255, not the values computed above.
                    SQLCMD = SQLCMD & ",T261 =" & rDs("T161") + rDs("T171") + rDs("T181") + rDs("T191") + rDs("T201") + rDs("T211") + rDs("T221") + rDs("T231") + rDs("T241") + rDs("T251")
                    SQLCMD = SQLCMD & ",T262 =" & rDs("T162") + rDs("T172") + rDs("T182") + rDs("T192") + rDs("T202") + rDs("T212") + rDs("T222") + rDs("T232") + rDs("T242") + rDs("T252")
                    SQLCMD = SQLCMD & ",T263 =" & rDs("T163") + rDs("T173") + rDs("T183") + rDs("T193") + rDs("T203") + rDs("T213") + rDs("T223") + rDs("T233") + rDs("T243") + rDs("T253")
                    SQLCMD = SQLCMD & ",T264 =" & rDs("T164") + rDs("T174") + rDs("T184") + rDs("T194") + rDs("T204") + rDs("T214") + rDs("T224") + rDs("T234") + rDs("T244") + rDs("T254")
                    SQLCMD = SQLCMD & ",T265 =" & rDs("T165") + rDs("T175") + rDs("T185") + rDs("T195") + rDs("T205") + rDs("T215") + rDs("T225") + rDs("T235") + rDs("T245") + rDs("T255")
                    SQLCMD = SQLCMD & ",T266 =" & rDs("T166") + rDs("T176") + rDs("T186") + rDs("T196") + rDs("T206") + rDs("T216") + rDs("T226") + rDs("T236") + rDs("T246") + rDs("T256")
                    SQLCMD = SQLCMD & ",T275 =" & rDs("T273") - rDs("T274") - rDs("T276")

                    ' T281 to T287 combine the stored T51 to T57 with the matching columns of the
                    ' T26x and T27x groups.
                    SQLCMD = SQLCMD & ",T281 =" & rDs("T51") + rDs("T271")
                    SQLCMD = SQLCMD & ",T282 =" & rDs("T52") + rDs("T272")
                    SQLCMD = SQLCMD & ",T283 =" & rDs("T53") + rDs("T263") + rDs("T273")
                    SQLCMD = SQLCMD & ",T284 =" & rDs("T54") + rDs("T264") + rDs("T274")
                    SQLCMD = SQLCMD & ",T285 =" & rDs("T55") + rDs("T265") + rDs("T275")
                    SQLCMD = SQLCMD & ",T286 =" & rDs("T56") + rDs("T266") + rDs("T276")
                    SQLCMD = SQLCMD & ",T287 =" & rDs("T57")
                    SQLCMD = SQLCMD & ",T288 =" & rDs("T68") + rDs("T78") + rDs("T88") + rDs("T98") + rDs("T108") + rDs("T118") + rDs("T128") + rDs("T138") + rDs("T148")

                    ' The WHERE clause uses the key values of the row just read, DIV included, so
                    ' each UPDATE touches only that row.
                    SQLCMD = SQLCMD & " WHERE TUKI='" & rDs("TUKI") & "'"
                    SQLCMD = SQLCMD & "   AND TCD=" & rDs("TCD")
                    SQLCMD = SQLCMD & "   AND HCD=" & rDs("HCD")
                    SQLCMD = SQLCMD & "   AND DIV=" & rDs("DIV")

                    FD.Database.ExecuteSql5(SQLCMD, -1)

                End While
            End If
            rDs = Nothing
            Tgfd更 = True

        Catch ex As Exception
            MSG_STR.Value = "ERR:" & ex.Message
            MSG_KBN.Value = "1"
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Shifts a date by KAZU units chosen by pYM: Y adds years, M months and D days, and any other
    ''' pYM returns the parsed date unchanged. An empty pDate is returned as is, and the result is
    ''' the Date's default ToString form, which includes the time. Parse or conversion failures are
    ''' rethrown with a HizukeWa prefix and the original as inner exception.
    ''' </summary>
    Public Function HIdukeWA(ByVal pDate As String, ByVal KAZU As String, ByVal pYM As String) As String
        Dim rDATE As String = pDate
        Try
            If pDate = "" Then
                HIdukeWA = rDATE
                Exit Function
            End If

            ' Eight characters are treated as yyyyMMdd and given slashes, e.g. AAAABBCC becomes
            ' AAAA/BB/CC, before DateTime.Parse.
            If Len(pDate) = 8 Then
                pDate = Mid(pDate, 1, 4) & "/" & Mid(pDate, 5, 2) & "/" & Mid(pDate, 7, 2)
            End If

            Dim dt As Date = DateTime.Parse(pDate)
            If pYM = "Y" Then
                dt = dt.AddYears(KAZU)
            End If
            If pYM = "M" Then
                ' AddMonths keeps the day where it can and otherwise uses the last day of the
                ' target month, e.g. the 31st plus one month into a 30-day month gives the 30th.
                dt = dt.AddMonths(KAZU)
            End If
            If pYM = "D" Then
                dt = dt.AddDays(CInt(KAZU))
            End If

            rDATE = dt.ToString
            HIdukeWA = rDATE
        Catch ex As Exception
            Throw New Exception("HizukeWa " + ex.Message, ex)
        End Try
    End Function

    '「月db」月数を求める
    Private Function GetElapsedMonths(ByVal baseDay As DateTime, ByVal day As DateTime) As Integer
        ' A day before baseDay counts as 0 months, so the result is never negative.
        If day < baseDay Then Return 0

        ' 経過月数
        Dim num As Integer = (day.Year - baseDay.Year) * 12 + (day.Month - baseDay.Month)

        ' baseDayのほうが日付、dayのほうが日付（ただし月末以前）　----> －１する。
        ' baseDayのほうが日付、dayのほうが月末（ただし月末がbaseDay以前）---->－１する。
        ' これ以外の場合は－１しない。たとえば次の場合は－１しない
        ' baseDayのほうが日付、dayのほうが月末（ただし月末はbaseDayより後）
        If baseDay.Day <= day.Day Then
            ' Worked cases: base on the 15th and day on the 20th two months later gives num 2 and
            ' returns 2; base on the 15th and day on the 14th one month later returns 0; base on
            ' the 31st and day on the 30th of a 30-day month one month later is that month's last
            ' day and returns 1.
            Return num
        ElseIf day.Day = DateTime.DaysInMonth(day.Year, day.Month) AndAlso _
        day.Day <= baseDay.Day Then
            Return num
        Else
            Return num - 1
        End If

    End Function
    '「月db」年数を求める
    Private Function GetElapsedYears(ByVal baseDay As DateTime, ByVal day As DateTime) As Integer
        ' Whole years are completed months divided by 12 with integer division, e.g. 23 months
        ' gives 1 and 24 gives 2.
        Return GetElapsedMonths(baseDay, day) \ 12
    End Function

    ''' <summary>
    ''' Screen snapshot written by MIENAI_SAVE and read by MIENAI_LOAD; those two use pUserId, p年月,
    ''' pTCD, pTNAME, pHCD, pHNAME, p開始年月, pTCD_SV and pHCD_SV, and a default instance leaves every
    ''' string Nothing and every Boolean False.
    ''' </summary>
    Public Structure Param_Struct
        Public pUserId As String
        Public p年月 As String
        Public pTCD As String
        Public pTNAME As String
        Public pHCD As String
        Public pHNAME As String

        Public p圧縮ファイル As Boolean
        Public pﾈｯﾄﾜｰｸ報告 As Boolean
        Public p処理1 As String
        Public p開始年月 As String
        Public p終了年月 As String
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

        Public p月報Ａ表 As Boolean
        Public p月報Ｂ表 As Boolean
        Public p月報Ｃ表 As Boolean
        Public p月報Ｄ表 As Boolean
        Public p月報Ｅ表 As Boolean
        Public p月報Ｆ表 As Boolean

        Public p状況1 As Boolean
        Public p状況2 As Boolean

        Public pNETREPORT As String
        Public pNETWORK As String

        Public p出力先1 As Boolean
        Public p出力先2 As Boolean

        Public pTCD_SV As String
        Public pHCD_SV As String
    End Structure

End Class
