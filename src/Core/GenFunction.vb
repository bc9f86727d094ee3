Imports System.Configuration
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace Cylaza.Mediware.CAS.Core

    ' The page's shared helpers: session check, page scripts, error log, URL codes, unit limit.
    Public Class GenFunction

        ' The folder that holds the database and the error log: TV_DATA_DIR where the start sets it, else App_Data.
        Friend Shared Function DataFolder() As String
            Dim folder As String = Environment.GetEnvironmentVariable("TV_DATA_DIR")
            If String.IsNullOrEmpty(folder) Then folder = Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data")
            Return folder
        End Function

        ' Sends a visitor who has not signed in to the sign-in page (the SignInUrl setting), with nothing of the page.
        ' The response is not ended: on Mono that aborts the thread inside the page's Try, which logs it as an error.
        Public Sub CheckTVSession()
            Dim context As HttpContext = HttpContext.Current
            If context.Session("UserCode") Is Nothing Then
                context.Response.Redirect(ConfigurationManager.AppSettings("SignInUrl"), False)
                context.Response.Flush()
                context.Response.SuppressContent = True
                context.ApplicationInstance.CompleteRequest()
            End If
        End Sub

        ' Registers the script with the ScriptManager, under a key of its own, so that it runs after a full
        ' load and after an UpdatePanel postback alike. waitForReady True: it runs once the document is ready
        ' (inside jQuery's $(function(){...})); False: it runs as soon as the browser reaches it.
        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal waitForReady As Boolean)
            If waitForReady Then script = "$(function(){" & script & "});"
            ScriptManager.RegisterStartupScript(page, page.GetType(), Guid.NewGuid().ToString(), script, True)
        End Sub

        ' Appends the message, the two details and the exception to ErrorLog.txt in the data folder.
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal detail1 As String, ByVal detail2 As String)
            File.AppendAllText(Path.Combine(DataFolder(), "ErrorLog.txt"),
                Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & " " & detail1 & " " & detail2 & Environment.NewLine &
                ex.ToString() & Environment.NewLine)
        End Sub

        ' Encrypts the text with AES under the EncryptionKey setting, a random IV in front, as a URL-safe token.
        ' The page only asks for mode "A"; there is one cipher.
        Public Function GetEncriptData(ByVal text As String, ByVal mode As String) As String
            Using cipher As Aes = Aes.Create(), hash As SHA256 = SHA256.Create()
                cipher.Key = hash.ComputeHash(Encoding.UTF8.GetBytes(ConfigurationManager.AppSettings("EncryptionKey")))
                Dim plain As Byte() = Encoding.UTF8.GetBytes(text)
                Dim encrypted As Byte() = cipher.CreateEncryptor().TransformFinalBlock(plain, 0, plain.Length)
                Return HttpServerUtility.UrlTokenEncode(cipher.IV.Concat(encrypted).ToArray())
            End Using
        End Function

        ' The number of display units a clinic may have (the TVDisplayCount setting).
        Public Function CheckTVDisplayCount() As Integer
            Return CInt(ConfigurationManager.AppSettings("TVDisplayCount"))
        End Function

    End Class

End Namespace
