''' <summary>
''' What each test sets up and reads back. The test command points HOME (HKCU) and
''' MONO_REGISTRY_PATH (HKLM) at new folders.
''' </summary>
Module Machine
    Const Uninstall As String = "Software\Microsoft\Windows\CurrentVersion\Uninstall"

    ''' <summary>
    ''' Replaces the Uninstall entries: each is a subkey name, then value names and values in turn.
    ''' </summary>
    Sub SetEntries(ParamArray entries As String()())
        Registry.LocalMachine.DeleteSubKeyTree(Uninstall, False)
        For Each entry In entries
            Dim key = Registry.LocalMachine.CreateSubKey(Uninstall & "\" & entry(0))
            For i = 1 To entry.Length - 1 Step 2
                key.SetValue(entry(i), entry(i + 1))
            Next
            key.Close()
        Next
    End Sub

    ''' <summary>
    ''' The entry that the registry lists first of the two.
    ''' </summary>
    Function FirstOf(a As String, b As String) As String
        Dim names = Registry.LocalMachine.OpenSubKey(Uninstall).GetSubKeyNames().ToList()
        Return If(names.IndexOf(a) < names.IndexOf(b), a, b)
    End Function

    ''' <summary>
    ''' Writes the patches that the WMI stand-in reports, one a line; no lines at all makes WMI
    ''' unreachable.
    ''' </summary>
    Sub SetPatches(ParamArray lines As String())
        Dim file = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        If lines.Length > 0 Then IO.File.WriteAllLines(file, lines)
        Environment.SetEnvironmentVariable("WMI_PATCHES", file)
    End Sub

    Function Open() As Form1
        Dim form As New Form1
        form.Show()
        Return form
    End Function

    Function Rows(form As Form1) As String()
        Return form.ListView.Items.Cast(Of ListViewItem).Select(Function(item) String.Join("|", item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(cell) cell.Text))).ToArray()
    End Function

    Function Names(form As Form1) As IEnumerable(Of String)
        Return form.ListView.Items.Cast(Of ListViewItem).Select(Function(item) item.Text)
    End Function

    Sub ClickColumn(form As Form1, column As Integer)
        GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.ListView, {New ColumnClickEventArgs(column)})
    End Sub

    ''' <summary>
    ''' Runs the action while a timer answers the dialogs that it opens, in turn: True clicks a
    ''' dialog's accept button (Save, Yes), False its cancel button (Cancel, No). Returns the
    ''' titles of the dialogs answered.
    ''' </summary>
    Function Answer(action As Action, ParamArray accept As Boolean()) As List(Of String)
        Dim titles As New List(Of String)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each dialog In Application.OpenForms.Cast(Of Form).ToArray()
                                       If TypeOf dialog Is Form1 OrElse titles.Count = accept.Length Then Continue For
                                       titles.Add(dialog.Text)
                                       CType(If(accept(titles.Count - 1), dialog.AcceptButton, dialog.CancelButton), Button).PerformClick()
                                   Next
                               End Sub
        timer.Start()
        action()
        timer.Stop()
        Return titles
    End Function
End Module
