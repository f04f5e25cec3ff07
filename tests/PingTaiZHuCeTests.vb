'每个测试有自己的平台目录、工具目录和注册表值；注册表只有一个，所以这些测试在一个类里依次运行
Public Class PingTaiZHuCeTests
    Implements IDisposable
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own random temp folder.
    ''' </summary>
    Private ReadOnly Folder As String = IO.Path.GetTempPath() & IO.Path.GetRandomFileName() & "/"
    Private ReadOnly ExeFile As String = Folder & "tool/Tool.exe"
    Private ReadOnly ToolDB As String = Folder & "tool/bin/Config.TST"
    Private ReadOnly PingTaiDB As String = Folder & "pingtai/Config.TST"
    Private ReadOnly GongJu As New clsGongJu.clsGongJu

    ''' <summary>
    ''' Install also points the registry value SysPath at this folder, so it must run before any
    ''' PingTaiZHuCe call; the tool is GJ001 under module 报表 at the platform's version.
    ''' </summary>
    Public Sub New()
        PingTai.Install(Folder & "pingtai/")
        PingTai.Tool(Folder & "tool/", "GJ001", "报表", "2026-12-01", PingTai.BanBen)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(Folder, True)
    End Sub

    ''' <summary>
    ''' Reads the first column of the first row as text; NULL or no row comes back as an empty
    ''' string.
    ''' </summary>
    Private Function Value(ByVal DBFile As String, ByVal Sql As String) As String
        Using Conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & DBFile)
            Conn.Open()
            Return Convert.ToString(New Mono.Data.Sqlite.SqliteCommand(Sql, Conn).ExecuteScalar)
        End Using
    End Function

    <Fact>
    Public Sub RegistersANewToolThenFindsItRegisteredAndUpdatesItsChangedDate()
        Assert.Equal(1, GongJu.PingTaiZHuCe(ExeFile, "GJ001", "-1"))
        ' The new node takes the next free ID, 4, under 报表 (ID 2, level 2), so its level is 3.
        Assert.Equal("4|3|2|示例工具|1", Value(PingTaiDB, "SELECT ID || '|' || JiBie || '|' || UpID || '|' || MingCHeng || '|' || MoJi FROM GongNengSHu WHERE BiaoZHu = 'GJ001'"))
        Assert.Equal(ExeFile, Value(PingTaiDB, "SELECT ExePath FROM GongNengJiLu WHERE SHuID = 4 AND BianHao = 'GJ001'"))
        ' Registration marks the tool as registered and copies company options from the platform
        ' into the tool's XinXi row.
        Assert.Equal("1|示例软件公司|010-12345678|400-800-1234|localhost|2026|Pic0.png", Value(ToolDB, "SELECT ZHuCe || '|' || GongSiMingCHeng || '|' || GongSiDianHua || '|' || GongSiTouSu || '|' || DBServer || '|' || NianDu || '|' || Pic0 FROM XinXi"))
        Assert.Equal("公司LOGO", IO.File.ReadAllText(Folder & "tool/bin/Logo"))

        ' A second call finds GJ001 already registered and returns 2; it still returns 2 after the
        ' tool database is rebuilt with a later date.
        Assert.Equal(2, GongJu.PingTaiZHuCe(ExeFile, "GJ001", "-1"))
        PingTai.Tool(Folder & "tool/", "GJ001", "报表", "2026-12-15", PingTai.BanBen)
        Assert.Equal(2, GongJu.PingTaiZHuCe(ExeFile, "GJ001", "-1"))
        ' There is still one node and record, now holding the new date.
        Assert.Equal("1|2026-12-15", Value(PingTaiDB, "SELECT COUNT(*) || '|' || MAX(RiQi) FROM GongNengSHu, GongNengJiLu WHERE BiaoZHu = 'GJ001' AND BianHao = 'GJ001'"))
        ' The rebuilt row is marked registered, but on this path the company fields stay empty.
        Assert.Equal("1", Value(ToolDB, "SELECT COUNT(*) FROM XinXi WHERE ZHuCe = '1' AND DBServer IS NULL"))
    End Sub

    <Fact>
    Public Sub PutsAToolWithoutItsModuleUnderOtherAndAnotherUnderTheGivenNode()
        PingTai.Tool(Folder & "tool/", "GJ001", "无此模块", "2026-12-01", PingTai.BanBen)
        PingTai.Tool(Folder & "tool2/", "GJ002", "报表", "2026-12-01", PingTai.BanBen)
        ' With TreeID -1 the node is found by module, and an unknown module goes under 【其他】 (ID
        ' 3); TreeID 1 puts GJ002 straight under 财务.
        Assert.Equal(1, GongJu.PingTaiZHuCe(ExeFile, "GJ001", "-1"))
        Assert.Equal(1, GongJu.PingTaiZHuCe(Folder & "tool2/Tool.exe", "GJ002", "1"))
        Assert.Equal("3|2", Value(PingTaiDB, "SELECT UpID || '|' || JiBie FROM GongNengSHu WHERE BiaoZHu = 'GJ001'"))
        Assert.Equal("1|2", Value(PingTaiDB, "SELECT UpID || '|' || JiBie FROM GongNengSHu WHERE BiaoZHu = 'GJ002'"))
    End Sub

    <Fact>
    Public Sub RegistersAnyToolForThePlatform()
        ' PingTai is accepted even though the tool database holds GJ001.
        Assert.Equal(1, GongJu.PingTaiZHuCe(ExeFile, "PingTai", "-1"))
    End Sub

    <Fact>
    Public Sub RefusesAnotherToolNumberOrVersion()
        ' Returns -3 for a number unlike the tool's and -4 for a version unlike the platform's
        ' 1.0; neither writes a node.
        Assert.Equal(-3, GongJu.PingTaiZHuCe(ExeFile, "GJ002", "-1"))
        PingTai.Tool(Folder & "tool/", "GJ001", "报表", "2026-12-01", "2.0")
        Assert.Equal(-4, GongJu.PingTaiZHuCe(ExeFile, "GJ001", "-1"))
        Assert.Equal("0", Value(PingTaiDB, "SELECT COUNT(*) FROM GongNengSHu WHERE BiaoZHu = 'GJ001'"))
    End Sub

    <Fact>
    Public Sub RefusesWithoutThePlatformOrADatabase()
        IO.File.Delete(ToolDB)
        ' Returns -1 with no tool database, -6 for an empty platform file, and -2 when SysPath is
        ' wrong or deleted.
        Assert.Equal(-1, GongJu.PingTaiZHuCe(ExeFile, "GJ001", "-1"))
        PingTai.Tool(Folder & "tool/", "GJ001", "报表", "2026-12-01", PingTai.BanBen)
        IO.File.WriteAllBytes(PingTaiDB, {})
        Assert.Equal(-6, GongJu.PingTaiZHuCe(ExeFile, "GJ001", "-1"))
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("平台\Setting").SetValue("SysPath", Folder & "none/")
        Assert.Equal(-2, GongJu.PingTaiZHuCe(ExeFile, "GJ001", "-1"))
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("平台\Setting").DeleteValue("SysPath")
        Assert.Equal(-2, GongJu.PingTaiZHuCe(ExeFile, "GJ001", "-1"))
    End Sub

    <Fact>
    Public Sub ReturnsThreeWhenTheLogoCannotBeCopied()
        'bin/Logo 是目录（Mono 的 FileCopy 会拷进目录，所以里面再有同名目录）
        IO.Directory.CreateDirectory(Folder & "tool/bin/Logo/Logo.bmp")
        ' The failed logo copy yields 3 instead of 1.
        Assert.Equal(3, GongJu.PingTaiZHuCe(ExeFile, "GJ001", "-1"))
    End Sub
End Class
