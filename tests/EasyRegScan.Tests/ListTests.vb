''' <summary>The list jobs: start, create list, reload, browse, add and remove computers.</summary>
Public Class ListTests

    ''' <summary>
    ''' Deleting the list here means each test begins with no pclist.txt. A test that needs one
    ''' writes it before New Program, because the main form loads the list while it starts.
    ''' </summary>
    Public Sub New()
        File.Delete(Path.Combine(Program.Folder, "pclist.txt"))
    End Sub

    <Fact>
    Public Sub StartSetsPathsBesideTheProgramAndLoadsTheList()
        Program.WriteFile("pclist.txt", "\\PC1", "\\PC2")
        Using app As New Program()
            ' Both paths are built from the program's folder, not from the current directory, and
            ' they are joined with a backslash.
            Assert.Equal(Program.Folder & "\regscan.log", app.Ui.Text("txtLog"))
            Assert.Equal(Program.Folder & "\pclist.txt", app.Ui.Text("txtPCList"))
            Assert.Equal({"\\PC1", "\\PC2"}, app.Ui.Items())
            Assert.True(app.Ui.Enabled("btnStart"))
        End Using
    End Sub

    <Fact>
    Public Sub ReloadReadsNetViewFormat()
        Using app As New Program()
            ' The file is written after the program has started, so only Reload reads it. Only the
            ' lines that start with \\ become items. Each is cut at the first space and
            ' upper-cased, so "\\pc1", then spaces, then "Office printer" gives \\PC1, and \\Pc2
            ' gives \\PC2.
            Program.WriteFile("pclist.txt", "Server Name            Remark", "-------------------------------", "\\pc1                  Office printer", "\\Pc2", "The command completed successfully.")
            ' The list is read while another program lets it be read only.
            Using reader As New FileStream(Path.Combine(Program.Folder, "pclist.txt"), FileMode.Open, FileAccess.Read, FileShare.Read)
                ' Click only queues the handler. Items goes through Invoke on the same form
                ' thread, so it is answered after that queued click.
                app.Ui.Click("btnReload")
                Assert.Equal({"\\PC1", "\\PC2"}, app.Ui.Items())
            End Using
            Assert.True(app.Ui.Enabled("btnStart"))

            ' A file with no \\ lines gives one placeholder item. Start is disabled because there
            ' is nothing to scan.
            Program.WriteFile("pclist.txt", "There are no entries in the list.")
            app.Ui.Click("btnReload")
            Assert.Equal({"No computers found in list"}, app.Ui.Items())
            Assert.False(app.Ui.Enabled("btnStart"))

            File.Delete(Path.Combine(Program.Folder, "pclist.txt"))
            ' With no file at all, Reload shows a message box, and WaitForDialog returns its
            ' caption and text joined by a colon.
            app.Ui.Click("btnReload")
            Assert.Equal("EasyRegScan: File was not found. Please click Create list before asking to reload.", app.Ui.WaitForDialog())
            app.Ui.Answer("OK")
        End Using
    End Sub

    <Fact>
    Public Sub AddNormalisesTheNameAndRefusesDuplicates()
        Program.WriteFile("pclist.txt", "\\PC1")
        Using app As New Program()
            app.Ui.Click("tsmiAdd")
            Assert.Equal("Add CPU: Enter CPU name to add :", app.Ui.WaitForDialog())
            ' The typed name is upper-cased and given a leading \\ when it has none, so pc7
            ' becomes \\PC7 and is added at the end.
            app.Ui.Answer("OK", "pc7")
            Assert.Equal({"\\PC1", "\\PC7"}, app.Ui.Items())

            app.Ui.Click("tsmiAdd")
            ' \\pc1 is normalised to \\PC1 before the duplicate check. It therefore matches the
            ' existing item, the list stays as it was, and the message quotes the normalised name.
            app.Ui.Answer("OK", "\\pc1")
            Assert.Equal("Duplicate found: This computer is already in the list. (\\PC1)", app.Ui.WaitForDialog())
            app.Ui.Answer("OK")
            Assert.Equal({"\\PC1", "\\PC7"}, app.Ui.Items())
        End Using
    End Sub

    <Fact>
    Public Sub RemoveTakesTheSelectedComputersAfterYes()
        Program.WriteFile("pclist.txt", "\\PC1", "\\PC2", "\\PC3")
        Using app As New Program()
            ' Indices 0 and 2 select \\PC1 and \\PC3. With more than one computer selected the
            ' question gives the count; with one selected it names the computer.
            app.Ui.SelectItems(0, 2)
            app.Ui.Click("tsmiRemove")
            Assert.Equal("Remove ?: Remove selected CPU's (2) ?", app.Ui.WaitForDialog())
            app.Ui.Answer("Yes")
            Assert.Equal({"\\PC2"}, app.Ui.Items())
            Assert.True(app.Ui.Enabled("btnStart"))

            app.Ui.SelectItems(0)
            app.Ui.Click("tsmiRemove")
            Assert.Equal("Remove ?: Remove this CPU : \\PC2", app.Ui.WaitForDialog())
            app.Ui.Answer("Yes")
            ' Removing the last computer leaves an empty list rather than the placeholder, and
            ' Start is disabled.
            Assert.Empty(app.Ui.Items())
            Assert.False(app.Ui.Enabled("btnStart"))
        End Using
    End Sub

    <Fact>
    Public Sub BrowseSetsTheListAndReportFiles()
        Dim other As String = Path.Combine(Program.Folder, "other.txt")
        Program.WriteFile("other.txt", "\\PC9")
        Using app As New Program()
            app.Ui.Click("btnBrowsePCList")
            ' Answer types the path into the file dialog's name box and presses Open. Choosing a
            ' list also loads its computers, while choosing the report only sets its path.
            app.Ui.Answer("Open", other)
            Assert.Equal(other, app.Ui.Text("txtPCList"))
            Assert.Equal({"\\PC9"}, app.Ui.Items())

            app.Ui.Click("btnBrowseLogFile")
            app.Ui.Answer("Open", other)
            Assert.Equal(other, app.Ui.Text("txtLog"))
        End Using
    End Sub

    <Fact>
    Public Sub CreateListAsksBeforeOverwritingAndListsThisMachinesComputers()
        Dim list As String = Path.Combine(Program.Folder, "pclist.txt")
        Program.WriteFile("pclist.txt", "\\PC1")
        Program.WriteFile("other.txt", "\\PC9")
        Using app As New Program()
            ' Create list writes pclist.txt beside the program, whichever list is shown.
            app.Ui.Type("txtPCList", Path.Combine(Program.Folder, "other.txt"))
            ' The warning names the pclist.txt beside the program, not the list that is shown.
            ' Cancel leaves that file as written, and the shown list from other.txt stays loaded.
            app.Ui.Click("btnCreatePcList")
            Assert.Equal("Warning!: " & Program.Folder & "\pclist.txt already exist. Are you sure you want to overwrite it?", app.Ui.WaitForDialog())
            app.Ui.Answer("Cancel")
            ' WriteAllLines ends every line with a newline, so the untouched file is \\PC1
            ' followed by NewLine.
            Assert.Equal("\\PC1" & Environment.NewLine, File.ReadAllText(list))
            Assert.Equal({"\\PC9"}, app.Ui.Items())

            File.Delete(list)
            ' The working directory is moved away from the program's folder, so the list must
            ' still be created without relying on it.
            Environment.CurrentDirectory = Path.GetTempPath()
            app.Ui.Click("btnCreatePcList")
            Assert.Equal("File Loaded: The file was created and loaded succesfully.", app.Ui.WaitForDialog())
            ' Only \\LOCALHOST is checked, with Contains, because any other computers depend on
            ' the network.
            Assert.Contains("\\LOCALHOST", app.Ui.Items())
            app.Ui.Answer("OK")
            Assert.True(app.Ui.Enabled("btnStart"))
        End Using
    End Sub
End Class
