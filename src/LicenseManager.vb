Imports System
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization
Imports Microsoft.Win32
Imports Autodesk.AutoCAD.EditorInput ' Для команды проверки

''' <summary>
''' Licence check for the plugin: it asks the server first and falls back to a locally cached signed
''' token only when no server status could be obtained, so a server refusal always wins over the
''' cache.
''' </summary>
Public Module LicenseManager

    ' ==================================================================
    ' ⚙️ НАСТРОЙКИ ВАШЕЙ ПРОГРАММЫ
    ' ==================================================================
    Private Const AppCode As String = "CData"

    ''' <summary>
    ''' Endpoint that receives the JSON POST built in RequestServerLicense and answers with a JSON
    ''' object holding status, token, signature and expiry_date.
    ''' </summary>
    Private Const ServerUrl As String = "https://license.example/license_api/check_license.php"

    ' Публичный ключ для проверки подписи лицензии.
    ' Этот ключ можно вшивать в код, его не страшно украсть.
    Public Const PublicKeyXml As String = "<RSAKeyValue><Modulus>0SuM8ENEmAlkInGN/M1X37n1Mctqala4eD/CxnRE22uU2BOGxav+LSI1XDQFZtg70FJPALwAZ3U+rz9MOrilLTOV0txW+aVLJOYXqjHnTxQZjIWpX/onj0ghsZPdklAQHr/NiRU65oy+0BGRR3/9dN74Y7aRKrdZVxqd8+k6z6DlLxmfQKlGqtlChO3Qo9YpG8PCDe9D/lRfYSA/wU2ran16RB1jGtpEwXQQByBqN/eHL3hwzMSgsnCQ7lNiWyXFCS4tF1He8L0EksHRk+JQhym65Sk+kAz8OjX3QucQ7MWNIa7wMk6c2slp9tBfs7lu7mxiDAbFtrG34p8X/ZmQ==</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"

    ' Получить Hardware ID компьютера
    Private Function GetMachineHWID() As String
        ' Reads the Windows machine GUID so the server can tie the licence to this computer; the
        ' same value is shown to the user when access is refused.
        Dim key As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Cryptography"
        Dim name As String = "MachineGuid"
        ' The third argument is returned when the value name is absent, so the caller gets the
        ' text ID_ERROR instead of an exception in that case.
        Dim value = Registry.GetValue(key, name, "ID_ERROR")
        Return value.ToString()
    End Function

    Private Function GetCachePath() As String
        ' Creates the per-user folder on demand, so File.WriteAllText in RequestServerLicense
        ' never has to create it first.
        Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CDataPlugin")

        If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
        Return Path.Combine(folder, "license_cache.dat")
    End Function

    ''' <summary>
    ''' Returns True if a verified online answer or an unexpired, correctly signed cached token is
    ''' found; every exception, including a malformed cache file, ends as False without a message.
    ''' </summary>
    Public Function RunTest(ed As Editor) As Boolean
        Try
            ' 1. Сначала пробуем пойти на сервер (это доказывает наличие интернета)
            Dim serverStatus As String = ""
            Dim onlineSuccess As Boolean = RequestServerLicense(ed, serverStatus)

            ' A successful online check has already refreshed the cache file and printed the
            ' expiry date, so nothing more is done here.
            If onlineSuccess Then Return True

            ' Если сервер сказал "НЕТ" (а не просто не ответил), запрещаем работу
            If serverStatus <> "" Then
                ' A non-empty status means the server answered, so the offline cache is not
                ' consulted even if it would still be valid.
                ed.WriteMessage(vbLf & "🚫 Лицензия отклонена сервером: " & serverStatus)
                ed.WriteMessage(vbLf & "🆔 Ваш ID для запроса: " & GetMachineHWID())
                Return False
            End If

            ' 2. Если сервер не ответил (интернета нет), проверяем кэш ("Оффлайн режим")
            Dim cachePath As String = GetCachePath()
            ' Reached only when no status came back: no network, a timeout, an HTTP error or a
            ' reply without a status field.
            If File.Exists(cachePath) Then
                Dim jsonContent As String = File.ReadAllText(cachePath)
                Dim serializer As New JavaScriptSerializer()
                Dim storedLicense As Dictionary(Of String, Object) = serializer.Deserialize(Of Dictionary(Of String, Object))(jsonContent)

                ' The cache file holds exactly the token and signature strings saved by
                ' RequestServerLicense; a missing key throws and is caught below, returning False.
                Dim tokenB64 As String = storedLicense("token").ToString()
                Dim sigB64 As String = storedLicense("signature").ToString()

                ' Проверяем подпись
                If VerifySignature(tokenB64, sigB64) Then
                    ' The signature is checked before the token is decoded, so expiry_date is read
                    ' only from data signed by the matching private key.
                    Dim tokenJson = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(tokenB64))
                    Dim payload = serializer.Deserialize(Of Dictionary(Of String, Object))(tokenJson)
                    Dim expiryDate As DateTime = DateTime.Parse(payload("expiry_date").ToString())

                    ' Compared against local time; a token dated tomorrow is accepted today, and
                    ' one dated now or earlier is treated as expired.
                    If expiryDate > DateTime.Now Then
                        ed.WriteMessage(vbLf & "✅ Оффлайн лицензия активна до: " & expiryDate.ToShortDateString())
                        Return True
                    Else
                        ed.WriteMessage(vbLf & "❌ Оффлайн лицензия истекла: " & expiryDate.ToShortDateString())
                        ed.WriteMessage(vbLf & "🆔 Ваш ID: " & GetMachineHWID())
                    End If
                End If
            End If

            ' Printed when there is no cache file, the signature fails, or the cached licence has
            ' expired.
            ed.WriteMessage(vbLf & "🚫 Нет действующей лицензии. Требуется интернет.")
            Return False

        Catch ex As Exception
            Return False
        End Try
    End Function

    ' Проверка подписи (используем ПУБЛИЧНЫЙ ключ)
    Private Function VerifySignature(tokenB64 As String, sigB64 As String) As Boolean
        Try
            ' The token is Base64 of UTF-8 JSON; decoding and re-encoding yields the exact byte
            ' sequence the signature covers.
            Dim jsonStr As String = Encoding.UTF8.GetString(Convert.FromBase64String(tokenB64))
            Dim dataBytes As Byte() = Encoding.UTF8.GetBytes(jsonStr)
            Dim signature As Byte() = Convert.FromBase64String(sigB64)

            Using rsa As New RSACryptoServiceProvider()
                rsa.FromXmlString(PublicKeyXml)
                ' Checks an RSA PKCS#1 v1.5 signature over the SHA-256 hash of the token bytes
                ' using the embedded public key; any decoding or key error returns False.
                Return rsa.VerifyData(dataBytes, "SHA256", signature)
            End Using
        Catch
            Return False
        End Try
    End Function

    ' Основная логика: Сервер + Кэш
    Private Function RequestServerLicense(ed As Editor, ByRef serverStatus As String) As Boolean
        ' Cleared first so that every early exit or network failure reports "no answer" to RunTest
        ' rather than a stale status.
        serverStatus = ""
        Try
            Dim machineId As String = GetMachineHWID()

            ' 1. Формируем JSON запрос
            Dim post As New Dictionary(Of String, Object) From {
                {"app_code", AppCode},
                {"hwid", machineId},
                {"pc_name", Environment.MachineName},
                {"user_name", Environment.UserName},
                {"timestamp", DateTimeOffset.UtcNow.ToUnixTimeSeconds()},
                {"nonce", Guid.NewGuid().ToString("N")}
            }

            ' The request carries the machine id plus a Unix-seconds timestamp and a 32-hex-digit
            ' nonce from the GUID "N" format, so no two requests have identical bodies.
            Dim serializer As New JavaScriptSerializer()
            Dim jsonRequest As String = serializer.Serialize(post)
            Dim byteRequest As Byte() = Encoding.UTF8.GetBytes(jsonRequest)

            ' 2. Отправляем запрос
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
            ' The protocol setting is process-wide and must be in place before the connection is
            ' opened.
            Dim req As HttpWebRequest = CType(WebRequest.Create(ServerUrl), HttpWebRequest)
            req.Method = "POST"
            req.ContentType = "application/json"
            ' Four seconds in milliseconds; a timeout raises a WebException, which the Catch turns
            ' into the offline path.
            req.Timeout = 4000

            Using reqStream As Stream = req.GetRequestStream()
                reqStream.Write(byteRequest, 0, byteRequest.Length)
            End Using

            ' 3. Читаем ответ
            Dim responseString As String = ""
            ' HttpWebRequest throws on non-success HTTP codes, so server errors also land in the
            ' Catch and count as no answer.
            Using res As HttpWebResponse = CType(req.GetResponse(), HttpWebResponse)
                Using sr As New StreamReader(res.GetResponseStream())
                    responseString = sr.ReadToEnd()
                End Using
            End Using

            ' 4. Парсим ответ
            Dim response As Dictionary(Of String, Object) = serializer.Deserialize(Of Dictionary(Of String, Object))(responseString)

            ' Leaves serverStatus empty, so RunTest still tries the cache.
            If Not response.ContainsKey("status") Then Return False
            Dim status As String = response("status").ToString()
            ' Set before the checks below, so RunTest treats any status received here as a server
            ' answer.
            serverStatus = status

            ' Если статус ОК или СОЗДАН ТРИАЛ - сохраняем в кэш!
            If status = "OK" Or status = "TRIAL_CREATED" Then

                ' Проверяем наличие данных для кэша
                If Not response.ContainsKey("token") OrElse Not response.ContainsKey("signature") Then
                    ' Without both parts nothing can be cached or verified, so the online check
                    ' fails.
                    Return False
                End If

                ' Принимаем только лицензию с действительной подписью
                If Not VerifySignature(response("token").ToString(), response("signature").ToString()) Then
                    ' An unverifiable token is neither cached nor accepted.
                    Return False
                End If

                ' Сохраняем файл
                Dim cacheData As New Dictionary(Of String, Object) From {
                    {"token", response("token").ToString()},
                    {"signature", response("signature").ToString()}
                }
                ' Replaces any earlier cache, so the offline fallback always reflects the last
                ' verified answer.
                File.WriteAllText(GetCachePath(), serializer.Serialize(cacheData), Encoding.UTF8)

                Dim expiry As String = ""
                ' expiry_date is optional in the reply; without it the message shows an empty
                ' date.
                If response.ContainsKey("expiry_date") Then expiry = response("expiry_date").ToString()
                ed.WriteMessage(vbLf & "✅ Лицензия подтверждена до: " & expiry & vbCrLf)

                Return True
            Else
                ' Если статус EXPIRED или DENIED - удаляем кэш
                If File.Exists(GetCachePath()) Then File.Delete(GetCachePath())
                ' The cache was just deleted, so a refused or expired licence cannot be revived
                ' offline on a later run.
                Return False
            End If

        Catch
            ' Сюда попадаем, если нет интернета (Таймаут или ошибка сети)
            Return False
        End Try
    End Function

End Module
