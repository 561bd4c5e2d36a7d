<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PDFViewer
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.tbSearchText = New System.Windows.Forms.TextBox()
        Me.tvBookmarks = New System.Windows.Forms.TreeView()
        Me.pnlPage = New System.Windows.Forms.Panel()
        Me.picPage = New System.Windows.Forms.PictureBox()
        Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.pnlPage.SuspendLayout()
        CType(Me.picPage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbSearchText
        '
        Me.tbSearchText.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbSearchText.Location = New System.Drawing.Point(0, 0)
        Me.tbSearchText.Name = "tbSearchText"
        Me.tbSearchText.Size = New System.Drawing.Size(600, 20)
        Me.tbSearchText.TabIndex = 0
        '
        'tvBookmarks
        '
        Me.tvBookmarks.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvBookmarks.HideSelection = False
        Me.tvBookmarks.Location = New System.Drawing.Point(0, 20)
        Me.tvBookmarks.Name = "tvBookmarks"
        Me.tvBookmarks.Size = New System.Drawing.Size(180, 380)
        Me.tvBookmarks.TabIndex = 1
        '
        'pnlPage
        '
        Me.pnlPage.AutoScroll = True
        Me.pnlPage.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.pnlPage.Controls.Add(Me.picPage)
        Me.pnlPage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPage.Location = New System.Drawing.Point(180, 20)
        Me.pnlPage.Name = "pnlPage"
        Me.pnlPage.Size = New System.Drawing.Size(420, 380)
        Me.pnlPage.TabIndex = 2
        '
        'picPage
        '
        Me.picPage.Location = New System.Drawing.Point(0, 0)
        Me.picPage.Name = "picPage"
        Me.picPage.Size = New System.Drawing.Size(0, 0)
        Me.picPage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picPage.TabIndex = 0
        Me.picPage.TabStop = False
        '
        'dlgOpenFile
        '
        Me.dlgOpenFile.Filter = "PDF files (*.pdf)|*.pdf|All files (*.*)|*.*"
        '
        'PDFViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlPage)
        Me.Controls.Add(Me.tvBookmarks)
        Me.Controls.Add(Me.tbSearchText)
        Me.Name = "PDFViewer"
        Me.Size = New System.Drawing.Size(600, 400)
        Me.pnlPage.ResumeLayout(False)
        CType(Me.picPage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbSearchText As System.Windows.Forms.TextBox
    Friend WithEvents tvBookmarks As System.Windows.Forms.TreeView
    Friend WithEvents pnlPage As System.Windows.Forms.Panel
    Friend WithEvents picPage As System.Windows.Forms.PictureBox
    Friend WithEvents dlgOpenFile As System.Windows.Forms.OpenFileDialog
End Class
