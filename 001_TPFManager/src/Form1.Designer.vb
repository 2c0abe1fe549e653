<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button_Change = New System.Windows.Forms.Button()
        Me.Button_Edit = New System.Windows.Forms.Button()
        Me.Button_Add = New System.Windows.Forms.Button()
        Me.Button_Delete = New System.Windows.Forms.Button()
        Me.Button_Rebuild = New System.Windows.Forms.Button()
        Me.Button_ReadTPFs = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button_TPFtoTemplate = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button_ChangePath = New System.Windows.Forms.Button()
        Me.TextBox_Path = New System.Windows.Forms.TextBox()
        Me.Button_EditTemplate = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button_SelectTemplate = New System.Windows.Forms.Button()
        Me.TextBox_Template = New System.Windows.Forms.TextBox()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "user.template"
        Me.OpenFileDialog1.Filter = """TPF Template""|*.template|""TPF Files"" | *.tpf"
        Me.OpenFileDialog1.InitialDirectory = "C:\TWS\"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(8, 8)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.DataGridView1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TextBox1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button_Change)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button_Edit)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button_Add)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button_Delete)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button_Rebuild)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button_ReadTPFs)
        Me.SplitContainer1.Size = New System.Drawing.Size(723, 347)
        Me.SplitContainer1.SplitterDistance = 612
        Me.SplitContainer1.TabIndex = 18
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3})
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(612, 347)
        Me.DataGridView1.TabIndex = 16
        '
        'Column1
        '
        Me.Column1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column1.DataPropertyName = "Column_FileName"
        Me.Column1.HeaderText = "File Name"
        Me.Column1.Name = "Column1"
        '
        'Column2
        '
        Me.Column2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column2.DataPropertyName = "Column_ServerName"
        Me.Column2.HeaderText = "Server Name"
        Me.Column2.Name = "Column2"
        '
        'Column3
        '
        Me.Column3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column3.DataPropertyName = "Column_IPAddress"
        Me.Column3.HeaderText = "IP Address"
        Me.Column3.Name = "Column3"
        '
        'TextBox1
        '
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Location = New System.Drawing.Point(9, 180)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(89, 161)
        Me.TextBox1.TabIndex = 28
        Me.TextBox1.TabStop = False
        Me.TextBox1.Text = "NOTE: Changes are NOT made to the TPF files until you click the ""Commit"" button. " & _
            " You can also select multiple TPF files in the list to make changes or delete."
        '
        'Button_Change
        '
        Me.Button_Change.Location = New System.Drawing.Point(9, 63)
        Me.Button_Change.Name = "Button_Change"
        Me.Button_Change.Size = New System.Drawing.Size(89, 23)
        Me.Button_Change.TabIndex = 27
        Me.Button_Change.Text = "Change"
        Me.ToolTip1.SetToolTip(Me.Button_Change, "Make changes to all selected TPF files in the list")
        Me.Button_Change.UseVisualStyleBackColor = True
        '
        'Button_Edit
        '
        Me.Button_Edit.Location = New System.Drawing.Point(9, 150)
        Me.Button_Edit.Name = "Button_Edit"
        Me.Button_Edit.Size = New System.Drawing.Size(89, 23)
        Me.Button_Edit.TabIndex = 26
        Me.Button_Edit.Text = "Edit in Notepad"
        Me.ToolTip1.SetToolTip(Me.Button_Edit, "Edit Selected file in NOTEPAD.  Must commit changes before using")
        Me.Button_Edit.UseVisualStyleBackColor = True
        '
        'Button_Add
        '
        Me.Button_Add.Location = New System.Drawing.Point(9, 5)
        Me.Button_Add.Name = "Button_Add"
        Me.Button_Add.Size = New System.Drawing.Size(89, 23)
        Me.Button_Add.TabIndex = 25
        Me.Button_Add.Text = "Add"
        Me.ToolTip1.SetToolTip(Me.Button_Add, "Adds a new TPF to the list")
        Me.Button_Add.UseVisualStyleBackColor = True
        '
        'Button_Delete
        '
        Me.Button_Delete.Location = New System.Drawing.Point(9, 34)
        Me.Button_Delete.Name = "Button_Delete"
        Me.Button_Delete.Size = New System.Drawing.Size(89, 23)
        Me.Button_Delete.TabIndex = 24
        Me.Button_Delete.Text = "Delete"
        Me.ToolTip1.SetToolTip(Me.Button_Delete, "Delete all selected TPF files from the list")
        Me.Button_Delete.UseVisualStyleBackColor = True
        '
        'Button_Rebuild
        '
        Me.Button_Rebuild.Location = New System.Drawing.Point(9, 121)
        Me.Button_Rebuild.Name = "Button_Rebuild"
        Me.Button_Rebuild.Size = New System.Drawing.Size(89, 23)
        Me.Button_Rebuild.TabIndex = 23
        Me.Button_Rebuild.Text = "Commit"
        Me.ToolTip1.SetToolTip(Me.Button_Rebuild, "Rebuilds TPF files using the TPF list")
        Me.Button_Rebuild.UseVisualStyleBackColor = True
        '
        'Button_ReadTPFs
        '
        Me.Button_ReadTPFs.Location = New System.Drawing.Point(9, 92)
        Me.Button_ReadTPFs.Name = "Button_ReadTPFs"
        Me.Button_ReadTPFs.Size = New System.Drawing.Size(89, 23)
        Me.Button_ReadTPFs.TabIndex = 15
        Me.Button_ReadTPFs.Text = "Undo"
        Me.ToolTip1.SetToolTip(Me.Button_ReadTPFs, "Rebuilds the TPF List by re-reading the folder for TPF files")
        Me.Button_ReadTPFs.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button_TPFtoTemplate)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Button_ChangePath)
        Me.Panel1.Controls.Add(Me.TextBox_Path)
        Me.Panel1.Controls.Add(Me.Button_EditTemplate)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Button_SelectTemplate)
        Me.Panel1.Controls.Add(Me.TextBox_Template)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(8, 355)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(723, 83)
        Me.Panel1.TabIndex = 19
        '
        'Button_TPFtoTemplate
        '
        Me.Button_TPFtoTemplate.Location = New System.Drawing.Point(392, 16)
        Me.Button_TPFtoTemplate.Name = "Button_TPFtoTemplate"
        Me.Button_TPFtoTemplate.Size = New System.Drawing.Size(75, 23)
        Me.Button_TPFtoTemplate.TabIndex = 23
        Me.Button_TPFtoTemplate.Text = "Copy TPF"
        Me.ToolTip1.SetToolTip(Me.Button_TPFtoTemplate, "Copy a TPF File to a TEMPLATE file")
        Me.Button_TPFtoTemplate.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(91, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Path to TPF Files:"
        '
        'Button_ChangePath
        '
        Me.Button_ChangePath.Location = New System.Drawing.Point(230, 55)
        Me.Button_ChangePath.Name = "Button_ChangePath"
        Me.Button_ChangePath.Size = New System.Drawing.Size(75, 23)
        Me.Button_ChangePath.TabIndex = 21
        Me.Button_ChangePath.Text = "Change"
        Me.ToolTip1.SetToolTip(Me.Button_ChangePath, "Change the current path to the TPF files")
        Me.Button_ChangePath.UseVisualStyleBackColor = True
        '
        'TextBox_Path
        '
        Me.TextBox_Path.Location = New System.Drawing.Point(0, 58)
        Me.TextBox_Path.Name = "TextBox_Path"
        Me.TextBox_Path.ReadOnly = True
        Me.TextBox_Path.Size = New System.Drawing.Size(224, 20)
        Me.TextBox_Path.TabIndex = 20
        Me.TextBox_Path.Text = "C:\TWS"
        '
        'Button_EditTemplate
        '
        Me.Button_EditTemplate.Location = New System.Drawing.Point(311, 16)
        Me.Button_EditTemplate.Name = "Button_EditTemplate"
        Me.Button_EditTemplate.Size = New System.Drawing.Size(75, 23)
        Me.Button_EditTemplate.TabIndex = 19
        Me.Button_EditTemplate.Text = "Edit"
        Me.ToolTip1.SetToolTip(Me.Button_EditTemplate, "Edit TEMPLATE file in NOTEPAD")
        Me.Button_EditTemplate.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(-3, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Template File:"
        '
        'Button_SelectTemplate
        '
        Me.Button_SelectTemplate.Location = New System.Drawing.Point(230, 16)
        Me.Button_SelectTemplate.Name = "Button_SelectTemplate"
        Me.Button_SelectTemplate.Size = New System.Drawing.Size(75, 23)
        Me.Button_SelectTemplate.TabIndex = 17
        Me.Button_SelectTemplate.Text = "Select"
        Me.ToolTip1.SetToolTip(Me.Button_SelectTemplate, "Select a TEMPLATE file")
        Me.Button_SelectTemplate.UseVisualStyleBackColor = True
        '
        'TextBox_Template
        '
        Me.TextBox_Template.Location = New System.Drawing.Point(0, 19)
        Me.TextBox_Template.Name = "TextBox_Template"
        Me.TextBox_Template.Size = New System.Drawing.Size(224, 20)
        Me.TextBox_Template.TabIndex = 16
        Me.TextBox_Template.Text = "C:\TWS\USER.TEMPLATE"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(739, 446)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Panel1)
        Me.MinimumSize = New System.Drawing.Size(640, 480)
        Me.Name = "Form1"
        Me.Padding = New System.Windows.Forms.Padding(8)
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "TPF Manager"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Button_Change As System.Windows.Forms.Button
    Friend WithEvents Button_Edit As System.Windows.Forms.Button
    Friend WithEvents Button_Add As System.Windows.Forms.Button
    Friend WithEvents Button_Delete As System.Windows.Forms.Button
    Friend WithEvents Button_Rebuild As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button_ChangePath As System.Windows.Forms.Button
    Friend WithEvents TextBox_Path As System.Windows.Forms.TextBox
    Friend WithEvents Button_EditTemplate As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_SelectTemplate As System.Windows.Forms.Button
    Friend WithEvents TextBox_Template As System.Windows.Forms.TextBox
    Friend WithEvents Button_ReadTPFs As System.Windows.Forms.Button
    Friend WithEvents Button_TPFtoTemplate As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
