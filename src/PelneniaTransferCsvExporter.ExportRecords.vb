' Writes one CSV line per row of the 秋田療養費 table for a given year and cost code into a Shift_JIS
' file at the given path. ExportRecords builds a select with tb1_-prefixed aliases and runs it
' through Database.ExecuteSql2. It appends each row's columns to WW_MEMO in a fixed order, passes
' the line through TrimTrailingComma and writes it. It shares OUTCNT and CheckCount with the rest
' of the class: OUTCNT is reset and then counts the lines written by this call, and it is added to
' CheckCount unless the file is deleted. A run that writes no line deletes the file it created,
' and any failure inside the export is rethrown wrapped.
Imports System.IO
Imports System.Data.Odbc
Imports System.Text

Partial Public Class PelneniaTransferCsvExporter
#Region "共通プロパティー"

#End Region

#Region "秋田データ"

#End Region

    ''' <summary>
    ''' Returns True once every selected row has been written and the file closed; on any failure
    ''' inside the Try it throws instead, so False never reaches a caller. pPATH is overwritten, g年度
    ''' is matched as text against NENDO and gHCD as a number against HCD.
    ''' </summary>
    Public Function ExportRecords(ByVal pPATH As String, ByVal g年度 As String, ByVal gHCD As Integer) As Boolean

        Dim MyRet As Boolean
        ' Declared outside the Try so the Finally can close it; it stays Nothing if ExecuteSql2
        ' throws before assigning it.
        Dim myReader As OdbcDataReader = Nothing
        Dim SQL As String = ""
        ' Holds one output line and is rebuilt from empty for every row.
        Dim WW_MEMO As String = ""
        ' Tracks whether sw still needs closing, so the Finally closes it exactly once whether the
        ' loop finished or failed.
        Dim FLG_OPEN As Boolean = False


        '***秋田療養費}スター項目定義
        SQL = "select "
        ' Every column gets a tb1_ alias and the loop reads values only by alias, so renaming a
        ' column means changing its key in the loop too; the CSV order comes from the order of the
        ' appends, not from this select order.
        SQL += " tb1.NENDO As tb1_NENDO"                                    'FSY003 NVARCHAR (4)
        SQL += ",tb1.TUKI As tb1_TUKI"                                      'FSY002 DATE (10)
        SQL += ",tb1.TCD As tb1_TCD"                                        'BA055 NVARCHAR (15)
        ' HCD is compared unquoted in the where clause below, while NENDO is compared as a quoted
        ' string.
        SQL += ",tb1.HCD As tb1_HCD"                                        'FSY001 NUMERIC (1)
        SQL += ",tb1.DIV As tb1_DIV"                                        'FSY005 NUMERIC (1)
        SQL += ",tb1.RK11 As tb1_RK11"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK12 As tb1_RK12"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK13 As tb1_RK13"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK14 As tb1_RK14"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK15 As tb1_RK15"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK21 As tb1_RK21"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK22 As tb1_RK22"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK23 As tb1_RK23"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK24 As tb1_RK24"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK25 As tb1_RK25"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK31 As tb1_RK31"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK32 As tb1_RK32"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK33 As tb1_RK33"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK34 As tb1_RK34"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK35 As tb1_RK35"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK41 As tb1_RK41"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK42 As tb1_RK42"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK43 As tb1_RK43"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK44 As tb1_RK44"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK45 As tb1_RK45"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK51 As tb1_RK51"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK52 As tb1_RK52"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK53 As tb1_RK53"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK54 As tb1_RK54"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK55 As tb1_RK55"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK61 As tb1_RK61"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK62 As tb1_RK62"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK63 As tb1_RK63"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK64 As tb1_RK64"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK65 As tb1_RK65"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK71 As tb1_RK71"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK72 As tb1_RK72"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK73 As tb1_RK73"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK74 As tb1_RK74"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK75 As tb1_RK75"                                      'FSY010 NVARCHAR (15)
        ' The RK numbering jumps here from RK75 to RK111, and later from RK175 to RK211 and from
        ' RK275 to RK301; the loop follows the same sequence and writes each group straight after
        ' the previous one.
        SQL += ",tb1.RK111 As tb1_RK111"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK112 As tb1_RK112"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK113 As tb1_RK113"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK114 As tb1_RK114"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK115 As tb1_RK115"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK121 As tb1_RK121"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK122 As tb1_RK122"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK123 As tb1_RK123"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK124 As tb1_RK124"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK125 As tb1_RK125"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK131 As tb1_RK131"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK132 As tb1_RK132"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK133 As tb1_RK133"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK134 As tb1_RK134"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK135 As tb1_RK135"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK141 As tb1_RK141"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK142 As tb1_RK142"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK143 As tb1_RK143"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK144 As tb1_RK144"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK145 As tb1_RK145"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK151 As tb1_RK151"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK152 As tb1_RK152"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK153 As tb1_RK153"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK154 As tb1_RK154"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK155 As tb1_RK155"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK161 As tb1_RK161"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK162 As tb1_RK162"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK163 As tb1_RK163"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK164 As tb1_RK164"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK165 As tb1_RK165"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK171 As tb1_RK171"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK172 As tb1_RK172"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK173 As tb1_RK173"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK174 As tb1_RK174"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK175 As tb1_RK175"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK211 As tb1_RK211"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK212 As tb1_RK212"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK213 As tb1_RK213"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK214 As tb1_RK214"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK215 As tb1_RK215"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK221 As tb1_RK221"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK222 As tb1_RK222"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK223 As tb1_RK223"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK224 As tb1_RK224"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK225 As tb1_RK225"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK231 As tb1_RK231"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK232 As tb1_RK232"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK233 As tb1_RK233"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK234 As tb1_RK234"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK235 As tb1_RK235"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK241 As tb1_RK241"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK242 As tb1_RK242"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK243 As tb1_RK243"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK244 As tb1_RK244"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK245 As tb1_RK245"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK251 As tb1_RK251"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK252 As tb1_RK252"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK253 As tb1_RK253"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK254 As tb1_RK254"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK255 As tb1_RK255"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK261 As tb1_RK261"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK262 As tb1_RK262"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK263 As tb1_RK263"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK264 As tb1_RK264"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK265 As tb1_RK265"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK271 As tb1_RK271"                                      'FSY006 NVARCHAR (15)
        SQL += ",tb1.RK272 As tb1_RK272"                                      'FSY007 NVARCHAR (15)
        SQL += ",tb1.RK273 As tb1_RK273"                                      'FSY008 NVARCHAR (15)
        SQL += ",tb1.RK274 As tb1_RK274"                                      'FSY009 NVARCHAR (15)
        SQL += ",tb1.RK275 As tb1_RK275"                                      'FSY010 NVARCHAR (15)
        SQL += ",tb1.RK301 As tb1_RK301"                                      'FSY006 NVARCHAR (15)
        ' SEL and CDATE close the select; CDATE is the only column the loop checks for DBNull.
        SQL += ",tb1.SEL As tb1_SEL"                                        'FSY032 NVARCHAR (1)
        SQL += ",tb1.CDATE As tb1_CDATE"                                    'FSY034 DATE (10)
        ' The where clause appended next doubles any single quote in g年度 before embedding it, e.g.
        ' 20'23 becomes '20''23', and it inserts gHCD as its integer digits. Since the query reads
        ' one table with no joins, each row read becomes one CSV line.
        SQL += " from 秋田療養費 As tb1 "
        '***パラメタ条件（年度・費用区分）
        SQL += "  where tb1.NENDO='" & Replace(g年度, "'", "''") & "' AND tb1.HCD=" & gHCD

        ' The where clause fixes NENDO and HCD, so in effect the lines are ordered by TUKI, then
        ' TCD, then DIV, and they appear in the file in that order.
        SQL += " ORDER BY NENDO,TUKI,TCD,HCD,DIV"
        ' Becomes True only after the file is closed cleanly at the end of the Try.
        MyRet = False
        ' GetEncoding(932) selects the Japanese Shift_JIS code page, so the file is not UTF-8 and
        ' whatever reads it must decode with the same code page.
        Dim enc As Encoding = Encoding.GetEncoding(932)
        ' Opened before the Try with append set to False, so an existing file at pPATH is
        ' truncated; if this constructor throws, the exception escapes unwrapped and the Finally
        ' below never runs.
        Dim sw As New StreamWriter(pPATH, False, enc)
        ' Set as soon as the writer exists so that any later failure still gets it closed in the
        ' Finally.
        FLG_OPEN = True

        ' Everything from here is covered by the Catch, which rewraps errors, and by the Finally,
        ' which releases the writer and reader and decides whether the file survives.
        Try

            ''***固定項目設定
            OUTCNT = 0
            ' The query runs only after the file is open, so a query failure leaves an empty file,
            ' which the Finally removes because OUTCNT is still zero.
            myReader = Database.ExecuteSql2(SQL, -1)


            ' When the result is empty the loop is skipped, nothing is written and OUTCNT stays 0,
            ' so the Finally deletes the empty file while the method still returns True.
            If myReader.HasRows = True Then
                While (myReader.Read())

                    ' Cleared for every row. The line then starts with NENDO and TUKI, each parsed
                    ' by DateTime.Parse under the current culture and written quoted as yyyyMMdd,
                    ' e.g. 2024/05/01 becomes "20240501"; a value that does not parse as a date
                    ' throws and aborts the whole export. TCD follows as it is, then HCD and DIV
                    ' pass through Val and are zero-padded, e.g. HCD 1 becomes 001 and DIV 2
                    ' becomes 02.
                    WW_MEMO = ""

                    '***	（1）診療年月
                    WW_MEMO &= """" & DateTime.Parse(CStr(myReader("tb1_NENDO"))).ToString("yyyyMMdd") & """"

                    '***	（2）施術日
                    WW_MEMO &= ",""" & DateTime.Parse(CStr(myReader("tb1_TUKI"))).ToString("yyyyMMdd") & """"

                    '***	（3）整理番号
                    WW_MEMO &= "," & myReader("tb1_TCD")

                    '***	（4）費用区分
                    WW_MEMO &= "," & Val(myReader("tb1_HCD")).ToString("000")

                    '***	（5）保険区分
                    WW_MEMO &= "," & Val(myReader("tb1_DIV")).ToString("00")

                    '***	（6）作成月数
                    WW_MEMO &= "," & myReader("tb1_RK11")

                    '***	（7）作成月日
                    WW_MEMO &= "," & myReader("tb1_RK12")

                    '***	（8）記事
                    WW_MEMO &= "," & myReader("tb1_RK13")

                    '***	（9）保険者番号
                    WW_MEMO &= "," & myReader("tb1_RK14")

                    '***	（10）被保証人（保険者）番号
                    WW_MEMO &= "," & myReader("tb1_RK15")

                    '***	（11）被保証人（保険者）加入
                    WW_MEMO &= "," & myReader("tb1_RK21")

                    '***	（12）一部負担金
                    WW_MEMO &= "," & myReader("tb1_RK22")

                    '***	（13）世帯主氏名
                    WW_MEMO &= "," & myReader("tb1_RK23")

                    '***	（14）本人（被保証人）氏名
                    WW_MEMO &= "," & myReader("tb1_RK24")

                    '***	（15）性別
                    WW_MEMO &= "," & myReader("tb1_RK25")

                    '***	（16）生年
                    WW_MEMO &= "," & myReader("tb1_RK31")

                    '***	（17）生月
                    WW_MEMO &= "," & myReader("tb1_RK32")

                    '***	（18）生日
                    WW_MEMO &= "," & myReader("tb1_RK33")

                    '***	（19）家族被保証人氏名
                    WW_MEMO &= "," & myReader("tb1_RK34")

                    '***	（20）世帯主郵便番号
                    WW_MEMO &= "," & myReader("tb1_RK35")

                    '***	（21）世帯主住所
                    WW_MEMO &= "," & myReader("tb1_RK41")

                    '***	（22）申請書作成月日
                    WW_MEMO &= "," & myReader("tb1_RK42")

                    '***	（23）請求書作成月日
                    WW_MEMO &= "," & myReader("tb1_RK43")

                    '***	（24）初検日
                    WW_MEMO &= "," & myReader("tb1_RK44")

                    '***	（25）療養期間
                    WW_MEMO &= "," & myReader("tb1_RK45")

                    '***	（26）実日数
                    WW_MEMO &= "," & myReader("tb1_RK51")

                    '***	（27）転帰区分
                    WW_MEMO &= "," & myReader("tb1_RK52")

                    '***	（28）負傷年月日
                    WW_MEMO &= "," & myReader("tb1_RK53")

                    '***	（29）負傷原因
                    WW_MEMO &= "," & myReader("tb1_RK54")

                    '***	（30）主たる負傷
                    WW_MEMO &= "," & myReader("tb1_RK55")

                    '***	（31）２次的に発生した負傷
                    WW_MEMO &= "," & myReader("tb1_RK61")

                    '***	（32）施術料金（青）
                    WW_MEMO &= "," & myReader("tb1_RK62")

                    '***	（33）加算額（青）
                    WW_MEMO &= "," & myReader("tb1_RK63")

                    '***	（34）計（青）
                    WW_MEMO &= "," & myReader("tb1_RK64")

                    '***	（35）患者負担額（青）
                    WW_MEMO &= "," & myReader("tb1_RK65")

                    '***	（36）請求金額（青）
                    WW_MEMO &= "," & myReader("tb1_RK71")

                    ' Columns 37 to 40 come from RK72 through RK75 and, like all the RK values,
                    ' are appended unquoted after a comma, so each line holds one field per append
                    ' in the order written here.
                    WW_MEMO &= "," & myReader("tb1_RK72")

                    WW_MEMO &= "," & myReader("tb1_RK73")

                    WW_MEMO &= "," & myReader("tb1_RK74")

                    WW_MEMO &= "," & myReader("tb1_RK75")

                    '***	（41）区分番号　　1
                    WW_MEMO &= "," & myReader("tb1_RK111")

                    '***	（42）一般療養費（青1）
                    WW_MEMO &= "," & myReader("tb1_RK112")

                    '***	（43）区分番号　　1
                    WW_MEMO &= "," & myReader("tb1_RK113")

                    '***	（44）瘢痕面積
                    WW_MEMO &= "," & myReader("tb1_RK114")

                    '***	（45）皮膚欠損部面積
                    WW_MEMO &= "," & myReader("tb1_RK115")

                    '***	（46）装置料金（青1）
                    WW_MEMO &= "," & myReader("tb1_RK121")

                    '***	（47）診療日数
                    WW_MEMO &= "," & myReader("tb1_RK122")

                    '***	（48）区分番号　　1
                    WW_MEMO &= "," & myReader("tb1_RK123")

                    '***	（49）往療距離
                    WW_MEMO &= "," & myReader("tb1_RK124")

                    '***	（50）往療料金（青1）
                    WW_MEMO &= "," & myReader("tb1_RK125")

                    '***	（51）区分番号　　2
                    WW_MEMO &= "," & myReader("tb1_RK131")

                    '***	（52）一般療養費（青2）
                    WW_MEMO &= "," & myReader("tb1_RK132")

                    '***	（53）区分番号　　2
                    WW_MEMO &= "," & myReader("tb1_RK133")

                    '***	（54）瘢痕面積
                    WW_MEMO &= "," & myReader("tb1_RK134")

                    '***	（55）皮膚欠損部面積
                    WW_MEMO &= "," & myReader("tb1_RK135")

                    '***	（56）装置料金（青2）
                    WW_MEMO &= "," & myReader("tb1_RK141")

                    '***	（57）診療日数
                    WW_MEMO &= "," & myReader("tb1_RK142")

                    '***	（58）区分番号　　2
                    WW_MEMO &= "," & myReader("tb1_RK143")

                    '***	（59）往療距離
                    WW_MEMO &= "," & myReader("tb1_RK144")

                    '***	（60）往療料金（青2）
                    WW_MEMO &= "," & myReader("tb1_RK145")

                    '***	（61）区分番号　　3
                    WW_MEMO &= "," & myReader("tb1_RK151")

                    '***	（62）一般療養費（青3）
                    WW_MEMO &= "," & myReader("tb1_RK152")

                    '***	（63）区分番号　　3
                    WW_MEMO &= "," & myReader("tb1_RK153")

                    '***	（64）瘢痕面積
                    WW_MEMO &= "," & myReader("tb1_RK154")

                    '***	（65）皮膚欠損部面積
                    WW_MEMO &= "," & myReader("tb1_RK155")

                    '***	（66）装置料金（青3）
                    WW_MEMO &= "," & myReader("tb1_RK161")

                    '***	（67）診療日数
                    WW_MEMO &= "," & myReader("tb1_RK162")

                    '***	（68）区分番号　　3
                    WW_MEMO &= "," & myReader("tb1_RK163")

                    '***	（69）往療距離
                    WW_MEMO &= "," & myReader("tb1_RK164")

                    '***	（70）往療料金（青3）
                    WW_MEMO &= "," & myReader("tb1_RK165")

                    '***	（71）区分番号　　4
                    WW_MEMO &= "," & myReader("tb1_RK171")

                    '***	（72）一般療養費（青4）
                    WW_MEMO &= "," & myReader("tb1_RK172")

                    '***	（73）区分番号　　4
                    WW_MEMO &= "," & myReader("tb1_RK173")

                    '***	（74）瘢痕面積
                    WW_MEMO &= "," & myReader("tb1_RK174")

                    '***	（75）皮膚欠損部面積
                    WW_MEMO &= "," & myReader("tb1_RK175")

                    '***	（76）装置料金（青4）
                    WW_MEMO &= "," & myReader("tb1_RK211")

                    '***	（77）診療日数
                    WW_MEMO &= "," & myReader("tb1_RK212")

                    '***	（78）区分番号　　4
                    WW_MEMO &= "," & myReader("tb1_RK213")

                    '***	（79）往療距離
                    WW_MEMO &= "," & myReader("tb1_RK214")

                    '***	（80）往療料金（青4）
                    WW_MEMO &= "," & myReader("tb1_RK215")

                    '***	（81）区分番号　　5
                    WW_MEMO &= "," & myReader("tb1_RK221")

                    '***	（82）一般療養費（青5）
                    WW_MEMO &= "," & myReader("tb1_RK222")

                    '***	（83）区分番号　　5
                    WW_MEMO &= "," & myReader("tb1_RK223")

                    '***	（84）瘢痕面積
                    WW_MEMO &= "," & myReader("tb1_RK224")

                    '***	（85）皮膚欠損部面積
                    WW_MEMO &= "," & myReader("tb1_RK225")

                    '***	（86）装置料金（青5）
                    WW_MEMO &= "," & myReader("tb1_RK231")

                    '***	（87）診療日数
                    WW_MEMO &= "," & myReader("tb1_RK232")

                    '***	（88）区分番号　　5
                    WW_MEMO &= "," & myReader("tb1_RK233")

                    '***	（89）往療距離
                    WW_MEMO &= "," & myReader("tb1_RK234")

                    '***	（90）往療料金（青5）
                    WW_MEMO &= "," & myReader("tb1_RK235")

                    '***	（91）区分番号　　6
                    WW_MEMO &= "," & myReader("tb1_RK241")

                    '***	（92）一般療養費（青6）
                    WW_MEMO &= "," & myReader("tb1_RK242")

                    '***	（93）区分番号　　6
                    WW_MEMO &= "," & myReader("tb1_RK243")

                    '***	（94）瘢痕面積
                    WW_MEMO &= "," & myReader("tb1_RK244")

                    '***	（95）皮膚欠損部面積
                    WW_MEMO &= "," & myReader("tb1_RK245")

                    '***	（96）装置料金（青6）
                    WW_MEMO &= "," & myReader("tb1_RK251")

                    '***	（97）診療日数
                    WW_MEMO &= "," & myReader("tb1_RK252")

                    '***	（98）区分番号　　6
                    WW_MEMO &= "," & myReader("tb1_RK253")

                    '***	（99）往療距離
                    WW_MEMO &= "," & myReader("tb1_RK254")

                    '***	（100）往療料金（青6）
                    WW_MEMO &= "," & myReader("tb1_RK255")

                    '***	（101）区分番号　　7
                    WW_MEMO &= "," & myReader("tb1_RK261")

                    '***	（102）一般療養費（青7）
                    WW_MEMO &= "," & myReader("tb1_RK262")

                    '***	（103）区分番号　　7
                    WW_MEMO &= "," & myReader("tb1_RK263")

                    '***	（104）瘢痕面積
                    WW_MEMO &= "," & myReader("tb1_RK264")

                    '***	（105）皮膚欠損部面積
                    WW_MEMO &= "," & myReader("tb1_RK265")

                    '***	（106）装置料金（青7）
                    WW_MEMO &= "," & myReader("tb1_RK271")

                    '***	（107）診療日数
                    WW_MEMO &= "," & myReader("tb1_RK272")

                    '***	（108）区分番号　　7
                    WW_MEMO &= "," & myReader("tb1_RK273")

                    '***	（109）往療距離
                    WW_MEMO &= "," & myReader("tb1_RK274")

                    '***	（110）往療料金（青7)
                    WW_MEMO &= "," & myReader("tb1_RK275")

                    '***	（111）柔整師番号
                    WW_MEMO &= "," & myReader("tb1_RK301")

                    '***	（112）選択
                    WW_MEMO &= "," & myReader("tb1_SEL")

                    '***	（113）データ追加年月日
                    If IsDBNull(myReader("tb1_CDATE")) Then
                        ' A missing CDATE appends only the separator and leaves an empty final
                        ' field; the line then goes through TrimTrailingComma like every other
                        ' line.
                        WW_MEMO &= ","
                    Else
                        ' A present CDATE is parsed and reformatted like NENDO and TUKI, e.g.
                        ' 2024-06-15 becomes "20240615" in quotes.
                        WW_MEMO &= ",""" & DateTime.Parse(CStr(myReader("tb1_CDATE"))).ToString("yyyyMMdd") & """"
                    End If

                    ''***データセット（IKOU）
                    sw.WriteLine(TrimTrailingComma(WW_MEMO))
                    ' Counts the lines written by this call; the Finally uses it both to decide
                    ' whether to delete the file and to add to CheckCount.
                    OUTCNT += 1

                End While
            End If

            ' Closing here flushes the buffered lines to disk before success is reported, and
            ' FLG_OPEN is cleared next so that the Finally does not close the writer again.
            sw.Close()
            FLG_OPEN = False

            ' Reached only when every row has been written and the file closed.
            MyRet = True

        Catch ex As Exception
            ' Any failure, including a date that fails to parse, is rethrown with the AKI0050OT
            ' prefix on its message and the original kept as InnerException, so callers can still
            ' reach the cause.
            Throw New Exception("AKI0050OT " & ex.Message, ex)
        Finally
            ' Closes the writer only when the normal close above was not reached, which happens
            ' when the Try threw part way.
            If FLG_OPEN Then
                sw.Close()
            End If

            ' The reader is closed on every path once ExecuteSql2 has returned one.
            If myReader IsNot Nothing Then
                myReader.Close()
            End If

            ' A run that wrote nothing removes the file, including one that failed before its
            ' first line. If a failure came after some lines, OUTCNT is above zero, so the partial
            ' file stays and its lines are counted.
            If OUTCNT = 0 And File.Exists(pPATH) Then
                File.Delete(pPATH)
            Else
                ' Adds this run's line count to the class-wide CheckCount, e.g. 120 written lines
                ' raise it by 120; when OUTCNT is 0 this adds nothing.
                CheckCount += OUTCNT
            End If

        End Try

        ' Always True at this point, because every failure inside the Try throws from the Catch
        ' before this line.
        Return MyRet

    End Function
End Class
