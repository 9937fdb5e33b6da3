Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' The licence: how many users and viewers may be set up. It is read from the licence file,
''' lines "AnzahlUser=n" and "AnzahlViewer=n" followed by "Signatur=" and the base64 RSA/SHA-256
''' signature of the lines before it (each ended by a line feed), made with the vendor's private
''' key. A missing file, an unreadable file or a wrong signature throws.
''' </summary>
Public Class Licence
    Private Const LicenceFileName As String = "FastFinder.lic"
    Private Const PublicKey As String = "<RSAKeyValue><Modulus>0DCzidg7wH0xu2n8X0pymEm/KAsCoDuyX6hTQlN1A6heJ4Cd27Kzw3+gmyAKGD8Rhp8mHywMO1Z0QHvm9F8oGP40MhErvn+hXppIIqoO4nEAf1a3Ifm8V/5rc1KiXQg9UdzdUFUyoo1fDxcRc5+1EXahDWKWXgzb8d62hk8yH6rr8FdQ8l7HIRpcerKWquDUu3mog4b+tg9JQMy9ucft7rPZJfjGoz3g+D3We74bZC6gOWpBie0FxpZ8zqDH5F83iJRZMEqEit0pHEcBZVJLWzRqxlWDGjD7tWeE4iaSDdS1+INXqTti2RUuw5QRxXL8D2NxBpOMDQrj9dLlgspCFw==</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"

    ''' <summary>The licence read so far, or Nothing.</summary>
    Public Shared Property CurrentLicence As Licence

    Private ReadOnly Values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>The licence file in Folder.</summary>
    Public Shared Function GetFilename(ByVal Folder As String) As String
        Return Path.Combine(If(Folder, ""), LicenceFileName)
    End Function

    Public Sub New(ByVal Filename As String)
        Dim signed As New StringBuilder()
        Dim signature As Byte() = Nothing
        For Each line As String In File.ReadAllLines(Filename)
            Dim eq As Integer = line.IndexOf("="c)
            If eq < 0 Then Continue For
            Dim key As String = line.Substring(0, eq).Trim()
            If key.Equals("Signatur", StringComparison.OrdinalIgnoreCase) Then
                signature = Convert.FromBase64String(line.Substring(eq + 1).Trim())
                Exit For
            End If
            signed.Append(line).Append(vbLf)
            Values(key) = line.Substring(eq + 1).Trim()
        Next
        If signature Is Nothing Then Throw New InvalidDataException("Die Lizenzdatei ist nicht signiert.")
        Using rsa As New RSACryptoServiceProvider()
            rsa.FromXmlString(PublicKey)
            If Not rsa.VerifyData(Encoding.UTF8.GetBytes(signed.ToString()), "SHA256", signature) Then
                Throw New InvalidDataException("Die Signatur der Lizenzdatei ist ungültig.")
            End If
        End Using
    End Sub

    Public ReadOnly Property AnzahlUser() As Integer
        Get
            Return Integer.Parse(Values("AnzahlUser"))
        End Get
    End Property

    Public ReadOnly Property AnzahlViewer() As Integer
        Get
            Return Integer.Parse(Values("AnzahlViewer"))
        End Get
    End Property
End Class
