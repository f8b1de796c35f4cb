<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.txtLog = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPCList = New System.Windows.Forms.TextBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnCreatePcList = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.btnAbort = New System.Windows.Forms.Button()
        Me.bw1 = New System.ComponentModel.BackgroundWorker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lvList = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmsMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmiRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnBrowsePCList = New System.Windows.Forms.Button()
        Me.btnBrowseLogFile = New System.Windows.Forms.Button()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.llLink = New System.Windows.Forms.LinkLabel()
        Me.btnUpdates = New System.Windows.Forms.Button()
        Me.btnReload = New System.Windows.Forms.Button()
        Me.cbAll = New System.Windows.Forms.CheckBox()
        Me.cbHTML = New System.Windows.Forms.CheckBox()
        Me.cmsMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtLog
        '
        Me.txtLog.Location = New System.Drawing.Point(37, 107)
        Me.txtLog.Name = "txtLog"
        Me.txtLog.Size = New System.Drawing.Size(380, 21)
        Me.txtLog.TabIndex = 2
        Me.txtLog.Text = "c:\reg.log"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(34, 91)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(207, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Log file (where should the result output) :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(34, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(318, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "PC List (must be of Net view format - Click create list if not sure):"
        '
        'txtPCList
        '
        Me.txtPCList.Location = New System.Drawing.Point(36, 34)
        Me.txtPCList.Name = "txtPCList"
        Me.txtPCList.Size = New System.Drawing.Size(381, 21)
        Me.txtPCList.TabIndex = 0
        Me.txtPCList.Text = "c:\pclist.txt"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(37, 190)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(438, 21)
        Me.txtName.TabIndex = 3
        Me.txtName.Text = "^Adobe\sAcrobat\s\w+\.\w+\.\w+\sProfessional$"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(35, 174)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(400, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Application to look for (DisplayName of Registry) (Supports Regular Expressions) " & _
            ":"
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(380, 257)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(95, 32)
        Me.btnStart.TabIndex = 4
        Me.btnStart.Text = "Start"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'btnCreatePcList
        '
        Me.btnCreatePcList.Location = New System.Drawing.Point(37, 60)
        Me.btnCreatePcList.Name = "btnCreatePcList"
        Me.btnCreatePcList.Size = New System.Drawing.Size(63, 23)
        Me.btnCreatePcList.TabIndex = 1
        Me.btnCreatePcList.Text = "Create list"
        Me.btnCreatePcList.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(37, 295)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(438, 23)
        Me.ProgressBar1.TabIndex = 8
        '
        'btnAbort
        '
        Me.btnAbort.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbort.Location = New System.Drawing.Point(279, 258)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(95, 30)
        Me.btnAbort.TabIndex = 5
        Me.btnAbort.Text = "Abort"
        Me.btnAbort.UseVisualStyleBackColor = True
        '
        'bw1
        '
        Me.bw1.WorkerReportsProgress = True
        Me.bw1.WorkerSupportsCancellation = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(276, 233)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(0, 13)
        Me.Label4.TabIndex = 10
        '
        'lvList
        '
        Me.lvList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvList.ContextMenuStrip = Me.cmsMenu
        Me.lvList.Location = New System.Drawing.Point(512, 34)
        Me.lvList.Name = "lvList"
        Me.lvList.Size = New System.Drawing.Size(306, 283)
        Me.lvList.TabIndex = 11
        Me.lvList.UseCompatibleStateImageBehavior = False
        Me.lvList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "PC Name"
        Me.ColumnHeader1.Width = 294
        '
        'cmsMenu
        '
        Me.cmsMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiAdd, Me.ToolStripSeparator1, Me.tsmiRemove})
        Me.cmsMenu.Name = "cmsMenu"
        Me.cmsMenu.ShowImageMargin = False
        Me.cmsMenu.Size = New System.Drawing.Size(112, 54)
        '
        'tsmiAdd
        '
        Me.tsmiAdd.Name = "tsmiAdd"
        Me.tsmiAdd.Size = New System.Drawing.Size(111, 22)
        Me.tsmiAdd.Text = "Add CPU"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(108, 6)
        '
        'tsmiRemove
        '
        Me.tsmiRemove.Name = "tsmiRemove"
        Me.tsmiRemove.Size = New System.Drawing.Size(111, 22)
        Me.tsmiRemove.Text = "Remove CPU"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(509, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(321, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Your computer list contains the following (Right-click for options) :"
        '
        'btnBrowsePCList
        '
        Me.btnBrowsePCList.Location = New System.Drawing.Point(424, 33)
        Me.btnBrowsePCList.Name = "btnBrowsePCList"
        Me.btnBrowsePCList.Size = New System.Drawing.Size(51, 21)
        Me.btnBrowsePCList.TabIndex = 13
        Me.btnBrowsePCList.Text = "Browse"
        Me.btnBrowsePCList.UseVisualStyleBackColor = True
        '
        'btnBrowseLogFile
        '
        Me.btnBrowseLogFile.Location = New System.Drawing.Point(423, 106)
        Me.btnBrowseLogFile.Name = "btnBrowseLogFile"
        Me.btnBrowseLogFile.Size = New System.Drawing.Size(51, 21)
        Me.btnBrowseLogFile.TabIndex = 14
        Me.btnBrowseLogFile.Text = "Browse"
        Me.btnBrowseLogFile.UseVisualStyleBackColor = True
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(36, 257)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(95, 30)
        Me.btnQuit.TabIndex = 15
        Me.btnQuit.Text = "Quit"
        Me.btnQuit.UseVisualStyleBackColor = True
        '
        'llLink
        '
        Me.llLink.AutoSize = True
        Me.llLink.Location = New System.Drawing.Point(35, 214)
        Me.llLink.Name = "llLink"
        Me.llLink.Size = New System.Drawing.Size(220, 13)
        Me.llLink.TabIndex = 16
        Me.llLink.TabStop = True
        Me.llLink.Text = "Click here to get help on regular expressions"
        '
        'btnUpdates
        '
        Me.btnUpdates.Location = New System.Drawing.Point(137, 258)
        Me.btnUpdates.Name = "btnUpdates"
        Me.btnUpdates.Size = New System.Drawing.Size(104, 30)
        Me.btnUpdates.TabIndex = 17
        Me.btnUpdates.Text = "Check for Updates"
        Me.btnUpdates.UseVisualStyleBackColor = True
        '
        'btnReload
        '
        Me.btnReload.Location = New System.Drawing.Point(106, 60)
        Me.btnReload.Name = "btnReload"
        Me.btnReload.Size = New System.Drawing.Size(75, 23)
        Me.btnReload.TabIndex = 18
        Me.btnReload.Text = "Reload file"
        Me.btnReload.UseVisualStyleBackColor = True
        '
        'cbAll
        '
        Me.cbAll.AutoSize = True
        Me.cbAll.Location = New System.Drawing.Point(38, 145)
        Me.cbAll.Name = "cbAll"
        Me.cbAll.Size = New System.Drawing.Size(249, 17)
        Me.cbAll.TabIndex = 19
        Me.cbAll.Text = "Find all installed applications from computer list"
        Me.cbAll.UseVisualStyleBackColor = True
        '
        'cbHTML
        '
        Me.cbHTML.AutoSize = True
        Me.cbHTML.Location = New System.Drawing.Point(330, 145)
        Me.cbHTML.Name = "cbHTML"
        Me.cbHTML.Size = New System.Drawing.Size(87, 17)
        Me.cbHTML.TabIndex = 20
        Me.cbHTML.Text = "HTML output"
        Me.cbHTML.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AcceptButton = Me.btnStart
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAbort
        Me.ClientSize = New System.Drawing.Size(832, 328)
        Me.Controls.Add(Me.cbHTML)
        Me.Controls.Add(Me.cbAll)
        Me.Controls.Add(Me.btnReload)
        Me.Controls.Add(Me.btnUpdates)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnBrowseLogFile)
        Me.Controls.Add(Me.llLink)
        Me.Controls.Add(Me.btnBrowsePCList)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lvList)
        Me.Controls.Add(Me.btnAbort)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnCreatePcList)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.txtPCList)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtLog)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EasyRegScan v1.1 - QuanoRo"
        Me.cmsMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtLog As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPCList As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnCreatePcList As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnAbort As System.Windows.Forms.Button
    Friend WithEvents bw1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lvList As System.Windows.Forms.ListView
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmsMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmiRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnBrowsePCList As System.Windows.Forms.Button
    Friend WithEvents btnBrowseLogFile As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents llLink As System.Windows.Forms.LinkLabel
    Friend WithEvents btnUpdates As System.Windows.Forms.Button
    Friend WithEvents btnReload As System.Windows.Forms.Button
    Friend WithEvents cbAll As System.Windows.Forms.CheckBox
    Friend WithEvents cbHTML As System.Windows.Forms.CheckBox

End Class
