''' <summary>
''' One test for each job of the program, then the rules of Get Installed Programs. All in one
''' class, so that xunit runs them one at a time.
''' </summary>
Public Class Jobs
    ''' <summary>
    ''' Each row is an Uninstall subkey name followed by value-name and value pairs. Both editor
    ''' rows share one DisplayName, nameless has none, and kb1 to kb3 carry the update prefixes that
    ''' the three boxes hide.
    ''' </summary>
    ReadOnly entries As String()() = {
        New String() {"editor", "DisplayName", "Example Editor", "DisplayVersion", "2.4", "InstallLocation", "C:\Editor", "InstallDate", "20140315"},
        New String() {"editor copy", "DisplayName", "Example Editor", "DisplayVersion", "1.0"},
        New String() {"paint", "DisplayName", "Sketch Pad"},
        New String() {"nameless", "DisplayVersion", "3.0"},
        New String() {"kb1", "DisplayName", "Security Update for Windows (KB1)"},
        New String() {"kb2", "DisplayName", "Update for Windows (KB2)"},
        New String() {"kb3", "DisplayName", "Hotfix for Windows (KB3)", "InstallDate", "2014"}}

    ''' <summary>
    ''' HKCU key whose footer and header values printing changes. The test writes it directly, so it
    ''' exists before the form reads it.
    ''' </summary>
    Const PageSetup As String = "software\microsoft\internet explorer\pagesetup"

    ''' <summary>
    ''' The two editor entries collapse to one row, and the surviving row belongs to whichever
    ''' subkey the registry enumerates first. For the first entry, InstallDate 20140315 appears as
    ''' 15/03/2014, and every missing value appears as Unknown.
    ''' </summary>
    Function Editor() As String
        Return If(FirstOf("editor", "editor copy") = "editor", "Example Editor|2.4|C:\Editor|15/03/2014", "Example Editor|1.0|Unknown|Unknown")
    End Function

    <Fact>
    Sub StartOpensTheWindow()
        ' Main blocks in its message loop, so the form can only be reached from a timer tick on
        ' that loop. Closing the form ends the loop, and Invoke then returns.
        Dim shown As Form1 = Nothing
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   shown = Application.OpenForms.OfType(Of Form1).Single()
                                   shown.Close()
                               End Sub
        timer.Start()
        GetType(Form1).GetMethod("Main").Invoke(Nothing, Nothing)
        Assert.Equal("Installed Program Finder", shown.Text)
        Assert.Equal({"Get Installed Programs", "Print List", "Save List"}, {shown.getinst.Text, shown.print.Text, shown.save.Text})
        Assert.True(shown.hotfix.Checked And shown.securityupdate.Checked And shown.updates.Checked)
        Assert.Equal(4, shown.ListView.Columns.Count)
    End Sub

    <Fact>
    Sub LoadListsOneRowPerNamedProgram()
        ' Expected result with all boxes ticked: nameless is dropped, kb1 to kb3 are hidden, and
        ' the duplicate name gives one row.
        SetEntries(entries)
        Using form = Open()
            form.getinst.PerformClick()
            Assert.Equal({Editor(), "Sketch Pad|Unknown|Unknown|Unknown"}, Rows(form))
        End Using
    End Sub

    <Fact>
    Sub LoadWithBoxesClearedAddsPatchesOfEachKindNotTicked()
        SetEntries(entries)
        SetPatches("KB10" & vbTab & "Security Update" & vbTab & "01cf532211396000",
                   "KB11" & vbTab & "Update" & vbTab & "4/12/2014",
                   "KB12" & vbTab & "Hotfix" & vbTab,
                   "KB14" & vbTab & "Hotfix",
                   "KB13" & vbTab & "Service Pack" & vbTab & "01cf6ea2ddaea000",
                   "File 1" & vbTab & "Update" & vbTab & "4/1/2014")
        ' The expected rows are in name order. Patches are named Description: HotFixID, with the
        ' description Update shown as Windows Update. The Service Pack row is named by its
        ' description alone.
        Dim all = {Editor(),
                   "Hotfix for Windows (KB3)|Unknown|Unknown|2014",
                   "Hotfix: KB12|Unknown|Unknown|Unknown",
                   "Hotfix: KB14|Unknown|Unknown|Unknown",
                   "Security Update for Windows (KB1)|Unknown|Unknown|Unknown",
                   "Security Update: KB10|Unknown|Unknown|08/04/2014",
                   "Service Pack|Unknown|Unknown|13/05/2014",
                   "Sketch Pad|Unknown|Unknown|Unknown",
                   "Update for Windows (KB2)|Unknown|Unknown|Unknown",
                   "Windows Update: KB11|Unknown|Unknown|4/12/2014"}
        Using form = Open()
            form.hotfix.Checked = False
            form.securityupdate.Checked = False
            form.updates.Checked = False
            form.getinst.PerformClick()
            Assert.Equal(all, Rows(form))

            ' Each box still hides its own kind, from the registry and from WMI.
            For Each kind In {New With {.box = form.hotfix, .hidden = {"Hotfix for", "Hotfix:"}},
                              New With {.box = form.securityupdate, .hidden = {"Security Update for", "Security Update:"}},
                              New With {.box = form.updates, .hidden = {"Update for", "Windows Update:"}}}
                kind.box.Checked = True
                form.getinst.PerformClick()
                ' StartsWith keeps Update for from matching Security Update for, so ticking
                ' updates leaves security rows in place.
                Assert.Equal(all.Where(Function(row) Not kind.hidden.Any(Function(name) row.StartsWith(name))), Rows(form))
                kind.box.Checked = False
            Next
        End Using
    End Sub

    <Fact>
    Sub LoadWithoutWmiListsTheRegistryAlone()
        SetEntries(entries)
        ' With no lines the file is never written, so ExecQuery throws. The load must still list
        ' the registry rows.
        SetPatches()
        Using form = Open()
            form.hotfix.Checked = False
            form.getinst.PerformClick()
            Assert.Equal({Editor(), "Hotfix for Windows (KB3)|Unknown|Unknown|2014", "Sketch Pad|Unknown|Unknown|Unknown"}, Rows(form))
        End Using
    End Sub

    <Fact>
    Sub SortByClickedColumnKeptOnReload()
        SetEntries({"b", "DisplayName", "Beta", "DisplayVersion", "1.0"},
                   {"a", "DisplayName", "Alpha", "DisplayVersion", "3.0"},
                   {"c", "DisplayName", "Gamma", "DisplayVersion", "2.0"})
        Using form = Open()
            form.getinst.PerformClick()
            ' The list starts in ascending order by name.
            Assert.Equal({"Alpha", "Beta", "Gamma"}, Names(form))
            ClickColumn(form, 1)
            ' Version text sorts ascending as 1.0, 2.0, 3.0, which puts Beta, Gamma, Alpha in that
            ' order.
            Assert.Equal({"Beta", "Gamma", "Alpha"}, Names(form))
            ClickColumn(form, 1)
            ' A second click on the same column reverses the order.
            Assert.Equal({"Alpha", "Gamma", "Beta"}, Names(form))
            form.getinst.PerformClick()
            ' Reloading keeps the column and direction chosen last.
            Assert.Equal({"Alpha", "Gamma", "Beta"}, Names(form))
            ' Another column sorts ascending first.
            ClickColumn(form, 0)
            Assert.Equal({"Alpha", "Beta", "Gamma"}, Names(form))
        End Using
    End Sub

    <Fact>
    Sub SaveWritesHtmlAndAsksBeforeOverwriting()
        SetEntries({"a", "DisplayName", "Alpha", "DisplayVersion", "3.0", "InstallDate", "20140315"})
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim file = Path.Combine(folder, "list.html")
        Using form = Open()
            form.getinst.PerformClick()
            ' The name is given without an extension, yet list.html is the file read, so the save
            ' appends .html.
            form.SaveFileDialog.FileName = Path.Combine(folder, "list")
            Answer(AddressOf form.save.PerformClick, True)
            Dim saved = IO.File.ReadAllText(file)
            Assert.Contains("<tr><td><b>Program</b></td><td><b>Version</b></td><td><b>Installed Location</b></td><td><b>Installed Date</b></td></tr>", saved)
            Assert.Contains("<tr><td>Alpha</td><td>3.0</td><td>Unknown</td><td>15/03/2014</td></tr>", saved)

            ' No to the overwrite question shows the dialog again, and Cancel writes nothing.
            SetEntries({"b", "DisplayName", "Beta"})
            form.getinst.PerformClick()
            ' Save is answered, then No to the overwrite question, which reopens the dialog, and
            ' that dialog is cancelled.
            Assert.Equal({"Save List", "Overwrite", "Save List"}, Answer(AddressOf form.save.PerformClick, True, False, False))
            Assert.Equal(saved, IO.File.ReadAllText(file))
            ' Here the overwrite is accepted.
            Answer(AddressOf form.save.PerformClick, True, True)
            Assert.Contains("<tr><td>Beta</td>", IO.File.ReadAllText(file))
            Assert.DoesNotContain("Alpha", IO.File.ReadAllText(file))
            ' Overwriting replaces list.html rather than adding a second file.
            Assert.Single(Directory.GetFiles(folder))
        End Using
    End Sub

    <Fact>
    Sub PrintSetsPageSetupUntilTheFormCloses()
        Dim key = Registry.CurrentUser.CreateSubKey(PageSetup)
        key.SetValue("footer", "my footer")
        key.SetValue("header", "my header")
        key.Close()
        Dim form = Open()
        form.print.PerformClick()
        form.print.PerformClick()
        key = Registry.CurrentUser.OpenSubKey(PageSetup)
        Assert.Equal({"&b&b Page &p of &P", ""}, {key.GetValue("footer"), key.GetValue("header")})
        form.Close()
        key = Registry.CurrentUser.OpenSubKey(PageSetup)
        Assert.Equal({"my footer", "my header"}, {key.GetValue("footer"), key.GetValue("header")})
    End Sub
End Class
