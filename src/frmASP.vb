''' <summary>
''' Hosts a WebView2 browser that loads a list.exe page on the host typed in the URL box, adding
''' action, username and an optional database to the query, and then waits for an OAuth result. The
''' page posts a JSON message, which is deserialized into AccessTokenResponse and given the URL box
''' text as its host, and then the form closes. When the page asks for a new window, that URI opens
''' in a maximized Edge window and Timer1 starts polling top-level window captions. A caption
''' beginning "Authorize with INHALER" is split on "[]", and its fields are passed to a script
''' function in the page. Timer2, enabled on load, performs the first navigation.
''' </summary>
Friend Class frmASP
    Inherits System.Windows.Forms.Form
    Public sURL As String
    ''' <summary>
    ''' Replaced by the deserialized web message, whose host is then set from the URL box rather
    ''' than taken from the message.
    ''' </summary>
    Public Response As New AccessTokenResponse
    Public sUsername, sDatabaseId As String
    Public Class AccessTokenResponse
        Public login, SessionId, WebToken, ControlsVersion, CssVersion, Host, UID As String
    End Class

    Private Sub cmdGO_Click(sender As Object, e As EventArgs) Handles cmdGO.Click
        sURL = txtURL.Text
        OpenURL()
    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        OpenURL()
    End Sub


    Sub OpenURL() 'Load web with URL
        ' Stopping the timer here makes the load-time navigation happen once; later navigations
        ' come from GO or the Enter key.
        Timer2.Enabled = False
        Try
            Web1.Source = SplitPCRurl()
        Catch
            MsgBox("Could not open " & txtURL.Text)
        End Try
    End Sub

    Function SplitPCRurl() As Uri
        Dim sTmp As String = ""
        Try
            ' An empty URL or about:blank loads about:blank with no query added.
            If Len(sURL) = 0 Or LCase(sURL) = "about:blank" Then
                sTmp = "about:blank"
            Else
                sURL = TrimWhitespace(sURL)
                If Strings.Left(LCase(sURL), 4) <> "http" Then txtURL.Text = "https://" & sURL : sURL = "https://" & sURL
                Dim sDbTmp As String = ""
                If Len(sDatabaseId) > 0 Then sDbTmp = "&database=" & URLEncode(LCase(sDatabaseId))
                Dim url As New Uri(sURL)
                ' Only the host survives; the path is replaced by /pcrbin/list.exe. A URL already
                ' containing uid= keeps its whole query, and otherwise uid defaults to odbc.txt.
                If InStr(1, sURL, "uid=") > 0 Then
                    sTmp = "https://" & url.Host & "/pcrbin/list.exe" & url.Query & "&action=inhaler" & "&username=" & URLEncode(sUsername) & sDbTmp
                Else
                    sTmp = "https://" & url.Host & "/pcrbin/list.exe?uid=odbc.txt&action=inhaler" & "&username=" & URLEncode(sUsername) & sDbTmp
                End If
            End If
        Catch
        End Try
        ' If an exception left sTmp empty, building the Uri throws, and OpenURL catches that and
        ' shows its message.
        Return New Uri(sTmp)
    End Function

    Private Sub txtURL_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtURL.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter acts like the GO button; a key code of 0 is swallowed below.
        If KeyAscii = 13 Then 'RETURN pressed
            cmdGO_Click(cmdGO, New System.EventArgs())
        End If

        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub frmASP_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A blank URL shows the about:blank placeholder that the click and keydown handlers clear.
        If sURL = "" Then sURL = "about:blank"
        txtURL.Text = sURL
        Timer2.Enabled = True
    End Sub

    '---------------------- Oauth ------------------------

    Private Sub Web1_WebMessageReceived(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2WebMessageReceivedEventArgs) Handles Web1.WebMessageReceived
        '        e.WebMessageAsJson contains all the Oauth variables in a JSON
        Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer()
        Dim reply = jss.Deserialize(e.WebMessageAsJson, Response.GetType)
        reply.host = txtURL.Text
        Response = reply
        ' Close, not Hide: under Mono a hidden modal window leaves its owner disabled.
        Me.Close()
    End Sub

    '-------------------  opens A NEW EDGE WINDOW FOR SSO WINDOWS CROSS DOMAIN PAGES AND WITH WEBVIEW2 CANNOT USE ALERT() TO MOVE OAUTH HANDSHAKE
    Private Sub CoreWebView2_NewWindowRequested(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2NewWindowRequestedEventArgs)
        Try
            Dim oStart As New ProcessStartInfo
            oStart.WindowStyle = ProcessWindowStyle.Maximized
            oStart.FileName = "msedge"
            oStart.Arguments = "--new-window " & e.Uri
            Process.Start(oStart)

            ' Handled stops WebView2 from opening its own window; Timer1 then looks for the
            ' caption the Edge page sets.
            Timer1.Enabled = True
            e.Handled = True

        Catch
        End Try
    End Sub
    Private Sub Web1_CoreWebView2InitializationCompleted(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2InitializationCompletedEventArgs) Handles Web1.CoreWebView2InitializationCompleted
        AddHandler Web1.CoreWebView2.NewWindowRequested, AddressOf CoreWebView2_NewWindowRequested
    End Sub

    '-------------------  FIND EDGE WINDOW FOR SSO WINDOWS CROSS DOMAIN PAGES AND WITH WEBVIEW2 CANNOT USE ALERT() TO MOVE OAUTH HANDSHAKE
    Const GW_HWNDNEXT = 2


    Public Sub FindWindowByPartialCaption(ByVal PartialCaption As String)
        ' Starts at the first top-level window and walks its siblings until the handle is zero.
        Dim hWnd As Integer = FindWindow(Nothing, Nothing)
        Dim txt As String, pid As Integer
        Do While hWnd
            txt = GetText(hWnd)
            If LCase(txt).StartsWith(LCase(PartialCaption)) Then
                GetWindowThreadProcessId(hWnd, pid)
                ' The matching window's process is asked to close its main window.
                System.Diagnostics.Process.GetProcessById(pid).CloseMainWindow()
                Dim arr() As String = {"[]"}
                ' For example, "Authorize with INHALER[]a[]{"k":1}[]b[]LINK" gives words 1 to 4 as
                ' a, {"k":1}, b and LINK.
                Dim words As String() = txt.Split(arr, StringSplitOptions.None)
                ' Fields the caption leaves out are read as empty.
                If UBound(words) < 4 Then ReDim Preserve words(4)
                ' Polling stops at the first match, but the loop still checks the remaining
                ' windows.
                Timer1.Enabled = False
                If words(4) = "LINK" Then
                    ' Words 1 and 3 go in as single-quoted string literals, and word 2 goes in as
                    ' raw JSON.
                    Web1.ExecuteScriptAsync("linkOauthAccount('" & EscQuotes(words(1)) & "'," & JsonValue(words(2)) & ",'" & EscQuotes(words(3)) & "');")
                Else
                    Web1.ExecuteScriptAsync("authenticateWithOauth('" & EscQuotes(words(1)) & "'," & JsonValue(words(2)) & ",'" & EscQuotes(words(3)) & "');")
                End If
            End If
            hWnd = GetWindow(hWnd, GW_HWNDNEXT)
        Loop
    End Sub

    Public Function GetText(ByVal WindowHandle As IntPtr) As String
        Dim TextLength As Integer = GetWindowTextLength(WindowHandle)
        ' Captions shorter than five characters are treated as empty and never match.
        If TextLength < 5 Then Return ""
        ' One extra slot of capacity is left for the terminator that GetWindowText writes.
        Dim sb As New System.Text.StringBuilder(TextLength + 1)
        TextLength = GetWindowText(WindowHandle, sb, sb.Capacity)
        If TextLength > 0 Then
            Return Strings.Left(sb.ToString(), TextLength)
        Else
            Return ""
        End If
    End Function
    Function EscQuotes(txt As String) As String
        If txt Is Nothing Then Return ""
        Dim s As String = New System.Web.Script.Serialization.JavaScriptSerializer().Serialize(txt)
        ' Serializing wraps the text in double quotes and escapes it, and removing the outer
        ' quotes leaves a body that can be embedded in a script string.
        Return s.Substring(1, s.Length - 2)
    End Function

    Private Function JsonValue(txt As String) As String
        Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer()
        Try
            ' A round trip through the parser re-serializes valid JSON, and any text that fails to
            ' parse becomes the literal null.
            Return jss.Serialize(jss.DeserializeObject(txt))
        Catch
            Return "null"
        End Try
    End Function

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        FindWindowByPartialCaption("Authorize with INHALER")
    End Sub

    Private Sub txtURL_Click(sender As Object, e As EventArgs) Handles txtURL.Click
        ' Clears the placeholder so the user types into an empty box.
        If LCase(txtURL.Text) = "about:blank" Then
            txtURL.Text = ""
        End If
    End Sub

    Private Sub txtURL_KeyDown(sender As Object, e As KeyEventArgs) Handles txtURL.KeyDown
        If LCase(txtURL.Text) = "about:blank" Then
            txtURL.Text = ""
        End If
    End Sub

    Private Sub frmASP_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            ' Fixed offsets keep the browser, button and box sized to the form width.
            Web1.Width = Me.Width - 50
            cmdGO.Left = Me.Width - 60
            txtURL.Width = Me.Width - 160
        Catch
        End Try

    End Sub
End Class
