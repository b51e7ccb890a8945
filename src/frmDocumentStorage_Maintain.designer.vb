<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDocumentStorage_Maintain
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
        Me.lblFile = New System.Windows.Forms.Label()
        Me.txtFile = New AdvancedTextBox.StdTextBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.txtDescription = New AdvancedTextBox.StdTextBox()
        Me.txtNotes = New AdvancedTextBox.StdTextBox()
        Me.lblNotes = New System.Windows.Forms.Label()
        Me.txtCategory = New AdvancedTextBox.AdvancedTextBox()
        Me.btnCategory = New System.Windows.Forms.Button()
        Me.lblCategory = New System.Windows.Forms.Label()
        Me.txtVersionNo = New AdvancedTextBox.StdTextBox()
        Me.lblVersionNo = New System.Windows.Forms.Label()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnFile = New System.Windows.Forms.Button()
        Me.chkActive = New System.Windows.Forms.CheckBox()
        Me.ofdOpenDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'lblFile
        '
        Me.lblFile.Location = New System.Drawing.Point(11, 39)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(88, 20)
        Me.lblFile.TabIndex = 2
        Me.lblFile.Text = "File"
        Me.lblFile.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(106, 39)
        Me.txtFile.MaxLength = 0
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(285, 20)
        Me.txtFile.TabIndex = 3
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(446, 400)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(84, 26)
        Me.btnSave.TabIndex = 13
        Me.btnSave.Text = "&Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(11, 13)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(88, 20)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "Description"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.Location = New System.Drawing.Point(106, 13)
        Me.txtDescription.MaxLength = 0
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(513, 20)
        Me.txtDescription.TabIndex = 1
        '
        'txtNotes
        '
        Me.txtNotes.AcceptsReturn = True
        Me.txtNotes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNotes.Location = New System.Drawing.Point(106, 117)
        Me.txtNotes.MaxLength = 0
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.Size = New System.Drawing.Size(513, 272)
        Me.txtNotes.TabIndex = 11
        '
        'lblNotes
        '
        Me.lblNotes.Location = New System.Drawing.Point(11, 117)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.Size = New System.Drawing.Size(88, 20)
        Me.lblNotes.TabIndex = 10
        Me.lblNotes.Text = "Notes"
        Me.lblNotes.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCategory
        '
        Me.txtCategory.AlwaysExactMatch = False
        Me.txtCategory.BrowseButton = Me.btnCategory
        Me.txtCategory.Code = ""
        Me.txtCategory.Description = ""
        Me.txtCategory.DetailsObject = Nothing
        Me.txtCategory.DisableMoveToNextField = False
        Me.txtCategory.ID = CType(0, Long)
        Me.txtCategory.Location = New System.Drawing.Point(106, 65)
        Me.txtCategory.MaxLength = 0
        Me.txtCategory.MenuName = ""
        Me.txtCategory.Mode = AdvancedTextBox.DisplayMode.Search
        Me.txtCategory.Name = "txtCategory"
        Me.txtCategory.NumericValue = 0.0R
        Me.txtCategory.ParamName = "DOCUMENT_STORAGE_CATEGORY"
        Me.txtCategory.SearchField1Value = ""
        Me.txtCategory.SearchField2Value = ""
        Me.txtCategory.Size = New System.Drawing.Size(285, 20)
        Me.txtCategory.SuppressLookup = False
        Me.txtCategory.TabIndex = 6
        '
        'btnCategory
        '
        Me.btnCategory.Location = New System.Drawing.Point(397, 65)
        Me.btnCategory.Name = "btnCategory"
        Me.btnCategory.Size = New System.Drawing.Size(24, 20)
        Me.btnCategory.TabIndex = 7
        Me.btnCategory.Text = "..."
        Me.btnCategory.UseVisualStyleBackColor = True
        '
        'lblCategory
        '
        Me.lblCategory.Location = New System.Drawing.Point(11, 65)
        Me.lblCategory.Name = "lblCategory"
        Me.lblCategory.Size = New System.Drawing.Size(88, 20)
        Me.lblCategory.TabIndex = 5
        Me.lblCategory.Text = "Category"
        Me.lblCategory.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtVersionNo
        '
        Me.txtVersionNo.Location = New System.Drawing.Point(106, 91)
        Me.txtVersionNo.MaxLength = 50
        Me.txtVersionNo.Name = "txtVersionNo"
        Me.txtVersionNo.Size = New System.Drawing.Size(79, 20)
        Me.txtVersionNo.TabIndex = 9
        '
        'lblVersionNo
        '
        Me.lblVersionNo.Location = New System.Drawing.Point(11, 91)
        Me.lblVersionNo.Name = "lblVersionNo"
        Me.lblVersionNo.Size = New System.Drawing.Size(88, 20)
        Me.lblVersionNo.TabIndex = 8
        Me.lblVersionNo.Text = "Version No."
        Me.lblVersionNo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(536, 400)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(84, 26)
        Me.btnExit.TabIndex = 14
        Me.btnExit.Text = "E&xit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnFile
        '
        Me.btnFile.Location = New System.Drawing.Point(397, 39)
        Me.btnFile.Name = "btnFile"
        Me.btnFile.Size = New System.Drawing.Size(24, 20)
        Me.btnFile.TabIndex = 4
        Me.btnFile.Text = "..."
        Me.btnFile.UseVisualStyleBackColor = True
        '
        'chkActive
        '
        Me.chkActive.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkActive.AutoSize = True
        Me.chkActive.Location = New System.Drawing.Point(106, 404)
        Me.chkActive.Name = "chkActive"
        Me.chkActive.Size = New System.Drawing.Size(56, 17)
        Me.chkActive.TabIndex = 12
        Me.chkActive.Text = "Active"
        Me.chkActive.UseVisualStyleBackColor = True
        Me.chkActive.Visible = False
        '
        'ofdOpenDialog
        '
        Me.ofdOpenDialog.SupportMultiDottedExtensions = True
        '
        'frmDocumentStorage_Maintain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(632, 433)
        Me.Controls.Add(Me.chkActive)
        Me.Controls.Add(Me.btnCategory)
        Me.Controls.Add(Me.btnFile)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lblNotes)
        Me.Controls.Add(Me.lblVersionNo)
        Me.Controls.Add(Me.lblCategory)
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.txtNotes)
        Me.Controls.Add(Me.txtVersionNo)
        Me.Controls.Add(Me.txtCategory)
        Me.Controls.Add(Me.txtFile)
        Me.Name = "frmDocumentStorage_Maintain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Document Storage"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents txtFile As AdvancedTextBox.StdTextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtDescription As AdvancedTextBox.StdTextBox
    Friend WithEvents txtNotes As AdvancedTextBox.StdTextBox
    Friend WithEvents lblNotes As System.Windows.Forms.Label
    Friend WithEvents txtCategory As AdvancedTextBox.AdvancedTextBox
    Friend WithEvents lblCategory As System.Windows.Forms.Label
    Friend WithEvents txtVersionNo As AdvancedTextBox.StdTextBox
    Friend WithEvents lblVersionNo As System.Windows.Forms.Label
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnFile As System.Windows.Forms.Button
    Friend WithEvents btnCategory As System.Windows.Forms.Button
    Friend WithEvents chkActive As System.Windows.Forms.CheckBox
    Friend WithEvents ofdOpenDialog As System.Windows.Forms.OpenFileDialog
End Class
