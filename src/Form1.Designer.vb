<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.getinst = New System.Windows.Forms.Button()
        Me.securityupdate = New System.Windows.Forms.CheckBox()
        Me.updates = New System.Windows.Forms.CheckBox()
        Me.hotfix = New System.Windows.Forms.CheckBox()
        Me.print = New System.Windows.Forms.Button()
        Me.PrintDialog = New System.Windows.Forms.PrintDialog()
        Me.PrintDocument = New System.Drawing.Printing.PrintDocument()
        Me.save = New System.Windows.Forms.Button()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.ListView = New System.Windows.Forms.ListView()
        Me.prodname = New System.Windows.Forms.ColumnHeader()
        Me.version = New System.Windows.Forms.ColumnHeader()
        Me.location = New System.Windows.Forms.ColumnHeader()
        Me.instdate = New System.Windows.Forms.ColumnHeader()
        Me.wb = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'getinst
        '
        Me.getinst.Location = New System.Drawing.Point(6, 6)
        Me.getinst.Name = "getinst"
        Me.getinst.Size = New System.Drawing.Size(138, 27)
        Me.getinst.TabIndex = 0
        Me.getinst.Text = "Get Installed Programs"
        Me.getinst.UseVisualStyleBackColor = True
        '
        'securityupdate
        '
        Me.securityupdate.AutoSize = True
        Me.securityupdate.Checked = True
        Me.securityupdate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.securityupdate.Location = New System.Drawing.Point(150, 27)
        Me.securityupdate.Name = "securityupdate"
        Me.securityupdate.Size = New System.Drawing.Size(211, 17)
        Me.securityupdate.TabIndex = 4
        Me.securityupdate.Text = "Don’t show Windows Security Updates"
        Me.securityupdate.UseVisualStyleBackColor = True
        '
        'updates
        '
        Me.updates.AutoSize = True
        Me.updates.Checked = True
        Me.updates.CheckState = System.Windows.Forms.CheckState.Checked
        Me.updates.Location = New System.Drawing.Point(150, 44)
        Me.updates.Name = "updates"
        Me.updates.Size = New System.Drawing.Size(170, 17)
        Me.updates.TabIndex = 5
        Me.updates.Text = "Don’t show Windows Updates"
        Me.updates.UseVisualStyleBackColor = True
        '
        'hotfix
        '
        Me.hotfix.AutoSize = True
        Me.hotfix.Checked = True
        Me.hotfix.CheckState = System.Windows.Forms.CheckState.Checked
        Me.hotfix.Location = New System.Drawing.Point(150, 10)
        Me.hotfix.Name = "hotfix"
        Me.hotfix.Size = New System.Drawing.Size(157, 17)
        Me.hotfix.TabIndex = 3
        Me.hotfix.Text = "Don’t show Windows Hotfix"
        Me.hotfix.UseVisualStyleBackColor = True
        '
        'print
        '
        Me.print.Location = New System.Drawing.Point(6, 36)
        Me.print.Name = "print"
        Me.print.Size = New System.Drawing.Size(67, 27)
        Me.print.TabIndex = 1
        Me.print.Text = "Print List"
        Me.print.UseVisualStyleBackColor = True
        '
        'PrintDialog
        '
        Me.PrintDialog.Document = Me.PrintDocument
        Me.PrintDialog.UseEXDialog = True
        '
        'PrintDocument
        '
        Me.PrintDocument.DocumentName = ""
        '
        'save
        '
        Me.save.Location = New System.Drawing.Point(77, 36)
        Me.save.Name = "save"
        Me.save.Size = New System.Drawing.Size(67, 27)
        Me.save.TabIndex = 2
        Me.save.Text = "Save List"
        Me.save.UseVisualStyleBackColor = True
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.FileName = "Installed Programs"
        Me.SaveFileDialog.InitialDirectory = "C:"
        Me.SaveFileDialog.OverwritePrompt = False
        Me.SaveFileDialog.Title = "Save List"
        '
        'ProgressBar
        '
        Me.ProgressBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar.Location = New System.Drawing.Point(6, 479)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(668, 10)
        Me.ProgressBar.Step = 1
        Me.ProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar.TabIndex = 7
        '
        'ListView
        '
        Me.ListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.prodname, Me.version, Me.location, Me.instdate})
        Me.ListView.Location = New System.Drawing.Point(9, 71)
        Me.ListView.Name = "ListView"
        Me.ListView.Size = New System.Drawing.Size(665, 402)
        Me.ListView.TabIndex = 6
        Me.ListView.UseCompatibleStateImageBehavior = False
        Me.ListView.View = System.Windows.Forms.View.Details
        '
        'prodname
        '
        Me.prodname.Text = "Name"
        Me.prodname.Width = 285
        '
        'version
        '
        Me.version.Text = "Version"
        Me.version.Width = 71
        '
        'location
        '
        Me.location.Text = "Location"
        Me.location.Width = 206
        '
        'instdate
        '
        Me.instdate.Text = "Installed On"
        Me.instdate.Width = 82
        '
        'wb
        '
        Me.wb.Location = New System.Drawing.Point(545, 21)
        Me.wb.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wb.Name = "wb"
        Me.wb.Size = New System.Drawing.Size(20, 20)
        Me.wb.TabIndex = 9
        Me.wb.Visible = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(681, 491)
        Me.Controls.Add(Me.wb)
        Me.Controls.Add(Me.ListView)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.save)
        Me.Controls.Add(Me.print)
        Me.Controls.Add(Me.hotfix)
        Me.Controls.Add(Me.updates)
        Me.Controls.Add(Me.securityupdate)
        Me.Controls.Add(Me.getinst)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(370, 406)
        Me.Name = "Form1"
        Me.Text = "Installed Program Finder"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents getinst As System.Windows.Forms.Button
    Friend WithEvents securityupdate As System.Windows.Forms.CheckBox
    Friend WithEvents hotfix As System.Windows.Forms.CheckBox
    Friend WithEvents updates As System.Windows.Forms.CheckBox
    Friend WithEvents print As System.Windows.Forms.Button
    Friend WithEvents PrintDialog As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents save As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ListView As System.Windows.Forms.ListView
    Friend WithEvents prodname As System.Windows.Forms.ColumnHeader
    Friend WithEvents version As System.Windows.Forms.ColumnHeader
    Friend WithEvents location As System.Windows.Forms.ColumnHeader
    Friend WithEvents instdate As System.Windows.Forms.ColumnHeader
    Friend WithEvents wb As System.Windows.Forms.WebBrowser

End Class
