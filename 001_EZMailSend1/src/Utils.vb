Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Helpers shared by EZMailSend and EZMSCreator.
''' </summary>
Public Module Utils

    ''' <summary>
    ''' Trims spaces, tabs, carriage returns and line feeds at both ends, since switches come from
    ''' multi-line config files. Nothing gives "".
    ''' </summary>
    Public Function SuperTrim(ByVal sStr As String) As String
        If sStr Is Nothing Then Return ""
        Return sStr.Trim(" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf)
    End Function

    ''' <summary>
    ''' True when standard input is piped or redirected from a file.
    ''' </summary>
    Public Function IsSTDIN() As Boolean
        Return Console.IsInputRedirected
    End Function

    ''' <summary>
    ''' The reversible encoding of the saved password: Base64 of its UTF-8 bytes. bDecode turns an
    ''' encoded text back; a text that is not Base64 is given back as it stands.
    ''' </summary>
    Public Function Encoder(ByVal sStr As String, ByVal bDecode As Boolean) As String
        If bDecode Then
            Try
                Return Encoding.UTF8.GetString(Convert.FromBase64String(sStr))
            Catch ex As FormatException
                Return sStr
            End Try
        End If
        Return Convert.ToBase64String(Encoding.UTF8.GetBytes(sStr))
    End Function

    ''' <summary>
    ''' The src values of the img tags in an HTML text, in the order they appear.
    ''' </summary>
    Public Function ParseImages(ByVal sHTML As String) As ArrayList
        Dim aImages As New ArrayList
        For Each m As Match In Regex.Matches(sHTML, "<img\b[^>]*?\bsrc\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]+))", RegexOptions.IgnoreCase)
            aImages.Add(m.Groups(1).Value & m.Groups(2).Value & m.Groups(3).Value)
        Next
        Return aImages
    End Function

    ''' <summary>
    ''' The full path of an existing local file named by sURL (relative to sSourceDir, absolute or
    ''' a file: URL). An http or https URL is downloaded, when bAllowRemote, to a temporary file that
    ''' keeps its extension and is recorded in aTempFiles. Anything else gives Nothing.
    ''' </summary>
    Public Function GetImagePathFromURL(ByVal sURL As String, ByVal sSourceDir As String, ByVal bAllowRemote As Boolean, ByVal bDebug As Boolean, ByVal bPause As Boolean, ByVal aTempFiles As ArrayList) As String
        Try
            Dim uri As Uri = Nothing
            If Uri.TryCreate(sURL, UriKind.Absolute, uri) AndAlso (uri.Scheme = Uri.UriSchemeHttp Or uri.Scheme = Uri.UriSchemeHttps) Then
                If Not bAllowRemote Then Return Nothing
                Dim sTemp As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & Path.GetExtension(uri.AbsolutePath))
                Using client As New WebClient
                    client.DownloadFile(uri, sTemp)
                End Using
                aTempFiles.Add(sTemp)
                Return sTemp
            End If
            Dim sFile As String = If(uri IsNot Nothing AndAlso uri.IsFile, uri.LocalPath, Path.Combine(sSourceDir, sURL))
            If File.Exists(sFile) Then Return Path.GetFullPath(sFile)
        Catch ex As Exception
            If bDebug Then Console.WriteLine("Image '" & sURL & "' skipped: " & ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The lower-case hex MD5 of the UTF-8 text.
    ''' </summary>
    Public Function GenerateMD5(ByVal sStr As String) As String
        Dim sHash As New StringBuilder
        Using md5 As MD5 = MD5.Create()
            For Each b As Byte In md5.ComputeHash(Encoding.UTF8.GetBytes(sStr))
                sHash.Append(b.ToString("x2"))
            Next
        End Using
        Return sHash.ToString
    End Function

    ''' <summary>
    ''' Deletes the temporary files in aTempFiles and empties the list.
    ''' </summary>
    Public Sub CleanTempFiles(ByVal aTempFiles As ArrayList)
        For Each sFile As String In aTempFiles
            Try
                File.Delete(sFile)
            Catch ex As Exception

            End Try
        Next
        aTempFiles.Clear()
    End Sub

End Module
