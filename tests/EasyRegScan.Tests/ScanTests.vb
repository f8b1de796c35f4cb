Imports System.Xml.Linq

''' <summary>
''' The scan jobs, through Start and the report, each on Uninstall entries of its own in a Mono
''' registry store of its own.
''' </summary>
Public Class ScanTests
    ''' <summary>
    ''' A random folder under the temp path gives each test instance a registry store that no other
    ''' test has written to.
    ''' </summary>
    Private ReadOnly store As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        ' Mono's registry is pointed at that store before New Program. The program's domain, which
        ' reads the registry through Microsoft.Win32, then sees only the entries this test adds.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", store)
        ' LOCALHOST is served from the store. NOSUCHPC is expected not to answer, so every report
        ' carries an Unable to scan line for it.
        Program.WriteFile("pclist.txt", "\\LOCALHOST", "\\NOSUCHPC")
    End Sub

    Private Sub AddEntry(key As String, ParamArray values As String())
        ' Each key is a folder under LocalMachine, and its values are kept in values.xml inside
        ' that folder.
        Dim folder As String = Path.Combine(store, "LocalMachine", "software", "microsoft", "windows", "currentversion", "uninstall", key)
        Directory.CreateDirectory(folder)
        Dim xml As New XElement("values")
        ' The values come as name, value pairs. For example, "DisplayName", "x" becomes one string
        ' value named DisplayName; an odd count leaves the last name with no value(i + 1).
        For i As Integer = 0 To values.Length - 1 Step 2
            xml.Add(New XElement("value", New XAttribute("name", values(i)), New XAttribute("type", "string"), values(i + 1)))
        Next
        xml.Save(Path.Combine(folder, "values.xml"))
    End Sub

    ''' <summary>Starts the scan, answers No to viewing the result and gives the report.</summary>
    Private Function Scan(app As Program) As String
        app.Ui.Click("btnStart")
        ' Up to 60 seconds are allowed because every computer is pinged first. Answering No skips
        ' viewing, and the report is read from the path shown in txtLog.
        Assert.Equal("EasyRegScan: Output complete, do you want to view the result ?", app.Ui.WaitForDialog(60))
        app.Ui.Answer("No")
        Assert.Equal("Finished", app.Ui.Text("Label4"))
        Return File.ReadAllText(app.Ui.Text("txtLog"))
    End Function

    <Fact>
    Public Sub OneApplicationIsFoundOnEachComputerThatAnswers()
        AddEntry("acrobat", "DisplayName", "Adobe Acrobat 9.0.0 Professional")
        AddEntry("other", "DisplayName", "Adobe Reader")
        Using app As New Program()
            Dim report As String = Scan(app)
            ' Only the first name matches the default search in txtName. Once a computer has it,
            ' the report carries no not found line.
            Assert.Contains("Found on LOCALHOST : Adobe Acrobat 9.0.0 Professional", report)
            Assert.Contains("Unable to scan NOSUCHPC :: ", report)
            Assert.DoesNotContain("Adobe Reader", report)
            Assert.DoesNotContain("not found", report)
        End Using
    End Sub

    <Fact>
    Public Sub ANameThatIsNoMatchingPatternIsFoundExactlyOrNotAtAll()
        AddEntry("7-zip", "DisplayName", "7-Zip 23.01 (x64)")
        Using app As New Program()
            ' Read as a pattern, this name would not match its own text, since the parentheses
            ' group "x64" rather than match the brackets. It is still found, so an exact
            ' comparison also counts.
            app.Ui.Type("txtName", "7-Zip 23.01 (x64)")
            Assert.Contains("Found on LOCALHOST : 7-Zip 23.01 (x64)", Scan(app))

            ' This name matches no entry either way, so the report says the application was found
            ' on no computer.
            app.Ui.Type("txtName", "^Nothing installed$")
            Assert.Contains("The application was not found on any computer.", Scan(app))
        End Using
    End Sub

    <Fact>
    Public Sub AllApplicationsInHtmlWithTheirVersions()
        AddEntry("acrobat", "DisplayName", "Adobe Acrobat 9.0.0 Professional", "DisplayVersion", "9.0.0")
        AddEntry("notepad", "DisplayName", "Notepad <plus>")
        ' This entry has a DisplayVersion but no DisplayName, and it is left out of the list of
        ' all applications.
        AddEntry("{5fce6d76}", "DisplayVersion", "9.0.30729")
        Using app As New Program()
            app.Ui.Check("cbAll")
            app.Ui.Check("cbHTML")
            ' Checking cbHTML switches the report path to regscan.htm.
            Assert.Equal(Program.Folder & "\regscan.htm", app.Ui.Text("txtLog"))
            Dim report As String = Scan(app)
            Assert.Contains("<tr><td>Adobe Acrobat 9.0.0 Professional</td><td>9.0.0</td></tr>", report)
            ' Names are HTML-escaped, and a missing version is shown as N/A.
            Assert.Contains("<tr><td>Notepad &lt;plus&gt;</td><td>N/A</td></tr>", report)
            Assert.DoesNotContain("9.0.30729", report)
            Assert.Contains("Unable to scan NOSUCHPC :: ", report)
        End Using
    End Sub

    <Fact>
    Public Sub AbortStopsTheScanAndRestoresTheControls()
        AddEntry("acrobat", "DisplayName", "Adobe Acrobat 9.0.0 Professional")
        ' An address kept for documentation, which no host answers.
        Program.WriteFile("pclist.txt", Enumerable.Repeat("\\198.51.100.1", 30).ToArray())
        Using app As New Program()
            ' Abort is clicked straight after Start, while the first of the thirty unanswered
            ' pings is still pending, so the cancel message must come within ten seconds.
            app.Ui.Click("btnStart")
            app.Ui.Click("btnAbort")
            Assert.Equal("EasyRegScan: Operation was canceled.", app.Ui.WaitForDialog(10))
            app.Ui.Answer("OK")

            ' Fifty LOCALHOST entries with cbAll make the scan long enough for Abort to land
            ' during it. Reload is needed because the file changed after start.
            Program.WriteFile("pclist.txt", Enumerable.Repeat("\\LOCALHOST", 50).ToArray())
            app.Ui.Click("btnReload")
            app.Ui.Check("cbAll")
            app.Ui.Click("btnStart")
            app.Ui.Click("btnAbort")
            Assert.Equal("EasyRegScan: Operation was canceled.", app.Ui.WaitForDialog(60))
            app.Ui.Answer("OK")
            ' The canceled scan still writes its report, and the controls return to their idle
            ' state.
            Assert.Contains("Canceled by user. - ", File.ReadAllText(app.Ui.Text("txtLog")))
            Assert.Equal("Canceled", app.Ui.Text("Label4"))
            Assert.True(app.Ui.Enabled("btnStart") AndAlso app.Ui.Enabled("cbAll") AndAlso app.Ui.Enabled("btnQuit"))
            Assert.False(app.Ui.Enabled("btnAbort"))
        End Using
    End Sub
End Class
