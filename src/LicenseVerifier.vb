' Decides whether the application may run by checking a locally cached, RSA-signed license token,
' and asks a server when that cache is missing, stale or fails verification. IsLicenseValid is the
' entry point. It reads the file at GetCachePath and checks it with VerifySignature; if that does
' not succeed it calls RequestServerLicense. RequestServerLicense posts the machine identifier,
' verifies the returned token with the same embedded public key and saves it to the cache. The
' cache and the server reply share one JSON shape, a base64 token plus a base64 signature, so a
' saved reply is exactly what the next IsLicenseValid call reads.
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports Microsoft.Win32

Public Class LicenseVerifier
    ' Уникальный код вашего приложения (например: ARCH_PLUGIN)
    Private Const AppCode As String = "CData"

    ' Адрес вашего сервера (в реальном проекте лучше хранить в зашифрованном виде)
    Private Const ServerUrl As String = "https://licensing.example/license_api/check_license.php"

    ''' <summary>
    ''' Creates the per-user folder on demand, so callers can read or write the returned path
    ''' without checking the directory first.
    ''' </summary>
    Private Shared Function GetCachePath() As String
        Dim appDataPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CDataPlugin")
        If Not Directory.Exists(appDataPath) Then Directory.CreateDirectory(appDataPath)
        Return Path.Combine(appDataPath, "license_info.bin")
    End Function

    Public Shared Function IsLicenseValid() As Boolean
        Try
            Dim cachePath As String = GetCachePath()

            ' Если есть кэш — проверяем его
            If File.Exists(cachePath) Then
                Dim jsonCache As String = File.ReadAllText(cachePath)
                Dim serializer As New JavaScriptSerializer()
                Dim cacheObj As Dictionary(Of String, Object) = serializer.Deserialize(Of Dictionary(Of String, Object))(jsonCache)

                Dim tokenB64 As String = cacheObj("token").ToString()
                Dim sigB64 As String = cacheObj("signature").ToString()

                ' A token that fails verification is handled like a missing cache and falls
                ' through to the server request.
                If VerifySignature(tokenB64, sigB64) Then
                    ' Проверяем дату из токена
                    Dim decodedToken As String = Encoding.UTF8.GetString(Convert.FromBase64String(tokenB64))
                    Dim tokenData As Dictionary(Of String, Object) = serializer.Deserialize(Of Dictionary(Of String, Object))(decodedToken)

                    ' The token must carry expiry_date as a parseable date string and issued_at as
                    ' Unix seconds. A missing key or bad format throws, and the outer Catch
                    ' returns False without trying the server.
                    Dim expiry As DateTime = DateTime.Parse(tokenData("expiry_date").ToString())
                    Dim issued As DateTime = DateTimeOffset.FromUnixTimeSeconds(CLng(tokenData("issued_at"))).DateTime

                    ' Кэш действителен, если: не истек по обещанию И не старше 7 дней
                    If expiry > DateTime.Now AndAlso (DateTime.Now - issued).TotalDays < 7 Then
                        ' Both conditions must hold. A token issued 6.5 days ago with an expiry
                        ' next month returns here, while one issued 7.2 days ago falls through to
                        ' the server even though its expiry is still ahead.
                        Return True
                    End If
                End If
            End If

            ' Если кэша нет или он устарел — идем на сервер
            Return RequestServerLicense()

        Catch ex As Exception
        End Try
        ' Reached only when something above threw, whether while parsing the cache or during the
        ' server call.
        Return False
    End Function

    ''' <summary>
    ''' Checks the signature with SHA-256 and the embedded RSA public key, over the token's decoded
    ''' text re-encoded as UTF-8. Malformed base64 or any crypto error yields False rather than an
    ''' exception.
    ''' </summary>
    Private Shared Function VerifySignature(tokenB64 As String, sigB64 As String) As Boolean
        Try
            Dim dataBytes As Byte() = Encoding.UTF8.GetBytes(Encoding.UTF8.GetString(Convert.FromBase64String(tokenB64)))
            Dim signatureBytes As Byte() = Convert.FromBase64String(sigB64)

            Using rsa As New RSACryptoServiceProvider()
                rsa.FromXmlString("<RSAKeyValue><Modulus>0SuM8ENEmAlkInGN/M1X37n1Mctqala4eD/CxnRE22uU2BOGxav+LSI1XDQFZtg70FJPALwAZ3U+rz9MOrilLTOV0txW+aVLJOYXqjHnTxQZjIWpX/onj0ghsZPdklAQHr/NiRU65oy+0BGRR3/9dN74Y7aRKrdZVxqd8+k6z6DlLxmfQKlGqtlChO3Qo9YpG8PCDe9D/lRfYSA/wU2ran16RB1jGtpEwXQQByBqN/eHL3hwzMSgsnCQ7lNiWyXFCS4tF1He8L0EksHRk+JQhym65Sk+kAz8OjX3QucQ7MWNIa7wMk6c2slp9tBfs7lu7mxiDAbFtrG34p8X/ZmQ==</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>")
                Return rsa.VerifyData(dataBytes, "SHA256", signatureBytes)
            End Using
        Catch
            Return False
        End Try
    End Function

    Private Shared Function RequestServerLicense() As Boolean
        Try
            ' The machine GUID from the registry serves as the hardware identifier. When that
            ' value is absent, the default "ID_ERROR" is sent instead.
            Dim hwid As String = Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Cryptography", "MachineGuid", "ID_ERROR").ToString()

            Dim requestData As New Dictionary(Of String, Object) From {
            {"app_code", AppCode},
            {"hwid", hwid}
        }

            Dim serializer As New JavaScriptSerializer()
            Dim jsonRequest As String = serializer.Serialize(requestData)
            Dim byteArray As Byte() = Encoding.UTF8.GetBytes(jsonRequest)

            Dim request = CType(WebRequest.Create(ServerUrl), HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "application/json"

            Using dataStream As Stream = request.GetRequestStream()
                dataStream.Write(byteArray, 0, byteArray.Length)
            End Using

            Dim responseText As String
            Using response As WebResponse = request.GetResponse()
                Using reader As New StreamReader(response.GetResponseStream())
                    responseText = reader.ReadToEnd()
                End Using
            End Using

            Dim resultObj As Dictionary(Of String, Object) = serializer.Deserialize(Of Dictionary(Of String, Object))(responseText)

            ' Only these two status strings are accepted. Any other status, or a reply lacking
            ' status, token or signature, returns False and leaves the existing cache untouched.
            If resultObj("status").ToString() = "OK" Or resultObj("status").ToString() = "TRIAL_CREATED" Then
                Dim tokenB64 As String = resultObj("token").ToString()
                Dim sigB64 As String = resultObj("signature").ToString()

                ' Принимаем ответ только с корректно подписанным токеном
                If Not VerifySignature(tokenB64, sigB64) Then Return False

                ' Сохраняем подписанный токен в кэш
                Dim cacheData As New Dictionary(Of String, Object) From {
                {"token", tokenB64},
                {"signature", sigB64}
            }

                ' Replaces any previous cache, so later IsLicenseValid calls can succeed without
                ' the server for up to seven days from the token's issue time.
                File.WriteAllText(GetCachePath(), serializer.Serialize(cacheData))
                Return True
            End If

        Catch
        End Try
        ' Network, HTTP and parse failures all end here through the empty Catch.
        Return False
    End Function
End Class
