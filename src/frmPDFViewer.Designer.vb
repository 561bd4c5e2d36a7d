<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPDFViewer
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
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblFile = New System.Windows.Forms.Label()
        Me.btnHelpMain = New System.Windows.Forms.Button()
        Me.btnOpen = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnShowText = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.rbGS = New System.Windows.Forms.RadioButton()
        Me.rbXPDF = New System.Windows.Forms.RadioButton()
        Me.txtFile = New System.Windows.Forms.TextBox()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.QSSNETPDFView1 = New PeldaDor.PDFViewer()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblFile)
        Me.Panel1.Controls.Add(Me.btnHelpMain)
        Me.Panel1.Controls.Add(Me.btnOpen)
        Me.Panel1.Controls.Add(Me.btnExit)
        Me.Panel1.Controls.Add(Me.btnShowText)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.txtFile)
        Me.Panel1.Controls.Add(Me.btnSelect)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(784, 65)
        Me.Panel1.TabIndex = 0
        '
        'lblFile
        '
        Me.lblFile.AutoSize = True
        Me.lblFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFile.Location = New System.Drawing.Point(3, 41)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(38, 16)
        Me.lblFile.TabIndex = 7
        Me.lblFile.Text = "File:"
        Me.ToolTip1.SetToolTip(Me.lblFile, "File Selected")
        '
        'btnHelpMain
        '
        Me.btnHelpMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHelpMain.Location = New System.Drawing.Point(574, 2)
        Me.btnHelpMain.Name = "btnHelpMain"
        Me.btnHelpMain.Size = New System.Drawing.Size(132, 30)
        Me.btnHelpMain.TabIndex = 6
        Me.btnHelpMain.Text = "Return to Help"
        Me.ToolTip1.SetToolTip(Me.btnHelpMain, "Return to Main Help Screen")
        Me.btnHelpMain.UseVisualStyleBackColor = True
        '
        'btnOpen
        '
        Me.btnOpen.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpen.Location = New System.Drawing.Point(4, 3)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(57, 30)
        Me.btnOpen.TabIndex = 5
        Me.btnOpen.Text = "Open"
        Me.ToolTip1.SetToolTip(Me.btnOpen, "Click to open file")
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.Location = New System.Drawing.Point(712, 2)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(70, 30)
        Me.btnExit.TabIndex = 4
        Me.btnExit.Text = "Exit"
        Me.ToolTip1.SetToolTip(Me.btnExit, "Exit program")
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnShowText
        '
        Me.btnShowText.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShowText.Location = New System.Drawing.Point(66, 3)
        Me.btnShowText.Name = "btnShowText"
        Me.btnShowText.Size = New System.Drawing.Size(93, 30)
        Me.btnShowText.TabIndex = 3
        Me.btnShowText.Text = "Show Text"
        Me.ToolTip1.SetToolTip(Me.btnShowText, "Show text for current page.")
        Me.btnShowText.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.rbGS)
        Me.Panel3.Controls.Add(Me.rbXPDF)
        Me.Panel3.Location = New System.Drawing.Point(165, 4)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(189, 29)
        Me.Panel3.TabIndex = 2
        '
        'rbGS
        '
        Me.rbGS.AutoSize = True
        Me.rbGS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbGS.Location = New System.Drawing.Point(78, 3)
        Me.rbGS.Name = "rbGS"
        Me.rbGS.Size = New System.Drawing.Size(106, 20)
        Me.rbGS.TabIndex = 3
        Me.rbGS.Text = "GhostScript"
        Me.ToolTip1.SetToolTip(Me.rbGS, "Process PDF with GhostScript")
        Me.rbGS.UseVisualStyleBackColor = True
        '
        'rbXPDF
        '
        Me.rbXPDF.AutoSize = True
        Me.rbXPDF.Checked = True
        Me.rbXPDF.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbXPDF.Location = New System.Drawing.Point(3, 3)
        Me.rbXPDF.Name = "rbXPDF"
        Me.rbXPDF.Size = New System.Drawing.Size(65, 20)
        Me.rbXPDF.TabIndex = 2
        Me.rbXPDF.TabStop = True
        Me.rbXPDF.Text = "XPDF"
        Me.ToolTip1.SetToolTip(Me.rbXPDF, "Process PDF with XPDF")
        Me.rbXPDF.UseVisualStyleBackColor = True
        '
        'txtFile
        '
        Me.txtFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFile.Location = New System.Drawing.Point(43, 38)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(687, 22)
        Me.txtFile.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtFile, "PDF File currently selected to show.")
        '
        'btnSelect
        '
        Me.btnSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelect.Location = New System.Drawing.Point(736, 38)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(45, 23)
        Me.btnSelect.TabIndex = 0
        Me.btnSelect.Text = "..."
        Me.ToolTip1.SetToolTip(Me.btnSelect, "Click to select PDF file")
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VScrollBar1.LargeChange = 1
        Me.VScrollBar1.Location = New System.Drawing.Point(766, 65)
        Me.VScrollBar1.Minimum = 1
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(18, 497)
        Me.VScrollBar1.TabIndex = 2
        '
        'QSSNETPDFView1
        '
        Me.QSSNETPDFView1.AllowBookmarks = True
        Me.QSSNETPDFView1.CurrentPageNumber = 0
        Me.QSSNETPDFView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.QSSNETPDFView1.FileName = Nothing
        Me.QSSNETPDFView1.LastPageNumber = 0
        Me.QSSNETPDFView1.Location = New System.Drawing.Point(0, 65)
        Me.QSSNETPDFView1.Name = "QSSNETPDFView1"
        Me.QSSNETPDFView1.Namedest = ""
        Me.QSSNETPDFView1.ShowExportOptions = True
        Me.QSSNETPDFView1.ShowImportOption = False
        Me.QSSNETPDFView1.Size = New System.Drawing.Size(766, 497)
        Me.QSSNETPDFView1.TabIndex = 3
        Me.QSSNETPDFView1.UseXPDF = True
        '
        'frmPDFViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.QSSNETPDFView1)
        Me.Controls.Add(Me.VScrollBar1)
        Me.Controls.Add(Me.Panel1)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(555, 500)
        Me.Name = "frmPDFViewer"
        Me.Text = "TELTANOR PDF Viewer"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnShowText As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents rbGS As System.Windows.Forms.RadioButton
    Friend WithEvents rbXPDF As System.Windows.Forms.RadioButton
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents btnHelpMain As System.Windows.Forms.Button
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents QSSNETPDFView1 As PDFViewer

End Class
