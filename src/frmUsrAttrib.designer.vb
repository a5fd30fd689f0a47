<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUsrAttrib
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents tbStatus As System.Windows.Forms.TextBox
    Public WithEvents cmdExitApp As System.Windows.Forms.Button
    Public WithEvents cmdCompile As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUsrAttrib))
        Me.tbStatus = New System.Windows.Forms.TextBox()
        Me.cmdExitApp = New System.Windows.Forms.Button()
        Me.cmdCompile = New System.Windows.Forms.Button()
        Me.dlgUserAttribOpen = New System.Windows.Forms.OpenFileDialog()
        Me.cmdHelp = New System.Windows.Forms.PictureBox()
        Me.HelpIcon = New System.Windows.Forms.HelpProvider()
        Me.cmdOpen = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.CompileProgressBar = New System.Windows.Forms.ProgressBar()
        Me.CompileTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.cmdHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbStatus
        '
        Me.tbStatus.AcceptsReturn = True
        Me.tbStatus.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.tbStatus.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbStatus.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbStatus.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbStatus.HideSelection = False
        Me.tbStatus.Location = New System.Drawing.Point(8, 225)
        Me.tbStatus.MaxLength = 0
        Me.tbStatus.Multiline = True
        Me.tbStatus.Name = "tbStatus"
        Me.tbStatus.ReadOnly = True
        Me.tbStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbStatus.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbStatus.Size = New System.Drawing.Size(407, 92)
        Me.tbStatus.TabIndex = 2
        Me.tbStatus.Text = "Running Custom User Attributes Tool." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'cmdExitApp
        '
        Me.cmdExitApp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExitApp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExitApp.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExitApp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExitApp.Location = New System.Drawing.Point(94, 187)
        Me.cmdExitApp.Name = "cmdExitApp"
        Me.cmdExitApp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExitApp.Size = New System.Drawing.Size(232, 32)
        Me.cmdExitApp.TabIndex = 1
        Me.cmdExitApp.Text = "Quit Application"
        Me.cmdExitApp.UseVisualStyleBackColor = False
        '
        'cmdCompile
        '
        Me.cmdCompile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCompile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCompile.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCompile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCompile.Location = New System.Drawing.Point(94, 91)
        Me.cmdCompile.Name = "cmdCompile"
        Me.cmdCompile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCompile.Size = New System.Drawing.Size(232, 32)
        Me.cmdCompile.TabIndex = 0
        Me.cmdCompile.Text = "Compile UserAttributesCust.xlsm"
        Me.cmdCompile.UseVisualStyleBackColor = False
        '
        'dlgUserAttribOpen
        '
        Me.dlgUserAttribOpen.Filter = "Microsoft Excel Spreadsheet (*.xlsm;*.xlsx)|*.xlsm;*.xlsx"
        Me.dlgUserAttribOpen.Title = "Select Custom User Attributes File"
        '
        'cmdHelp
        '
        Me.cmdHelp.Image = My.Resources.Resources.Help
        Me.cmdHelp.Location = New System.Drawing.Point(383, 1)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(39, 38)
        Me.cmdHelp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.cmdHelp.TabIndex = 4
        Me.cmdHelp.TabStop = False
        '
        'cmdOpen
        '
        Me.cmdOpen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpen.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpen.Location = New System.Drawing.Point(94, 42)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpen.Size = New System.Drawing.Size(232, 32)
        Me.cmdOpen.TabIndex = 5
        Me.cmdOpen.Text = "Open UserAttributesCust.xlsm"
        Me.cmdOpen.UseVisualStyleBackColor = False
        '
        'cmdDelete
        '
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(94, 139)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(232, 32)
        Me.cmdDelete.TabIndex = 6
        Me.cmdDelete.Text = "Delete Custom User Attribute Files"
        Me.cmdDelete.UseVisualStyleBackColor = False
        '
        'CompileProgressBar
        '
        Me.CompileProgressBar.Location = New System.Drawing.Point(14, 268)
        Me.CompileProgressBar.Maximum = 5000
        Me.CompileProgressBar.Name = "CompileProgressBar"
        Me.CompileProgressBar.Size = New System.Drawing.Size(378, 21)
        Me.CompileProgressBar.Step = 1
        Me.CompileProgressBar.TabIndex = 7
        '
        'frmUsrAttrib
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(424, 321)
        Me.Controls.Add(Me.CompileProgressBar)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdOpen)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.tbStatus)
        Me.Controls.Add(Me.cmdExitApp)
        Me.Controls.Add(Me.cmdCompile)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 28)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUsrAttrib"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Custom User Attributes"
        CType(Me.cmdHelp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents dlgUserAttribOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmdHelp As PictureBox
    Private WithEvents HelpIcon As HelpProvider
    Public WithEvents cmdOpen As Button
    Public WithEvents cmdDelete As Button
    Friend WithEvents CompileProgressBar As ProgressBar
    Friend WithEvents CompileTimer As Timer
#End Region
End Class
