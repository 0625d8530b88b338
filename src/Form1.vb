' Lists installed software in a ListView by reading each subkey of the machine-wide Uninstall
' registry key, then adding Windows patches from the WMI Win32_QuickFixEngineering query, with
' three checkboxes hiding security updates, updates and hotfixes. Rows are deduplicated by their
' first-column text, and the list is re-sorted with the column and direction last chosen in the
' column-click handler, which is kept in m_SortingColumn and csortorder. Print and save both build
' the same HTML table from the current rows. Print loads the table into the wb browser, whose
' load-complete event opens the print preview, and swaps the Internet Explorer page-setup header
' and footer for its own. The original header and footer are kept in curHeader and curFooter, and
' closing the form writes them back.
Imports Microsoft.Win32
Imports System.IO


Public Class Form1
    ''' <summary>
    ''' Header of the column the user last sorted by. It stays Nothing until the first column click,
    ''' and each refresh reuses it to sort again.
    ''' </summary>
    Dim m_SortingColumn As ColumnHeader
    ''' <summary>
    ''' Sort direction code shared by the column-click handler and the refresh: "&gt;" means
    ''' ascending and "&lt;" means descending. Before any column click it holds no value, and the
    ''' refresh then sorts ascending.
    ''' </summary>
    Dim csortorder As String

    ''' <summary>
    ''' Page-setup footer and header read from the registry before print_Click overwrites them.
    ''' curFooter stays Nothing until then, which is also the sign that FormClosing has nothing to
    ''' restore.
    ''' </summary>
    Dim curFooter
    Dim curHeader
    ''' <summary>
    ''' Set for the length of a refresh so that a click arriving while the flag is set is ignored.
    ''' </summary>
    Dim running As Boolean = False


    Private Sub getinst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles getinst.Click
        If running = False Then
            running = True
            ListView.Items.Clear()


            Dim i As Integer

            Dim rk As RegistryKey = Registry.LocalMachine

            ' Opened read-only. Only the subkey names and their count are needed here, and each
            ' subkey is reopened one at a time in the loop below.
            Dim sk1 As RegistryKey = rk.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall", False)

            Dim subKeyNames As String() = sk1.GetSubKeyNames()


            Dim subKeyCount As Integer
            Dim subKeyName As String


            ' The count is taken before the key is closed. It becomes the progress bar's
            ' denominator, and patches are added to it later.
            subKeyCount = sk1.SubKeyCount
            sk1.Close()

            Dim patches
            ' The WMI query runs only when at least one of the three filter boxes is unchecked.
            ' When all three are checked, no patch could be shown, so the query is skipped and the
            ' total stays at the registry count.
            If hotfix.Checked = False Or securityupdate.Checked = False Or updates.Checked = False Then
                Try

                    Dim objFSO = CreateObject("Scripting.FileSystemObject")
                    Dim objWMIService = GetObject("winmgmts:{impersonationLevel=impersonate}!\\.\root\cimv2")

                    ' Late-bound query through the winmgmts moniker. Its count is added to the
                    ' total so the bar spans both passes. Any failure leaves patches as Nothing,
                    ' and the second pass is then skipped.
                    patches = objWMIService.ExecQuery("Select * from win32_QuickFixEngineering")
                    subKeyCount = subKeyCount + patches.count

                Catch ex As Exception
                    patches = Nothing
                End Try
            End If

            i = 0

            For Each subKeyName In subKeyNames

                Dim sk2 As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall\" & subKeyName, False)


                Dim pDisName As String
                Dim pDisVersion As String

                Dim InstallLocation As String
                Dim installdate As String
                ' The default here is the Boolean False, so a subkey with no DisplayName value
                ' yields the text "False". The filter below drops that text, so entries without a
                ' display name are never listed.
                pDisName = sk2.GetValue("DisplayName", False)
                pDisVersion = sk2.GetValue("DisplayVersion", "Unknown")
                InstallLocation = sk2.GetValue("InstallLocation", "Unknown")
                installdate = sk2.GetValue("InstallDate", "Unknown")
                sk2.Close()

                ' An empty value becomes "Unknown", so a DisplayName that exists but is blank
                ' still gives a row, named "Unknown".
                If pDisName = "" Then pDisName = "Unknown"
                If pDisVersion = "" Then pDisVersion = "Unknown"
                If InstallLocation = "" Then InstallLocation = "Unknown"
                If installdate = "" Then installdate = "Unknown"

                Dim lvItem As New ListViewItem(pDisName)
                lvItem.SubItems.Add(pDisVersion)
                lvItem.SubItems.Add(InstallLocation)
                ' An eight-character InstallDate is treated as yyyymmdd and reordered to
                ' dd/mm/yyyy. Tracing "12345678" gives "78/56/1234". Any other length is shown
                ' unchanged.
                If installdate.Length = 8 Then
                    Dim newdate = Mid(installdate, 7, 2) & "/" & Mid(installdate, 5, 2) & "/" & Mid(installdate, 1, 4)
                    lvItem.SubItems.Add(newdate)
                Else
                    lvItem.SubItems.Add(installdate)
                End If

                Dim duplicate As Boolean = False
                ' Linear search over the rows already in the list, matched on the name column. The
                ' first entry with a given name wins, and entries dropped by a filter do not block
                ' later ones because they never reach the list.
                For j = 0 To ListView.Items.Count - 1
                    If pDisName = ListView.Items(j).SubItems(0).Text Then
                        duplicate = True
                        Exit For
                    End If
                Next
                If duplicate = False Then
                    ' Names are checked in order, and the first match decides. A name containing
                    ' both "Security Update" and "Hotfix" is governed only by the security update
                    ' box. An empty branch means the row is dropped.
                    If pDisName = "False" Then
                    ElseIf pDisName = " " Then
                    ElseIf pDisName.Contains("Security Update") Then
                        If securityupdate.Checked Then
                        Else
                            ListView.Items.Add(lvItem)
                        End If

                    ElseIf pDisName.Contains("Update for Windows") Then
                        If updates.Checked Then
                        Else
                            ListView.Items.Add(lvItem)
                        End If

                    ElseIf pDisName.Contains("Hotfix") Then
                        If hotfix.Checked Then
                        Else
                            ListView.Items.Add(lvItem)
                        End If

                    Else
                        ListView.Items.Add(lvItem)
                    End If

                End If
                i = i + 1
                ' VB "/" divides as floating point, and assigning to Integer rounds. For example,
                ' 3 of 8 gives 37.5, stored as 38. The count never passes subKeyCount, so the
                ' value stays within the bar's Maximum.
                ProgressBar.Value = (i / subKeyCount) * ProgressBar.Maximum

            Next subKeyName


            If hotfix.Checked = False Or securityupdate.Checked = False Or updates.Checked = False Then

                If patches Is Nothing Then
                Else
                    If Not patches Is Nothing Then
                        For Each objItem In patches

                            ' Items whose HotFixID is "File 1" are left out altogether, and they
                            ' do not advance the progress count either.
                            If Not objItem.HotFixID = "File 1" Then
                                Dim pDisName As String
                                Dim pDisVersion As String
                                Dim InstallLocation As String
                                Dim installdate As String
                                Dim InstalledOn As String
                                Dim desc As String
                                Dim hotfixID As String
                                Dim rawDate As String


                                ' The row name is built from the patch's Description, with the
                                ' HotFixID appended in the step below.
                                pDisName = objItem.Description
                                hotfixID = objItem.HotFixID
                                ' Concatenating "" turns a null InstalledOn into an empty string,
                                ' so the checks below can work on text.
                                rawDate = objItem.InstalledOn & ""

                                ' InstalledOn is null, empty, a slash date kept as it is, or a
                                ' hexadecimal FILETIME (100-ns ticks since 1601). FromFileTime
                                ' gives local time. Text that is not hex throws, and the date
                                ' becomes "Unknown".
                                If rawDate.Contains("/") Or rawDate = "" Then
                                    InstalledOn = rawDate
                                Else
                                    Try
                                        InstalledOn = DateTime.FromFileTime(Convert.ToInt64(rawDate, 16)).ToString("dd/MM/yyyy")
                                    Catch ex As Exception
                                        InstalledOn = "Unknown"
                                    End Try
                                End If

                                ' Generic descriptions get the patch ID appended, so distinct
                                ' patches do not collapse into one row in the duplicate check. For
                                ' example, Description "Update" with HotFixID "KB123" becomes
                                ' "Windows Update: KB123".
                                If pDisName = "Update" Then pDisName = "Windows Update"
                                If pDisName = "Hotfix" Or pDisName = "Windows Update" Or pDisName = "Security Update" Then
                                    desc = pDisName + ": " + hotfixID
                                Else
                                    desc = pDisName
                                End If

                                pDisVersion = "Unknown"
                                InstallLocation = "Unknown"
                                installdate = InstalledOn


                                If desc = "" Then desc = "Unknown"
                                If installdate = "" Then installdate = "Unknown"

                                Dim lvItem As New ListViewItem(desc)
                                lvItem.SubItems.Add(pDisVersion)
                                lvItem.SubItems.Add(InstallLocation)
                                lvItem.SubItems.Add(installdate)

                                Dim duplicate As Boolean = False

                                For j = 0 To ListView.Items.Count - 1
                                    If desc = ListView.Items(j).SubItems(0).Text Then
                                        duplicate = True
                                        Exit For
                                    End If
                                Next
                                If duplicate = False Then

                                    ' This chain mirrors the registry pass, but "Windows Update"
                                    ' is also matched here so that renamed "Update" entries follow
                                    ' the updates checkbox.
                                    If desc = "False" Then
                                    ElseIf desc = " " Then
                                    ElseIf desc.Contains("Security Update") Then
                                        If securityupdate.Checked Then
                                        Else
                                            ListView.Items.Add(lvItem)
                                        End If

                                    ElseIf desc.Contains("Windows Update") Or desc.Contains("Update for Windows") Then
                                        If updates.Checked Then
                                        Else
                                            ListView.Items.Add(lvItem)
                                        End If

                                    ElseIf desc.Contains("Hotfix") Then
                                        If hotfix.Checked Then
                                        Else
                                            ListView.Items.Add(lvItem)
                                        End If

                                    Else
                                        ListView.Items.Add(lvItem)
                                    End If

                                End If
                                ' The counter continues from the registry pass, so the bar keeps
                                ' rising against the combined total.
                                i = i + 1
                                ProgressBar.Value = (i / subKeyCount) * ProgressBar.Maximum
                            End If
                        Next
                    End If
                End If



            End If

            Dim order As SortOrder

            ' Repeats the user's last sort on the freshly filled list. Only "<" selects
            ' descending, so when no column has been clicked yet the list sorts ascending.
            If csortorder = "<" Then
                order = SortOrder.Descending
            Else
                order = SortOrder.Ascending
            End If

            Dim sortColumn As Integer

            Try
                ' The header is matched by object identity against the four designer columns, and
                ' anything else, including Nothing, falls back to the first column.
                If m_SortingColumn Is prodname Then
                    sortColumn = 0
                ElseIf m_SortingColumn Is version Then
                    sortColumn = 1
                ElseIf m_SortingColumn Is location Then
                    sortColumn = 2
                ElseIf m_SortingColumn Is instdate Then
                    sortColumn = 3
                Else : sortColumn = 0


                End If
            Catch ex As Exception
                sortColumn = 0

            End Try
                ' Setting ListViewItemSorter and then calling Sort applies the order the comparer
                ' gives for this column and direction.
                ListView.ListViewItemSorter = New ListViewComparer(sortColumn, order)
                ListView.Sort()

            ' Resetting the bar and clearing the flag here lets the next click start a new scan.
            ProgressBar.Value = 0
            running = False
        End If
    End Sub

    ''' <summary>
    ''' Builds an HTML table of the rows as they appear now and loads it into wb. The preview is not
    ''' shown here; wb_DocumentCompleted opens it once the text has loaded.
    ''' </summary>
    Private Sub print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles print.Click


        Dim body As String
        body = "<html><head><title> Installed Programs </title></head><body>"
        body = body & "<font style='font-size:8px; font-family:Verdana'>"

        body = body & vbCr & "<table border = 0 cellpadding = 2><tr><td align = center>"
        body = body & "<font style='font-size:20px; font-weight:bold; font-family:Verdana'>"
        body = body & "Installed Programs</font></td></tr>"

        body = body + vbCr & "<tr><td><table cellspacing = 0 border = 1 cellpadding = 5>"
        body = body & vbCr & "<tr><td><b>Program</b></td>"
        body = body & "<td><b>Version</b></td>"
        body = body & "<td><b>Installed Location</b></td>"
        body = body & "<td><b>Installed Date</b></td></tr>"


        ' Add the list entries.
        Dim i As Integer
        For i = 0 To ListView.Items.Count - 1
            body = body & vbCr & "<tr><td>" & ListView.Items(i).SubItems(0).Text & "</td>"
            body = body & "<td>" & ListView.Items(i).SubItems(1).Text & "</td>"
            body = body & "<td>" & ListView.Items(i).SubItems(2).Text & "</td>"
            body = body & "<td>" & ListView.Items(i).SubItems(3).Text & "</td></tr>"
        Next

        ' Close the table.
        body = body & vbCr & "</table></td></tr></table></font>"
        body = body + vbCr & "</body></html>"


        ' Load the document; the print preview opens once it has loaded.
        wb.DocumentText = body

        ' The current header and footer are saved only while curFooter is Nothing, so later prints
        ' do not capture this code's own values as the ones to restore.
        If curFooter Is Nothing Then

            Try
                Dim userRoot As RegistryKey = Registry.CurrentUser
                Dim subkey As RegistryKey
                Dim subkeyName As String
                subkeyName = "software\microsoft\internet explorer\pagesetup"
                ' Opened writable under the current user. If the key is missing, the call to
                ' SetValue throws, and the outer Try leaves page setup as it was.
                subkey = userRoot.OpenSubKey(subkeyName, True)
                ' Internet Explorer page-setup codes, where &p is the current page and &P the page
                ' count, so a footer reads like "Page 1 of 3". The header is set to empty.
                Dim newfooter = "&b&b Page &p of &P"
                Dim newheader As String = ""

                Try
                    curFooter = subkey.GetValue("footer")
                Catch ex As Exception
                    curFooter = Nothing
                End Try

                Try
                    curHeader = subkey.GetValue("header")
                Catch ex As Exception
                    curHeader = Nothing
                End Try
                subkey.SetValue("footer", newfooter)
                subkey.SetValue("header", newheader)
                subkey.Close()

            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Writes the same HTML table as print_Click to a file the user chooses.
    ''' </summary>
    Private Sub save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles save.Click

        Dim body As String
        body = "<html><head><title> Installed Programs </title></head><body>"
        body = body & "<font style='font-size:8px; font-family:Verdana'>"

        body = body & vbCr & "<table border = 0 cellpadding = 2><tr><td align = center>"
        body = body & "<font style='font-size:20px; font-weight:bold; font-family:Verdana'>"
        body = body & "Installed Programs</font></td></tr>"

        body = body + vbCr & "<tr><td><table cellspacing = 0 border = 1 cellpadding = 5>"
        body = body & vbCr & "<tr><td><b>Program</b></td>"
        body = body & "<td><b>Version</b></td>"
        body = body & "<td><b>Installed Location</b></td>"
        body = body & "<td><b>Installed Date</b></td></tr>"

        ' Add the list entries.
        Dim i As Integer
        For i = 0 To ListView.Items.Count - 1
            body = body & vbCr & "<tr><td>" & ListView.Items(i).SubItems(0).Text & "</td>"
            body = body & "<td>" & ListView.Items(i).SubItems(1).Text & "</td>"
            body = body & "<td>" & ListView.Items(i).SubItems(2).Text & "</td>"
            body = body & "<td>" & ListView.Items(i).SubItems(3).Text & "</td></tr>"
        Next

        ' Close the table.
        body = body & vbCr & "</table></td></tr></table></font>"
        body = body + vbCr & "</body></html>"

        ' Display the dialog.

        Dim r As DialogResult
        Dim fileName As String
        Dim sw As StreamWriter
        Dim res As MsgBoxResult
        ' The dialog repeats until the user cancels, which leaves the handler without writing
        ' anything, or picks a name that is free or may be overwritten.
        Do
            r = SaveFileDialog.ShowDialog()
            If r <> DialogResult.OK Then Exit Sub
            ' ".html" is always appended, so choosing "list.html" produces "list.html.html".
            fileName = SaveFileDialog.FileName + ".html"
            ' Dir returns an empty string when no file matches, and the loop then ends with the
            ' name free.
            If Dir(fileName, FileAttribute.Normal) = "" Then Exit Do
            res = MsgBox("The file already exits do you want to overwrite it?", MsgBoxStyle.YesNo, "Overwrite")
            ' Yes deletes the old file before it is written. No goes back to the dialog.
            If res = MsgBoxResult.Yes Then
                File.Delete(fileName)
                Exit Do
            End If
        Loop
        sw = File.CreateText(fileName)
        sw.Write(body)
        sw.Close()

    End Sub

    Private Sub ListView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView.ColumnClick
        ' ---which column is being clicked?---
        Dim new_sorting_column As ColumnHeader = ListView.Columns(e.Column)


        ' ---determine the sort order---
        Dim sort_order As SortOrder
        ' The first click on any column, or a click on a new column, sorts ascending. A second
        ' click on the same column toggles the direction, based on csortorder: ascending (">")
        ' turns to descending, and descending turns back to ascending.
        If m_SortingColumn Is Nothing Then
            sort_order = SortOrder.Ascending
        ElseIf new_sorting_column.Equals(m_SortingColumn) Then
            If csortorder = ">" Then
                sort_order = SortOrder.Descending
            Else
                sort_order = SortOrder.Ascending
            End If
        Else
            sort_order = SortOrder.Ascending
        End If

        ' ---set the column to be sorted---
        m_SortingColumn = new_sorting_column

        ' ---set the sort order---
        If sort_order = SortOrder.Ascending Then
            ' The direction is saved as ">" or "<" so that getinst_Click can sort the same way
            ' after it refills the list.
            csortorder = ">"
        Else
            csortorder = "<"
        End If

        ' ---apply the sort---
        ListView.ListViewItemSorter = New ListViewComparer( _
                                                              e.Column, sort_order)
        ' Sorts at once with the comparer built for this column and direction.
        ListView.Sort()
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The original page-setup values are written back only if print_Click captured them. Any
        ' registry error is ignored, so closing the form always goes ahead.
        If Not curFooter Is Nothing Then
            Try
                Dim userRoot As RegistryKey = Registry.CurrentUser
                Dim subkey As RegistryKey
                Dim subkeyName As String
                subkeyName = "software\microsoft\internet explorer\pagesetup"
                subkey = userRoot.OpenSubKey(subkeyName, True)
                subkey.SetValue("footer", curFooter)
                subkey.SetValue("header", curHeader)
                subkey.Close()

            Catch ex As Exception

            End Try
        End If

    End Sub

    
    Private Sub wb_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles wb.DocumentCompleted
        ' Runs when wb finishes loading, which in this form follows the DocumentText set in
        ' print_Click. Opening the preview here ensures it shows the loaded table rather than an
        ' empty page.
        wb.ShowPrintPreviewDialog()

    End Sub
End Class
