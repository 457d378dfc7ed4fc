Imports System.Net
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Serves the files of a dictionary on 127.0.0.1 for the tests; HEAD answers with the length only.
''' </summary>
Public Class TestServer
    Implements IDisposable
    Public ReadOnly Files As New Dictionary(Of String, Byte())
    Public ReadOnly Url As String = "http://127.0.0.1:" & FreePort() & "/"
    Private ReadOnly _Listener As New HttpListener

    Public Sub New()
        _Listener.Prefixes.Add(Url)
        _Listener.Start()
        _Listener.BeginGetContext(AddressOf Answer, Nothing)
    End Sub

    Public Sub Add(ByVal name As String, ByVal text As String)
        Files(name) = System.Text.Encoding.UTF8.GetBytes(text)
    End Sub

    ''' <summary>
    ''' A port on 127.0.0.1 where nothing answers once this returns.
    ''' </summary>
    Public Shared Function FreePort() As Integer
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    Private Sub Answer(ByVal request As IAsyncResult)
        Dim data As Byte() = Nothing
        Try
            Dim ctx As HttpListenerContext = _Listener.EndGetContext(request)
            _Listener.BeginGetContext(AddressOf Answer, Nothing)
            If Files.TryGetValue(ctx.Request.Url.AbsolutePath.TrimStart("/"c), data) Then
                ctx.Response.ContentLength64 = data.Length
                If ctx.Request.HttpMethod <> "HEAD" Then ctx.Response.OutputStream.Write(data, 0, data.Length)
            Else
                ctx.Response.StatusCode = 404
            End If
            ctx.Response.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Lets the calling thread's messages run until done gives True, at most 30 seconds.
    ''' </summary>
    Public Shared Function WaitFor(ByVal done As Func(Of Boolean)) As Boolean
        Dim limit As Date = Now.AddSeconds(30)
        While Not done() AndAlso Now < limit
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        Return done()
    End Function

    ''' <summary>
    ''' Runs action and closes each modal box that it opens.
    ''' </summary>
    Public Shared Sub CloseBoxes(ByVal action As Action)
        Using t As New Windows.Forms.Timer With {.Interval = 50}
            AddHandler t.Tick, Sub() Array.ForEach(Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToArray, Sub(f) f.Close())
            t.Start()
            action()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Listener.Close()
    End Sub
End Class
