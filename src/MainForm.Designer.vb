<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Me.lblNames = New System.Windows.Forms.Label()
        Me.cbNames = New System.Windows.Forms.ComboBox()
        Me.btnAddName = New System.Windows.Forms.Button()
        Me.btnRemoveName = New System.Windows.Forms.Button()
        Me.clbNames = New System.Windows.Forms.CheckedListBox()
        Me.lblTitles = New System.Windows.Forms.Label()
        Me.cbTitles = New System.Windows.Forms.ComboBox()
        Me.btnAddTitle = New System.Windows.Forms.Button()
        Me.btnRemoveTitle = New System.Windows.Forms.Button()
        Me.clbTitles = New System.Windows.Forms.CheckedListBox()
        Me.lblRunning = New System.Windows.Forms.Label()
        Me.lbRunning = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'lblNames
        '
        Me.lblNames.AutoSize = True
        Me.lblNames.Location = New System.Drawing.Point(12, 9)
        Me.lblNames.Name = "lblNames"
        Me.lblNames.TabIndex = 0
        Me.lblNames.Text = "Process names to watch"
        '
        'cbNames
        '
        Me.cbNames.FormattingEnabled = True
        Me.cbNames.Location = New System.Drawing.Point(12, 28)
        Me.cbNames.Name = "cbNames"
        Me.cbNames.Size = New System.Drawing.Size(260, 21)
        Me.cbNames.TabIndex = 1
        '
        'btnAddName
        '
        Me.btnAddName.Image = Global.MirrorKeyAdministrator.My.Resources.Resources.add
        Me.btnAddName.Location = New System.Drawing.Point(12, 55)
        Me.btnAddName.Name = "btnAddName"
        Me.btnAddName.Size = New System.Drawing.Size(85, 23)
        Me.btnAddName.TabIndex = 2
        Me.btnAddName.Text = "Add"
        Me.btnAddName.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAddName.UseVisualStyleBackColor = True
        '
        'btnRemoveName
        '
        Me.btnRemoveName.Image = Global.MirrorKeyAdministrator.My.Resources.Resources.remove
        Me.btnRemoveName.Location = New System.Drawing.Point(103, 55)
        Me.btnRemoveName.Name = "btnRemoveName"
        Me.btnRemoveName.Size = New System.Drawing.Size(85, 23)
        Me.btnRemoveName.TabIndex = 3
        Me.btnRemoveName.Text = "Remove"
        Me.btnRemoveName.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRemoveName.UseVisualStyleBackColor = True
        '
        'clbNames
        '
        Me.clbNames.FormattingEnabled = True
        Me.clbNames.Location = New System.Drawing.Point(12, 84)
        Me.clbNames.Name = "clbNames"
        Me.clbNames.Size = New System.Drawing.Size(260, 124)
        Me.clbNames.TabIndex = 4
        '
        'lblTitles
        '
        Me.lblTitles.AutoSize = True
        Me.lblTitles.Location = New System.Drawing.Point(288, 9)
        Me.lblTitles.Name = "lblTitles"
        Me.lblTitles.TabIndex = 5
        Me.lblTitles.Text = "Window titles to watch"
        '
        'cbTitles
        '
        Me.cbTitles.FormattingEnabled = True
        Me.cbTitles.Location = New System.Drawing.Point(288, 28)
        Me.cbTitles.Name = "cbTitles"
        Me.cbTitles.Size = New System.Drawing.Size(260, 21)
        Me.cbTitles.TabIndex = 6
        '
        'btnAddTitle
        '
        Me.btnAddTitle.Image = Global.MirrorKeyAdministrator.My.Resources.Resources.add
        Me.btnAddTitle.Location = New System.Drawing.Point(288, 55)
        Me.btnAddTitle.Name = "btnAddTitle"
        Me.btnAddTitle.Size = New System.Drawing.Size(85, 23)
        Me.btnAddTitle.TabIndex = 7
        Me.btnAddTitle.Text = "Add"
        Me.btnAddTitle.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAddTitle.UseVisualStyleBackColor = True
        '
        'btnRemoveTitle
        '
        Me.btnRemoveTitle.Image = Global.MirrorKeyAdministrator.My.Resources.Resources.remove
        Me.btnRemoveTitle.Location = New System.Drawing.Point(379, 55)
        Me.btnRemoveTitle.Name = "btnRemoveTitle"
        Me.btnRemoveTitle.Size = New System.Drawing.Size(85, 23)
        Me.btnRemoveTitle.TabIndex = 8
        Me.btnRemoveTitle.Text = "Remove"
        Me.btnRemoveTitle.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRemoveTitle.UseVisualStyleBackColor = True
        '
        'clbTitles
        '
        Me.clbTitles.FormattingEnabled = True
        Me.clbTitles.Location = New System.Drawing.Point(288, 84)
        Me.clbTitles.Name = "clbTitles"
        Me.clbTitles.Size = New System.Drawing.Size(260, 124)
        Me.clbTitles.TabIndex = 9
        '
        'lblRunning
        '
        Me.lblRunning.AutoSize = True
        Me.lblRunning.Location = New System.Drawing.Point(12, 218)
        Me.lblRunning.Name = "lblRunning"
        Me.lblRunning.TabIndex = 10
        Me.lblRunning.Text = "Watched processes running"
        '
        'lbRunning
        '
        Me.lbRunning.FormattingEnabled = True
        Me.lbRunning.Location = New System.Drawing.Point(12, 237)
        Me.lbRunning.Name = "lbRunning"
        Me.lbRunning.Size = New System.Drawing.Size(536, 108)
        Me.lbRunning.TabIndex = 11
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(560, 357)
        Me.Controls.Add(Me.lblNames)
        Me.Controls.Add(Me.cbNames)
        Me.Controls.Add(Me.btnAddName)
        Me.Controls.Add(Me.btnRemoveName)
        Me.Controls.Add(Me.clbNames)
        Me.Controls.Add(Me.lblTitles)
        Me.Controls.Add(Me.cbTitles)
        Me.Controls.Add(Me.btnAddTitle)
        Me.Controls.Add(Me.btnRemoveTitle)
        Me.Controls.Add(Me.clbTitles)
        Me.Controls.Add(Me.lblRunning)
        Me.Controls.Add(Me.lbRunning)
        Me.Name = "MainForm"
        Me.Text = "MirrorKeyAdministrator"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblNames As System.Windows.Forms.Label
    Friend WithEvents cbNames As System.Windows.Forms.ComboBox
    Friend WithEvents btnAddName As System.Windows.Forms.Button
    Friend WithEvents btnRemoveName As System.Windows.Forms.Button
    Friend WithEvents clbNames As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblTitles As System.Windows.Forms.Label
    Friend WithEvents cbTitles As System.Windows.Forms.ComboBox
    Friend WithEvents btnAddTitle As System.Windows.Forms.Button
    Friend WithEvents btnRemoveTitle As System.Windows.Forms.Button
    Friend WithEvents clbTitles As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblRunning As System.Windows.Forms.Label
    Friend WithEvents lbRunning As System.Windows.Forms.ListBox

End Class
