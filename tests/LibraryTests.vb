Imports Passwordstate
Imports Xunit

''' <summary>The rules of the wizard's own classes that the key tests and the account check rest on.</summary>
Public Class LibraryTests

    <Fact>
    Public Sub ToHexBytes_ReversesToHexStringAndRejectsOtherText()
        Dim key As Byte() = CType(Crypto.GenerateKey(31), Byte())
        Assert.Equal(62, Crypto.ToHexString(key).Length)
        Assert.Equal(key, Crypto.ToHexBytes(Crypto.ToHexString(key)))
        Assert.Throws(Of FormatException)(Function() Crypto.ToHexBytes("ABC"))
        Assert.Throws(Of FormatException)(Function() Crypto.ToHexBytes("1-ab"))
    End Sub

    <Fact>
    Public Sub GetDomainFQDN_JoinsOnlyTheDomainComponents()
        Assert.Equal("cybenex.com.au", ActiveDirectory.GetDomainFQDN("ou=staff,dc=cybenex,dc=com,dc=au"))
    End Sub

End Class
