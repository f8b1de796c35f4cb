Imports System.Net

''' <summary>
''' Check for Updates, against a server of the test's own at www.toolvendor.example (127.0.0.1 in
''' /etc/hosts) that serves the version text the test sets.
''' </summary>
Public Class UpdateTests
    Implements IDisposable

    ''' <summary>
    ''' The server answers the program's update request on this machine, and latest is the text it
    ''' returns. The test changes latest between clicks.
    ''' </summary>
    Private ReadOnly server As New HttpListener
    Private latest As String = "1.1"

    Public Sub New()
        server.Prefixes.Add("http://www.toolvendor.example/latestversion/")
        server.Start()
        ' The loop runs until Close makes GetContext throw, which the empty Catch absorbs. As a
        ' background thread, it cannot keep the test process alive.
        Dim serving As New Threading.Thread(Sub()
                                                 Try
                                                     Do
                                                         Dim context As HttpListenerContext = server.GetContext()
                                                         ' Only the easyregscan.txt path gets the version
                                                         ' text; any other path under the prefix gets an
                                                         ' empty body.
                                                         Dim body As Byte() = Text.Encoding.ASCII.GetBytes(If(context.Request.Url.AbsolutePath = "/latestversion/easyregscan.txt", latest, ""))
                                                         context.Response.OutputStream.Write(body, 0, body.Length)
                                                         ' Closing the response completes each request before
                                                         ' the next GetContext.
                                                         context.Response.Close()
                                                     Loop
                                                 Catch ex As Exception
                                                 End Try
                                             End Sub)
        serving.IsBackground = True
        serving.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Close()
    End Sub

    <Fact>
    Public Sub OffersOnlyANewerVersion()
        Using app As New Program()
            ' No dialog appears within two seconds of start.
            Assert.Equal("", app.Ui.WaitForDialog(2))
            ' 1.10 is offered as newer, so versions are compared part by part as numbers, not as
            ' text: 10 is greater than 1.
            For Each version As String In {"1.2", "2.0", "1.10"}
                latest = version
                app.Ui.Click("btnUpdates")
                Assert.Equal("New version available: A new version of EasyRegScan is available (" & version & "). Do you want to go to the download page ?", app.Ui.WaitForDialog())
                app.Ui.Answer("No")
            Next
            For Each version As String In {"1.1", "0.9"}
                latest = version
                app.Ui.Click("btnUpdates")
                ' Equal and older versions give the latest-version message, which quotes the
                ' server's version. StartsWith is used because more text follows.
                Assert.StartsWith("EasyRegScan: You are currently running the latest version of EasyRegScan (" & version & ").", app.Ui.WaitForDialog())
                app.Ui.Answer("No")
            Next
        End Using
    End Sub
End Class
