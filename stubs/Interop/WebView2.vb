' Stand-in for the WebView2 browser control (Microsoft.Web.WebView2): a browser engine is not
' rebuilt. Setting Source loads that address with an HTTP GET and shows the answer as text; the
' first load raises CoreWebView2InitializationCompleted, and an answer that is a JSON object is
' raised as WebMessageReceived, as the real sign-in page posts its result from script.
Imports System.Net.Http
Imports System.Windows.Forms

Namespace Microsoft.Web.WebView2.Core

    Public Class CoreWebView2
        Public Event NewWindowRequested As EventHandler(Of CoreWebView2NewWindowRequestedEventArgs)
    End Class

    Public Class CoreWebView2InitializationCompletedEventArgs
        Inherits EventArgs
    End Class

    Public Class CoreWebView2WebMessageReceivedEventArgs
        Inherits EventArgs
        Public ReadOnly Property WebMessageAsJson As String
        Friend Sub New(ByVal json As String)
            WebMessageAsJson = json
        End Sub
    End Class

    Public Class CoreWebView2NewWindowRequestedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Uri As String
        Public Property Handled As Boolean
    End Class

    Public Class CoreWebView2CreationProperties
    End Class

End Namespace

Namespace Microsoft.Web.WebView2.WinForms

    Public Class WebView2
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly page As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill}
        Private m_source As Uri

        Public Event CoreWebView2InitializationCompleted As EventHandler(Of Core.CoreWebView2InitializationCompletedEventArgs)
        Public Event WebMessageReceived As EventHandler(Of Core.CoreWebView2WebMessageReceivedEventArgs)

        Public Sub New()
            Controls.Add(page)
        End Sub

        Public Property AllowExternalDrop As Boolean
        Public Property CreationProperties As Core.CoreWebView2CreationProperties
        Public Property DefaultBackgroundColor As Drawing.Color
        Public Property ZoomFactor As Double
        Public ReadOnly Property CoreWebView2 As Core.CoreWebView2

        Public Property Source As Uri
            Get
                Return m_source
            End Get
            Set(ByVal value As Uri)
                m_source = value
                If CoreWebView2 Is Nothing Then
                    _CoreWebView2 = New Core.CoreWebView2
                    RaiseEvent CoreWebView2InitializationCompleted(Me, New Core.CoreWebView2InitializationCompletedEventArgs)
                End If
                Dim text As String = ""
                If value.Scheme.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then
                    Try
                        Using client As New HttpClient
                            text = client.GetStringAsync(value).Result
                        End Using
                    Catch ex As Exception
                        text = "This page could not be loaded: " & If(ex.InnerException, ex).Message
                    End Try
                End If
                page.Text = text
                If text.TrimStart().StartsWith("{") AndAlso text.TrimEnd().EndsWith("}") Then
                    ' Posted as the page's script would, after this navigation has returned.
                    Dim message As New Core.CoreWebView2WebMessageReceivedEventArgs(text.Trim())
                    If IsHandleCreated Then
                        BeginInvoke(New Action(Sub() RaiseEvent WebMessageReceived(Me, message)))
                    Else
                        RaiseEvent WebMessageReceived(Me, message)
                    End If
                End If
            End Set
        End Property

        ''' <summary>There is no script engine; the script is not run.</summary>
        Public Function ExecuteScriptAsync(ByVal script As String) As Threading.Tasks.Task(Of String)
            Return Threading.Tasks.Task.FromResult("null")
        End Function

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
