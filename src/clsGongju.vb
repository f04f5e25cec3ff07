''' <summary>
''' Registers a tool with an installed platform by reading the tool's description from its own
''' Access configuration database, recording it in the platform's database, and then writing the
''' platform's company, server and screenshot settings back into the tool's database. PingTaiZHuCe
''' follows a fixed order: locate both databases, read the tool's XinXi row, read platform options
''' from XuanXiang, check the tool number and version, place or update the tool in the GongNengSHu
''' tree and GongNengJiLu log, then update XinXi and copy the logo. The constructor sets the file
''' name and password that all three connections in that method reuse. GetTongDBName builds an
''' account database name and reports rejected input through ErrMsg. GetJiaMiRight compares a code
''' derived from a string against a given value.
''' </summary>
Public Class clsGongJu
    ''' <summary>
    ''' Set only by GetTongDBName, which clears it on each call and fills it when the account number
    ''' is rejected, so a caller that gets an empty result reads the reason here.
    ''' </summary>
    Public ErrMsg As String
    Private SysDBName As String
    Private SysDBPass As String

    Public Sub New()
        SysDBName = "Config.TST"
        ' The same file name and password serve both the tool's configuration database under its
        ' bin folder and the platform's database under the registry path, so the two files must
        ' share one password.
        SysDBPass = "<CONFIG_DB_PASSWORD>"
    End Sub

    Private Function SqlStr(ByVal Value As String) As String
        ' Doubles each single quote so values can be spliced between quotes in the SQL built
        ' below; for example it's becomes it''s. No other character is changed.
        Return Replace(Value, "'", "''")
    End Function

    ''' <summary>
    ''' Returns a status code: 1 when the tool was newly added, 2 when it was already present, and 3
    ''' when registration finished but the logo copy failed. Negative codes stop the method: -1
    ''' means no tool config file, -2 no platform, -3 a tool number mismatch, -4 a version mismatch,
    ''' -5 or -6 a query that returned no reader, and -7 a failed write. GJBianHao "PingTai" skips
    ''' the number check, and TreeID "-1" asks the method to find the parent tree node itself.
    ''' </summary>
    Function PingTaiZHuCe(ByVal ExeFile As String, ByVal GJBianHao As String, ByVal TreeID As String) As Integer
        Dim RootPath As String
        Dim DB_GJBianHao As String
        Dim DB_ChanPin As String
        Dim DB_ChanPinLei As String
        Dim DB_MoKuai As String
        Dim DB_Riqi As String
        Dim DB_MingCheng As String
        Dim DB_SHuoMing As String
        Dim DB_LeiXing As String
        Dim DB_XingZHi As String
        Dim DB_ZhuCe As String
        Dim DB_BanBen As String
        Dim PT_BanBen As String
        Dim DB_GongSiMingCHeng As String
        Dim DB_GongSiLOGO As String
        Dim DB_GongSiLianXiRen As String
        Dim DB_GongSiDianHua As String
        Dim DB_GongSiSHouJi As String
        Dim DB_GongSiYouXiang As String
        Dim DB_GongSiWangZHi As String
        Dim DB_GongSiDiZHi As String
        Dim DB_GongSiCHuanZHen As String
        Dim DB_GongSiTouSu As String
        Dim DB_FuWuQiMingCheng As String
        Dim DB_ShuJuKuYongHuMing As String
        Dim DB_ShuJuKuYongHuMiMa As String
        Dim DB_ZHangTao As String
        Dim DB_NianDu As String
        Dim PT_RiQi As String
        Dim DB_XianShi As String
        Dim DB_TuPian() As String
        Dim JieTuNum As Integer
        Dim JiBie As Integer
        Dim SHuID As Integer
        Dim SelfZHuCe As Boolean
        Dim DBConn As clsConn.clsConn
        Dim jishu As Integer

        Dim clsSystemGJ As New clsSystem.clsSystem
        DBConn = New clsConn.clsConn
        Dim ConnM_Oleb As OleDb.OleDbConnection
        Dim RsOleb As OleDb.OleDbDataReader
        Dim Sql As String
        Dim CfgDB As String

        ' The tool's configuration database lives in a bin subfolder of the folder GetFilePath
        ' derives from ExeFile. CfgDB is kept because the same folder is reopened for the final
        ' XinXi update and also receives the logo copy.
        CfgDB = clsSystemGJ.GetFilePath(ExeFile) & "bin\"
        DBConn.DBName = CfgDB & SysDBName
        DBConn.DBPass = SysDBPass

        ' The platform's install folder comes from the SysPath value under HKEY_LOCAL_MACHINE. It
        ' is joined to the file name with no separator added, so it must end with one.
        RootPath = clsSystemGJ.ReadReg(clsSystem.clsSystem.RegMainKey.HKEY_LOCAL_MACHINE, "平台\Setting", "SysPath")
        If RootPath = "" Or Dir(RootPath, vbDirectory) = "" Then
            '未安装平台系统
            Return -2
        Else
            ' vbHidden lets Dir match the configuration file even when it has the hidden
            ' attribute; without the file nothing can be read, so the method stops with -1.
            If Dir(DBConn.DBName, vbHidden) = "" Then
                Return -1
            End If

            ' Each Return from here on closes the open connection first, and each reader is closed
            ' before the next query reuses the connection.
            ConnM_Oleb = DBConn.AccessLink

            Sql = "SELECT BianHao, CHanPin, MoKuai, RiQi, MingCHeng, SHuoMing, LeiXing, XingZHi, ZHuCe, BanBen, CHanPinLei FROM XinXi"
            RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)

            If RsOleb Is Nothing Then
                ConnM_Oleb.Close()
                Return -5
            Else
                ' Only the first XinXi row is read. If the table is empty, every DB_ variable
                ' stays Nothing, and later string comparisons treat them as empty text.
                If RsOleb.Read Then
                    DB_GJBianHao = Trim(RsOleb.Item("BianHao").ToString)
                    DB_ChanPin = Trim(RsOleb.Item("CHanPin").ToString)
                    DB_MoKuai = Trim(RsOleb.Item("MoKuai").ToString)
                    DB_Riqi = Trim(RsOleb.Item("RiQi").ToString)
                    DB_MingCheng = Trim(RsOleb.Item("MingCHeng").ToString)
                    DB_SHuoMing = Trim(RsOleb.Item("SHuoMing").ToString)
                    DB_LeiXing = Trim(RsOleb.Item("LeiXing").ToString)
                    DB_XingZHi = Trim(RsOleb.Item("XingZHi").ToString)
                    DB_ZhuCe = Trim(RsOleb.Item("ZHuCe").ToString)
                    DB_BanBen = Trim(RsOleb.Item("BanBen").ToString)
                    DB_ChanPinLei = Trim(RsOleb.Item("CHanPinLei").ToString)
                End If
                RsOleb.Close()
                ConnM_Oleb.Close()

                '读取平台数据库配置信息元素
                ReDim DB_TuPian(3)
                ' The same connection object is repointed at the platform's copy of the same file
                ' name. DB_TuPian was just sized to upper bound 3, giving four screenshot slots.
                DBConn.DBName = RootPath & SysDBName
                DBConn.DBPass = SysDBPass

                ConnM_Oleb = DBConn.AccessLink
                ' Options are stored as cType/cValue pairs, one query per key. A missing key
                ' leaves its variable unset, and concatenation then writes it to XinXi as an empty
                ' string.
                Sql = "SELECT cValue FROM XuanXiang WHERE cType = '版本'"
                RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                ' -6 marks that the first query against the platform database returned no reader.
                If RsOleb Is Nothing Then
                    ConnM_Oleb.Close()
                    Return -6
                Else
                    If RsOleb.Read Then PT_BanBen = Trim(RsOleb.Item("cValue").ToString)
                    RsOleb.Close()

                    Sql = "SELECT cValue FROM XuanXiang WHERE cType = '公司名称'"
                    RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                    If RsOleb.Read Then DB_GongSiMingCHeng = Trim(RsOleb.Item("cValue").ToString)
                    RsOleb.Close()

                    Sql = "SELECT cValue FROM XuanXiang WHERE cType = '公司LOGO'"
                    RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                    If RsOleb.Read Then DB_GongSiLOGO = Trim(RsOleb.Item("cValue").ToString)
                    RsOleb.Close()

                    Sql = "SELECT cValue FROM XuanXiang WHERE cType = '联系人'"
                    RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                    If RsOleb.Read Then DB_GongSiLianXiRen = Trim(RsOleb.Item("cValue").ToString)
                    RsOleb.Close()

                    Sql = "SELECT cValue FROM XuanXiang WHERE cType = '联系电话'"
                    RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                    If RsOleb.Read Then DB_GongSiDianHua = Trim(RsOleb.Item("cValue").ToString)
                    RsOleb.Close()

                    Sql = "SELECT cValue FROM XuanXiang WHERE cType = '传真'"
                    RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                    If RsOleb.Read Then DB_GongSiCHuanZHen = Trim(RsOleb.Item("cValue").ToString)
                    RsOleb.Close()

                    Sql = "SELECT cValue FROM XuanXiang WHERE cType = '投诉'"
                    RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                    If RsOleb.Read Then DB_GongSiTouSu = Trim(RsOleb.Item("cValue").ToString)
                    RsOleb.Close()

                    Sql = "SELECT cValue FROM XuanXiang WHERE cType = '手机'"
                    RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                    If RsOleb.Read Then DB_GongSiSHouJi = Trim(RsOleb.Item("cValue").ToString)
                    RsOleb.Close()

                    Sql = "SELECT cValue FROM XuanXiang WHERE cType = '邮箱'"
                    RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                    If RsOleb.Read Then DB_GongSiYouXiang = Trim(RsOleb.Item("cValue").ToString)
                    RsOleb.Close()

                    Sql = "SELECT cValue FROM XuanXiang WHERE cType = '网址'"
                    RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                    If RsOleb.Read Then DB_GongSiWangZHi = Trim(RsOleb.Item("cValue").ToString)
                    RsOleb.Close()

                    Sql = "SELECT cValue FROM XuanXiang WHERE cType = '地址'"
                    RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                    If RsOleb.Read Then DB_GongSiDiZHi = Trim(RsOleb.Item("cValue").ToString)
                    RsOleb.Close()

                    Sql = "SELECT cValue FROM XuanXiang WHERE cType = '投诉'"
                    RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                    If RsOleb.Read Then DB_GongSiTouSu = Trim(RsOleb.Item("cValue").ToString)
                    RsOleb.Close()

                    ' The server, user, password, account and year keys are per product class.
                    ' With a DB_ChanPinLei of X, the key searched is "X 服务器名称", space included.
                    Sql = "SELECT cValue FROM XuanXiang WHERE cType = '" & SqlStr(DB_ChanPinLei) & " 服务器名称'"
                    RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                    If RsOleb.Read Then DB_FuWuQiMingCheng = Trim(RsOleb.Item("cValue").ToString)
                    RsOleb.Close()

                    Sql = "SELECT cValue FROM XuanXiang WHERE cType = '" & SqlStr(DB_ChanPinLei) & " 数据库用户名'"
                    RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                    If RsOleb.Read Then DB_ShuJuKuYongHuMing = Trim(RsOleb.Item("cValue").ToString)
                    RsOleb.Close()

                    Sql = "SELECT cValue FROM XuanXiang WHERE cType = '" & SqlStr(DB_ChanPinLei) & " 数据库用户密码'"
                    RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                    If RsOleb.Read Then DB_ShuJuKuYongHuMiMa = Trim(RsOleb.Item("cValue").ToString)
                    RsOleb.Close()

                    Sql = "SELECT cValue FROM XuanXiang WHERE cType = '" & SqlStr(DB_ChanPinLei) & " 帐套号'"
                    RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                    If RsOleb.Read Then DB_ZHangTao = Trim(RsOleb.Item("cValue").ToString)
                    RsOleb.Close()

                    Sql = "SELECT cValue FROM XuanXiang WHERE cType = '" & SqlStr(DB_ChanPinLei) & " 会计年度'"
                    RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                    If RsOleb.Read Then DB_NianDu = Trim(RsOleb.Item("cValue").ToString)
                    RsOleb.Close()

                    Sql = "SELECT cValue FROM XuanXiang WHERE cType = '是否显示公司信息'"
                    RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                    If RsOleb.Read Then DB_XianShi = Trim(RsOleb.Item("cValue").ToString)
                    RsOleb.Close()

                    '截图文件
                    JieTuNum = DB_TuPian.GetUpperBound(0)
                    ' GetUpperBound gives 3, so the keys 截图文件0名称 through 截图文件3名称 fill DB_TuPian(0)
                    ' to (3), which later become Pic0 to Pic3.
                    For jishu = 0 To JieTuNum
                        Sql = "SELECT cValue FROM XuanXiang WHERE cType = '截图文件" & jishu & "名称'"
                        RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                        If RsOleb.Read Then DB_TuPian(jishu) = Trim(RsOleb.Item("cValue").ToString)
                        RsOleb.Close()
                    Next

                    ' The platform itself registers with "PingTai" and skips this match; any other
                    ' caller must pass the same number stored in the tool's XinXi row.
                    If GJBianHao <> "PingTai" Then
                        If GJBianHao <> DB_GJBianHao Then
                            ConnM_Oleb.Close()
                            Return -3
                        End If
                    End If
                    ' The tool's BanBen must equal the platform's 版本 option exactly, compared as
                    ' trimmed text.
                    If DB_BanBen <> PT_BanBen Then
                        ConnM_Oleb.Close()
                        Return -4
                    End If

                    '确定工具序号
                    If TreeID = "-1" Then
                        ' With TreeID "-1", the parent is the node named after the module whose
                        ' own parent is named after the product. The new node sits one level below
                        ' it, so a parent JiBie of 2 gives 3.
                        Sql = "SELECT ID, JiBie FROM GongNengSHu WHERE UpID IN (SELECT ID FROM GongNengSHu WHERE MingCHeng = '" & SqlStr(DB_ChanPin) & "') AND MingCHeng = '" & SqlStr(DB_MoKuai) & "'"
                        RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                        If RsOleb.Read Then
                            ' Val returns a Double that VB turns back into text, so an ID of 12
                            ' leaves TreeID as "12".
                            TreeID = Val(RsOleb.Item("ID").ToString)
                            JiBie = Val(RsOleb.Item("JiBie").ToString) + 1
                        Else
                            ' "0" flags that no match was found, so the fallback below runs.
                            TreeID = "0"
                        End If
                        RsOleb.Close()
                        If TreeID = "0" Then
                            ' The fallback parent is the 【其他】 node with SHunXu 9999. If that node
                            ' is missing too, TreeID stays "0" and JiBie stays 0.
                            Sql = "SELECT ID, JiBie FROM GongNengSHu WHERE MingCHeng = '【其他】' AND SHunXu = 9999"
                            RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                            If RsOleb.Read Then
                                TreeID = Val(RsOleb.Item("ID").ToString)
                                JiBie = Val(RsOleb.Item("JiBie").ToString) + 1
                            End If
                            RsOleb.Close()
                        End If
                    Else
                        ' With an explicit TreeID, the parent is taken as given and only its level
                        ' is read. Val turns non-numeric text into 0, so the statement always gets
                        ' a number.
                        Sql = "SELECT JiBie FROM GongNengSHu WHERE ID = " & Val(TreeID)
                        RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                        If RsOleb.Read Then JiBie = Val(RsOleb.Item("JiBie").ToString) + 1
                        RsOleb.Close()
                    End If

                    '写入数据库
                    Dim c As Integer = 0
                    ' The tool number stored in BiaoZHu decides the branch: no matching node means
                    ' a first registration, and any match means an update.
                    Sql = "SELECT COUNT(BiaoZHu) FROM GongNengSHu WHERE BiaoZHu = '" & SqlStr(DB_GJBianHao) & "'"
                    RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                    If RsOleb.Read Then c = Val(Trim(RsOleb(0).ToString))
                    RsOleb.Close()

                    If c = 0 Then
                        '工具不在，插入一条新记录
                        SelfZHuCe = False
                        Sql = "SELECT MAX(ID) AS MaxID FROM GongNengSHu"
                        RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                        ' New IDs are the current maximum plus one. On an empty table MAX gives
                        ' NULL, and Val of its empty text is 0, so the first ID is 1.
                        If RsOleb.Read Then SHuID = Val(RsOleb.Item("MaxID").ToString) + 1
                        RsOleb.Close()

                        ' BiaoZHu receives the tool number, which is what the count above looks
                        ' for on the next run; MoJi is set to '1'.
                        Sql = "INSERT INTO GongNengSHu(ID, JiBie, UpID, MingCHeng, MoJi, BiaoZHu) VALUES(" & SHuID & ", " & JiBie & ", " & Val(TreeID)
                        Sql = Sql & ", '" & SqlStr(DB_MingCheng) & "', '1', '" & SqlStr(DB_GJBianHao) & "')"
                        If Not DBConn.ExecSQLOle(Sql, ConnM_Oleb) Then
                            ConnM_Oleb.Close()
                            Return -7
                        End If

                        ' The log row shares SHuID with the tree node just inserted and records
                        ' ExeFile as the path.
                        Sql = "INSERT INTO GongNengJiLu(SHuID, BianHao, CHanPin, MoKuai, RiQi, MingCHeng, SHuoMing, LeiXing, XingZHi, ExePath) VALUES("
                        Sql = Sql & SHuID & ", '" & SqlStr(DB_GJBianHao) & "', '" & SqlStr(DB_ChanPin) & "', '" & SqlStr(DB_MoKuai) & "', '" & SqlStr(DB_Riqi) & "', '" & SqlStr(DB_MingCheng) & "', '" & SqlStr(DB_SHuoMing) & "', '" & SqlStr(DB_LeiXing) & "', '" & SqlStr(DB_XingZHi) & "', '" & SqlStr(ExeFile) & "')"
                        If Not DBConn.ExecSQLOle(Sql, ConnM_Oleb) Then
                            ConnM_Oleb.Close()
                            Return -7
                        End If
                    Else
                        '工具已在
                        SelfZHuCe = True
                        ' PT_RiQi is the date last recorded for this tool. If no log row exists it
                        ' stays unset and compares unequal to any non-empty DB_Riqi.
                        Sql = "SELECT RiQi FROM GongNengJiLu WHERE BianHao = '" & SqlStr(DB_GJBianHao) & "'"
                        RsOleb = DBConn.GetDROle(Sql, ConnM_Oleb)
                        If RsOleb.Read Then PT_RiQi = Trim(RsOleb.Item("RiQi").ToString)
                        RsOleb.Close()

                        ' The node's parent and the log details are rewritten only when the tool's
                        ' RiQi differs from the recorded one; equal dates leave both tables
                        ' untouched.
                        If DB_Riqi <> PT_RiQi Then
                            Sql = "UPDATE GongNengSHu SET UpID = '" & SqlStr(TreeID) & "' WHERE BiaoZHu = '" & SqlStr(DB_GJBianHao) & "'"

                            If Not DBConn.ExecSQLOle(Sql, ConnM_Oleb) Then
                                ConnM_Oleb.Close()
                                Return -7
                            End If

                            Sql = "UPDATE GongNengJiLu SET RiQi = '" & SqlStr(DB_Riqi) & "', MingCHeng = '" & SqlStr(DB_MingCheng) & "', SHuoMing = '" & SqlStr(DB_SHuoMing) & "', LeiXing = '" & SqlStr(DB_LeiXing) & "', XingZHi = '" & SqlStr(DB_XingZHi) & "', ExePath = '" & SqlStr(ExeFile) & "' WHERE BianHao = '" & SqlStr(DB_GJBianHao) & "'"
                            If Not DBConn.ExecSQLOle(Sql, ConnM_Oleb) Then
                                ConnM_Oleb.Close()
                                Return -7
                            End If
                        End If
                    End If
                    ' After this close, the method switches back to the tool's own configuration
                    ' database for the last step.
                    ConnM_Oleb.Close()

                    '更新平台置入
                    DBConn.DBName = CfgDB & SysDBName
                    DBConn.DBPass = SysDBPass

                    ConnM_Oleb = DBConn.AccessLink
                    ' For an already-present tool, the update omits the server, user, password,
                    ' account and year columns. Only a first registration copies those per-product
                    ' values into XinXi.
                    If SelfZHuCe Then
                        ' The statement has no WHERE clause, so it sets these values on each row
                        ' of XinXi. ZHuCe '1' marks the tool registered, and ZHuCeRiQi gets
                        ' today's date as text in the current culture's format.
                        Sql = "UPDATE XinXi SET ZHuCe = '1', ZHuCeRiQi = '" & Now().Date.ToString
                        Sql = Sql & "', GongSiMingCHeng = '" & SqlStr(DB_GongSiMingCHeng)
                        Sql = Sql & "', GongSiLOGO = '" & SqlStr(DB_GongSiLOGO)
                        Sql = Sql & "', GongSiLianXiRen = '" & SqlStr(DB_GongSiLianXiRen)
                        Sql = Sql & "', GongSiDianHua = '" & SqlStr(DB_GongSiDianHua)
                        Sql = Sql & "', GongSiSHouJi = '" & SqlStr(DB_GongSiSHouJi)
                        Sql = Sql & "', GongSiYouXiang = '" & SqlStr(DB_GongSiYouXiang)
                        Sql = Sql & "', GongSiWangZHi = '" & SqlStr(DB_GongSiWangZHi)
                        Sql = Sql & "', GongSiDiZHi = '" & SqlStr(DB_GongSiDiZHi)
                        Sql = Sql & "', GongSiCHuanZHen = '" & SqlStr(DB_GongSiCHuanZHen)
                        Sql = Sql & "', GongSiTouSu = '" & SqlStr(DB_GongSiTouSu)
                        Sql = Sql & "', XianSHi = '" & SqlStr(DB_XianShi)
                        Sql = Sql & "', Pic0 = '" & SqlStr(DB_TuPian(0)) & "', Pic1 = '" & SqlStr(DB_TuPian(1)) & "', Pic2 = '" & SqlStr(DB_TuPian(2)) & "', Pic3 = '" & SqlStr(DB_TuPian(3)) & "'"
                    Else
                        Sql = "UPDATE XinXi SET ZHuCe = '1', ZHuCeRiQi = '" & Now().Date.ToString
                        Sql = Sql & "', GongSiMingCHeng = '" & SqlStr(DB_GongSiMingCHeng)
                        Sql = Sql & "', GongSiLOGO = '" & SqlStr(DB_GongSiLOGO)
                        Sql = Sql & "', GongSiLianXiRen = '" & SqlStr(DB_GongSiLianXiRen)
                        Sql = Sql & "', GongSiDianHua = '" & SqlStr(DB_GongSiDianHua)
                        Sql = Sql & "', GongSiSHouJi = '" & SqlStr(DB_GongSiSHouJi)
                        Sql = Sql & "', GongSiYouXiang = '" & SqlStr(DB_GongSiYouXiang)
                        Sql = Sql & "', GongSiWangZHi = '" & SqlStr(DB_GongSiWangZHi)
                        Sql = Sql & "', GongSiDiZHi = '" & SqlStr(DB_GongSiDiZHi)
                        Sql = Sql & "', GongSiCHuanZHen = '" & SqlStr(DB_GongSiCHuanZHen)
                        Sql = Sql & "', GongSiTouSu = '" & SqlStr(DB_GongSiTouSu)
                        Sql = Sql & "', DBServer = '" & SqlStr(DB_FuWuQiMingCheng)
                        Sql = Sql & "', DBUser = '" & SqlStr(DB_ShuJuKuYongHuMing)
                        Sql = Sql & "', DBPass = '" & SqlStr(DB_ShuJuKuYongHuMiMa)
                        Sql = Sql & "', ZHangTao = '" & SqlStr(DB_ZHangTao)
                        Sql = Sql & "', NianDu = '" & SqlStr(DB_NianDu)
                        Sql = Sql & "', XianSHi = '" & SqlStr(DB_XianShi)
                        Sql = Sql & "', Pic0 = '" & SqlStr(DB_TuPian(0)) & "', Pic1 = '" & SqlStr(DB_TuPian(1)) & "', Pic2 = '" & SqlStr(DB_TuPian(2)) & "', Pic3 = '" & SqlStr(DB_TuPian(3)) & "'"
                    End If
                    If Not DBConn.ExecSQLOle(Sql, ConnM_Oleb) Then
                        ConnM_Oleb.Close()
                        Return -7
                    End If
                    ConnM_Oleb.Close()

                    '拷贝logo文件
                    If DB_GongSiLOGO <> "" And Dir(DB_GongSiLOGO, FileAttribute.Normal) <> "" Then
                        Try
                            FileCopy(DB_GongSiLOGO, CfgDB & "Logo")
                        Catch myerror As Exception
                            ' All database writes are already done at this point, so 3 reports a
                            ' completed registration in which only the logo copy failed.
                            Return 3
                        End Try
                    End If

                    '全部完成，返回一个注册标记代码
                    If SelfZHuCe Then
                        Return 2
                    Else
                        Return 1
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns UFSystem for the system database. Otherwise the account number must be numeric,
    ''' between 0 and 999, and exactly three characters after trimming. On rejection it returns an
    ''' empty string and leaves the reason in ErrMsg.
    ''' </summary>
    Public Function GetTongDBName(ByVal isSysDB As Boolean, ByVal ZHangTaoHao As String, ByVal NianDu As Integer) As String
        ErrMsg = ""
        If isSysDB Then
            Return "UFSystem"
        Else
            ' The checks run in order: "abc" fails here, "1000" fails the range check, and "12"
            ' passes both but fails the length check.
            If Not IsNumeric(ZHangTaoHao) Then
                ErrMsg = "帐套号录入错误，请录入数值（范围：001～999）"
                Return ""
            ElseIf Val(ZHangTaoHao) < 0 Or Val(ZHangTaoHao) > 999 Then
                ErrMsg = "帐套号录入错误，范围：001～999"
                Return ""
            ElseIf Trim(ZHangTaoHao).Length <> 3 Then
                ErrMsg = "帐套号录入错误，必须录入三位数字。范围：001～999"
                Return ""
            Else
                ' The trimmed text is used, so leading zeros are kept: "007" with year value N
                ' gives UFDATA_007_N.
                Return "UFDATA_" & Trim(ZHangTaoHao) & "_" & NianDu
            End If
        End If
    End Function

    Public Function GetSMTDBName() As String

    End Function

    ''' <summary>
    ''' Returns True only when the code derived from str equals MiMa. An empty str, or any mismatch,
    ''' ends the function with its default False.
    ''' </summary>
    Public Function GetJiaMiRight(ByVal str As String, ByVal MiMa As String) As Boolean
        Dim j As Integer
        Dim iLen As Integer
        Dim JiaMiStr As String
        Dim JieMiStr As String

        If str = "" Then Return False

        iLen = str.Length
        For j = 1 To iLen
            ' With Option Strict off, + between a String and a Double adds numerically, starting
            ' from 0 for the unset string. JiaMiStr therefore holds the running total of each
            ' character code divided by the length times 3; for "AB" that is 97.5 plus 99, leaving
            ' "196.5".
            JiaMiStr = JiaMiStr + Asc(Mid(str, j, 1)) / iLen * 3
        Next

        iLen = JiaMiStr.Length
        ' Walks the total's text from its second-to-last character back to its second, skipping
        ' both ends. Each character code is divided by 23, and characters 4 to 9 of that
        ' quotient's text are appended, so a quotient whose text is shorter than four characters
        ' adds nothing.
        For j = iLen - 1 To 2 Step -1
            JieMiStr = JieMiStr & Mid((Asc(Mid(JiaMiStr, j, 1)) / 23).ToString, 4, 6)
        Next
        If JieMiStr = MiMa Then Return True
    End Function

End Class
