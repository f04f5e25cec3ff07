''' <summary>
''' Offers two helpers: ReadReg returns a value under a hive subkey as text, and GetFilePath trims a
''' path.
''' </summary>
Public Class clsSystem
    Public Enum RegMainKey
        HKEY_LOCAL_MACHINE = Microsoft.Win32.RegistryHive.LocalMachine
    End Enum

    '读注册表的值，键或值不在时返回空串
    Public Function ReadReg(ByVal MainKey As RegMainKey, ByVal SubKey As String, ByVal ValueName As String) As String
        Dim Key As Microsoft.Win32.RegistryKey
        Key = Microsoft.Win32.RegistryKey.OpenBaseKey(MainKey, Microsoft.Win32.RegistryView.Default).OpenSubKey(SubKey)
        If Key Is Nothing Then Return ""
        Return Key.GetValue(ValueName, "").ToString
    End Function

    '取文件所在的目录，带结尾的分隔符
    Public Function GetFilePath(ByVal FileName As String) As String
        ' For example, "a/b/c.exe" with "/" gives "a/b/"; with no separator, InStrRev gives 0 and
        ' Left returns an empty string.
        Return Left(FileName, InStrRev(FileName, IO.Path.DirectorySeparatorChar))
    End Function
End Class
