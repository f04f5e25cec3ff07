'Stand-in for the platform (平台) that clsGongJu registers a tool into, and for the Config.TST that a tool
'ships; it makes only what registration reads, from src/Config.sql, values as parameters:
'  PingTai.exe install 目录    the platform's Config.TST (options, a function tree), a logo file, and the
'                              registry value HKEY_LOCAL_MACHINE\平台\Setting\SysPath pointing at 目录
'  PingTai.exe tool 工具目录    the tool's 工具目录/bin/Config.TST with its XinXi row
Imports Mono.Data.Sqlite

Public Module PingTai
    Public Const BanBen As String = "1.0"

    Sub Main(ByVal Args() As String)
        Dim Folder As String = IO.Path.GetFullPath(Args(1) & "/")
        Select Case Args(0)
            Case "install"
                Install(Folder)
            Case "tool"
                Tool(Folder, "GJ001", "报表", "2026-12-01", BanBen)
        End Select
    End Sub

    Public Sub Install(ByVal Folder As String)
        IO.Directory.CreateDirectory(Folder)
        IO.File.WriteAllText(Folder & "Logo.bmp", "公司LOGO")
        Dim XuanXiang() As String = {"版本", BanBen, "公司名称", "示例软件公司", "公司LOGO", Folder & "Logo.bmp",
            "联系人", "张三", "联系电话", "010-12345678", "传真", "010-12345679", "投诉", "400-800-1234",
            "手机", "13800000000", "邮箱", "service@example.com", "网址", "www.example.com", "地址", "北京市",
            "ERP 服务器名称", "localhost", "ERP 数据库用户名", "sa", "ERP 数据库用户密码", "", "ERP 帐套号", "001",
            "ERP 会计年度", "2026", "是否显示公司信息", "1", "截图文件0名称", "Pic0.png", "截图文件1名称", "Pic1.png",
            "截图文件2名称", "", "截图文件3名称", ""}
        Using Conn As SqliteConnection = NewDB(Folder & "Config.TST")
            For i As Integer = 0 To XuanXiang.Length - 1 Step 2
                Exec(Conn, "INSERT INTO XuanXiang(cType, cValue) VALUES(?, ?)", XuanXiang(i), XuanXiang(i + 1))
            Next
            Dim Sql As String = "INSERT INTO GongNengSHu(ID, JiBie, UpID, MingCHeng, SHunXu) VALUES(?, ?, ?, ?, ?)"
            Exec(Conn, Sql, 1, 1, 0, "财务", 1)
            Exec(Conn, Sql, 2, 2, 1, "报表", 1)
            Exec(Conn, Sql, 3, 1, 0, "【其他】", 9999)
        End Using
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("平台\Setting").SetValue("SysPath", Folder)
    End Sub

    Public Sub Tool(ByVal ExeFolder As String, ByVal BianHao As String, ByVal MoKuai As String, ByVal RiQi As String, ByVal BanBen As String)
        IO.Directory.CreateDirectory(ExeFolder & "bin")
        Using Conn As SqliteConnection = NewDB(ExeFolder & "bin/Config.TST")
            Exec(Conn, "INSERT INTO XinXi(BianHao, CHanPin, MoKuai, RiQi, MingCHeng, SHuoMing, LeiXing, XingZHi, ZHuCe, BanBen, CHanPinLei) VALUES(?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                 BianHao, "财务", MoKuai, RiQi, "示例工具", "注册到平台的示例工具", "工具", "免费", "0", BanBen, "ERP")
        End Using
    End Sub

    '按 src/Config.sql 新建一个 Config.TST
    Public Function NewDB(ByVal FileName As String) As SqliteConnection
        IO.File.Delete(FileName)
        NewDB = New SqliteConnection("Data Source=" & FileName)
        NewDB.Open()
        Exec(NewDB, New IO.StreamReader(GetType(PingTai).Assembly.GetManifestResourceStream("Config.sql")).ReadToEnd)
    End Function

    Public Sub Exec(ByVal Conn As SqliteConnection, ByVal Sql As String, ByVal ParamArray Values() As Object)
        Using Cmd As New SqliteCommand(Sql, Conn)
            For Each Value As Object In Values
                Cmd.Parameters.Add(New SqliteParameter With {.Value = Value})
            Next
            Cmd.ExecuteNonQuery()
        End Using
    End Sub
End Module
