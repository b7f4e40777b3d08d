' Stand-in for the update web site that the package updater downloads from, which this machine
' lacks. It serves one folder over HTTP on 127.0.0.1:
'   folders.php        the package folders that the served folder holds, as PHP print_r text
'   <package>/<file>   the file as it is (paths are URL-decoded)
' A package whose manifest.xml names a <credential> answers 401 for its files until the request
' carries the user and password given as the third argument.
' Usage: UpdateServer.exe <port> <folder> [user:password]
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml

Module UpdateServer

    Sub Main(ByVal args() As String)
        If args.Length < 2 Then
            Console.WriteLine("Usage: UpdateServer.exe <port> <folder> [user:password]")
            Environment.ExitCode = 1
            Return
        End If
        Dim Root As String = Path.GetFullPath(args(1)).TrimEnd(Path.DirectorySeparatorChar)
        Dim UserPassword As String = If(args.Length > 2, args(2), "")
        Dim Listener As New HttpListener
        Listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        Listener.Start()
        Console.WriteLine("Serving '" & Root & "' at http://127.0.0.1:" & args(0) & "/")
        Do
            Dim Context As HttpListenerContext = Listener.GetContext()
            Try
                Answer(Context, Root, UserPassword)
            Catch ex As Exception
                Context.Response.StatusCode = 500
                Console.WriteLine("Error: " & ex.Message)
            End Try
            Console.WriteLine(Context.Request.HttpMethod & " " & Context.Request.Url.AbsolutePath & " " & Context.Response.StatusCode)
            Context.Response.Close()
        Loop
    End Sub

    Private Sub Answer(ByVal Context As HttpListenerContext, ByVal Root As String, ByVal UserPassword As String)
        Dim RelPath As String = Uri.UnescapeDataString(Context.Request.Url.AbsolutePath).TrimStart("/"c)
        Dim Body As Byte()
        If RelPath = "folders.php" Then
            Dim Listing As New StringBuilder("Array" & vbLf & "(" & vbLf)
            Dim Folders() As String = Directory.GetDirectories(Root)
            Array.Sort(Folders)
            For i As Integer = 0 To Folders.Length - 1
                Listing.Append("    [" & i & "] => " & Path.GetFileName(Folders(i)) & vbLf)
            Next
            Body = Encoding.UTF8.GetBytes(Listing.Append(")" & vbLf).ToString)
        Else
            Dim FullPath As String = Path.GetFullPath(Path.Combine(Root, RelPath))
            If Not FullPath.StartsWith(Root & Path.DirectorySeparatorChar) OrElse Not File.Exists(FullPath) Then
                Context.Response.StatusCode = 404
                Return
            End If
            Dim Package As String = RelPath.Split("/"c)(0)
            Dim Credential As String = PackageCredential(Path.Combine(Root, Package, "manifest.xml"))
            If RelPath <> Package & "/manifest.xml" AndAlso Credential <> "" AndAlso Not Authorized(Context.Request, UserPassword) Then
                Context.Response.StatusCode = 401
                Context.Response.AddHeader("WWW-Authenticate", "Basic realm=""" & Credential & """")
                Return
            End If
            Body = File.ReadAllBytes(FullPath)
        End If
        Context.Response.ContentLength64 = Body.Length
        Context.Response.OutputStream.Write(Body, 0, Body.Length)
    End Sub

    ''' <summary>The site name in the package's manifest.xml, or "" when it names none.</summary>
    Private Function PackageCredential(ByVal ManifestFile As String) As String
        If Not File.Exists(ManifestFile) Then Return ""
        Dim Manifest As New XmlDocument
        Manifest.Load(ManifestFile)
        Dim Node As XmlNode = Manifest.SelectSingleNode("/package/credential")
        If Node Is Nothing Then Return ""
        Return Node.InnerText.Trim
    End Function

    ''' <summary>True when the request carries Basic credentials equal to user:password.</summary>
    Private Function Authorized(ByVal Request As HttpListenerRequest, ByVal UserPassword As String) As Boolean
        If UserPassword = "" Then Return False
        Return Request.Headers("Authorization") = "Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(UserPassword))
    End Function

End Module
