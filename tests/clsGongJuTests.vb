''' <summary>
''' Checks that GetTongDBName names databases and refuses bad account numbers, each refusal
''' returning an empty string and setting ErrMsg, and that GetJiaMiRight rejects bad input.
''' </summary>
Public Class clsGongJuTests
    <Fact>
    Public Sub GetTongDBNameNamesTheDatabaseOrRefusesTheAccount()
        Dim GongJu As New clsGongJu.clsGongJu
        ' True gives the system database even with an empty account; False gives UFDATA_ plus
        ' account and year.
        Assert.Equal("UFSystem", GongJu.GetTongDBName(True, "", 2024))
        Assert.Equal("UFDATA_001_2024", GongJu.GetTongDBName(False, "001", 2024))
        Assert.Equal("", GongJu.ErrMsg)
        ' The refusals cover a non-numeric account, an out-of-range one, and one with the wrong
        ' length.
        For Each Refusal As String() In {({"abc", "帐套号录入错误，请录入数值（范围：001～999）"}),
                                         ({"1000", "帐套号录入错误，范围：001～999"}),
                                         ({"01", "帐套号录入错误，必须录入三位数字。范围：001～999"})}
            Assert.Equal("", GongJu.GetTongDBName(False, Refusal(0), 2024))
            Assert.Equal(Refusal(1), GongJu.ErrMsg)
        Next
    End Sub

    <Fact>
    Public Sub GetJiaMiRightRefusesAWrongCodeAndAnEmptyString()
        Dim GongJu As New clsGongJu.clsGongJu
        Assert.False(GongJu.GetJiaMiRight("abc", "123"))
        Assert.False(GongJu.GetJiaMiRight("", ""))
    End Sub
End Class
