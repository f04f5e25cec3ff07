'调用 clsGongJu 的工具：
'  Example.exe register 工具编号 TreeID   把本工具注册到平台，打印返回的代码
'  Example.exe dbname 帐套号 会计年度       打印数据库名，或错误信息
'  Example.exe check 字符串 密码           打印校验结果
Module Example
    Sub Main(ByVal Args() As String)
        Dim GongJu As New clsGongJu.clsGongJu
        Select Case Args(0)
            Case "register"
                Console.WriteLine(GongJu.PingTaiZHuCe(Reflection.Assembly.GetEntryAssembly.Location, Args(1), Args(2)))
            Case "dbname"
                Dim DBName As String = GongJu.GetTongDBName(False, Args(1), Args(2))
                Console.WriteLine(If(DBName = "", GongJu.ErrMsg, DBName))
            Case "check"
                Console.WriteLine(GongJu.GetJiaMiRight(Args(1), Args(2)))
        End Select
    End Sub
End Module
