' Stand-in for the Moserware.Security.Cryptography secret splitter, which no registry here serves.
' A real threshold scheme (Shamir's, over GF(256)) on the message's UTF-8 bytes, with only the
' members that the page calls. A share is one line, "x-hexbytes", so it fits an XML attribute value
' and a database column. The polynomial's coefficients are random, so splitting the same message
' twice gives other shares, and shares of different splits don't combine.
Imports System.Collections.Generic
Imports System.Security.Cryptography
Imports System.Text

Namespace Moserware.Security.Cryptography

    Public NotInheritable Class SecretSplitter

        ''' <summary>Splits the message into shareCount shares, any threshold of which rebuild it.</summary>
        Public Shared Function SplitMessage(message As String, threshold As Integer, shareCount As Integer) As IEnumerable(Of String)
            Dim secret As Byte() = Encoding.UTF8.GetBytes(message)
            ' coefficients(d)(i) is the factor of x^d for byte i; the constant term is the secret byte
            Dim coefficients(threshold - 1)() As Byte
            coefficients(0) = secret
            Using random As RandomNumberGenerator = RandomNumberGenerator.Create()
                For d As Integer = 1 To threshold - 1
                    coefficients(d) = New Byte(secret.Length - 1) {}
                    random.GetBytes(coefficients(d))
                Next
            End Using

            Dim shares As New List(Of String)
            For x As Integer = 1 To shareCount
                Dim y(secret.Length - 1) As Byte
                For i As Integer = 0 To secret.Length - 1
                    ' Horner's rule, highest power first
                    Dim value As Byte = 0
                    For d As Integer = threshold - 1 To 0 Step -1
                        value = GF256.Multiply(value, CByte(x)) Xor coefficients(d)(i)
                    Next
                    y(i) = value
                Next
                shares.Add(x.ToString() & "-" & BitConverter.ToString(y).Replace("-", "").ToLowerInvariant())
            Next
            Return shares
        End Function

    End Class

    Public NotInheritable Class SecretCombiner

        ''' <summary>Rebuilds the message from shares given one a line; empty lines are ignored.</summary>
        Public Shared Function Combine(allShares As String) As CombinedSecret
            Dim xs As New List(Of Byte)
            Dim ys As New List(Of Byte())
            For Each line As String In allShares.Split(New Char() {ChrW(13), ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
                Dim share As String = line.Trim()
                If share = "" Then Continue For
                Dim dash As Integer = share.IndexOf("-"c)
                xs.Add(Byte.Parse(share.Substring(0, dash)))
                Dim hex As String = share.Substring(dash + 1)
                Dim y(hex.Length \ 2 - 1) As Byte
                For i As Integer = 0 To y.Length - 1
                    y(i) = Convert.ToByte(hex.Substring(i * 2, 2), 16)
                Next
                ys.Add(y)
            Next

            ' Lagrange interpolation at x = 0; in GF(256) subtraction is XOR
            Dim secret(ys(0).Length - 1) As Byte
            For j As Integer = 0 To xs.Count - 1
                Dim basis As Byte = 1
                For m As Integer = 0 To xs.Count - 1
                    If m <> j Then basis = GF256.Multiply(basis, GF256.Divide(xs(m), xs(m) Xor xs(j)))
                Next
                For i As Integer = 0 To secret.Length - 1
                    secret(i) = secret(i) Xor GF256.Multiply(ys(j)(i), basis)
                Next
            Next
            Return New CombinedSecret(Encoding.UTF8.GetString(secret))
        End Function

    End Class

    Public NotInheritable Class CombinedSecret

        Public ReadOnly Property RecoveredTextString As String

        Friend Sub New(text As String)
            RecoveredTextString = text
        End Sub

    End Class

    ''' <summary>Arithmetic in GF(2^8) with the polynomial x^8 + x^4 + x^3 + x + 1.</summary>
    Friend NotInheritable Class GF256

        Private Shared ReadOnly Exp(509) As Byte
        Private Shared ReadOnly Log(255) As Integer

        Shared Sub New()
            Dim value As Integer = 1
            For i As Integer = 0 To 254
                Exp(i) = CByte(value)
                Exp(i + 255) = CByte(value)
                Log(value) = i
                ' multiply by the generator 3
                value = value Xor (value << 1)
                If value > 255 Then value = value Xor &H11B
            Next
        End Sub

        Public Shared Function Multiply(a As Byte, b As Byte) As Byte
            If a = 0 OrElse b = 0 Then Return 0
            Return Exp(Log(a) + Log(b))
        End Function

        Public Shared Function Divide(a As Byte, b As Byte) As Byte
            If b = 0 Then Throw New DivideByZeroException()
            If a = 0 Then Return 0
            Return Exp(Log(a) + 255 - Log(b))
        End Function

    End Class

End Namespace
