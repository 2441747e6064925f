Imports System.Security.Cryptography

''' <summary>
''' Licence keys are issued by the maker: a key is the Base64 RSA signature (SHA-256, PKCS#1 v1.5)
''' of the user ID. The program holds only the public key, so it can verify a key but never make one.
''' </summary>
Module KeyModule
    Private Const PUBLIC_MODULUS As String = "misn1/y2xCeBdJeRYPzuV2ZHuHgTcYHlk2G1VR5T3js5ZBKI4cxqJLDQiiCt9zlGJb4WSGyuZNHx2BSl2xPON2CNVTX8wVIeFTiC7HWCQldvKjOSsneWoLQfbi5zplmn+v2w7fGZJnOiYxXTXJtS6EU2/KuIwYa4jX+MtMcXw2xlPGEhby4L0dPz4egQ/TX1eHcvS+PRiQ1+UGXdljEvKYAPIm4ry9Sw0pXKZlQ4FgRsnSBObts5GPUCQW0bzqw1+1yJl9e+Y5LKPym5zUmfx+I4xyzwZzqnrpN9+mpqJB7OcKjtfa8Z+5Lbxwd7UEuIVOR2qR49aBWdeL/oHaxjdQ=="
    Private Const PUBLIC_EXPONENT As String = "AQAB"

    'ライセンスキーの確認（"U"：ユーザーIDとライセンスキー）
    Public Function KeyCheck(ByVal strKind As String) As Boolean
        If strKind <> "U" Then Return False

        Dim strID As String = Settings.Instance.UserID
        Dim strKey As String = Settings.Instance.UserKey
        If strID = "" Or strKey = "" Then Return False

        Dim param As New RSAParameters
        param.Modulus = Convert.FromBase64String(PUBLIC_MODULUS)
        param.Exponent = Convert.FromBase64String(PUBLIC_EXPONENT)

        Using rsa As New RSACryptoServiceProvider
            rsa.ImportParameters(param)
            Try
                Return rsa.VerifyData(System.Text.Encoding.UTF8.GetBytes(strID), CryptoConfig.MapNameToOID("SHA256"), Convert.FromBase64String(strKey))
            Catch ex As FormatException
                ' Not Base64: not a key at all.
                Return False
            End Try
        End Using
    End Function
End Module
