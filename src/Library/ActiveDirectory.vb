Namespace Passwordstate

    Public Class ActiveDirectory

        ''' <summary>The DNS name of an LDAP query string: dc=cybenex,dc=com,dc=au gives cybenex.com.au.</summary>
        Public Shared Function GetDomainFQDN(ldapQuery As String) As String
            Dim labels As New List(Of String)
            For Each part As String In ldapQuery.Split(","c)
                Dim pair As String() = part.Split("="c)
                ' A part without exactly one '=', or naming another attribute such as ou, is
                ' skipped; dc matches in any case and values keep theirs, so no dc parts gives "".
                If pair.Length = 2 AndAlso pair(0).Trim().ToLower() = "dc" Then labels.Add(pair(1).Trim())
            Next
            Return String.Join(".", labels)
        End Function

    End Class

End Namespace
