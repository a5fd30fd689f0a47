<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserAttribErrors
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
        Me.UserAttribErrorForm = New System.Windows.Forms.DataGridView()
        Me.ErrorsFormClose = New System.Windows.Forms.Button()
        Me.UserAttribErrorsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.UserAttribErrorForm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserAttribErrorsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UserAttribErrorForm
        '
        Me.UserAttribErrorForm.AllowUserToAddRows = False
        Me.UserAttribErrorForm.AllowUserToDeleteRows = False
        Me.UserAttribErrorForm.AllowUserToResizeRows = False
        Me.UserAttribErrorForm.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.UserAttribErrorForm.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.UserAttribErrorForm.Cursor = System.Windows.Forms.Cursors.Default
        Me.UserAttribErrorForm.Location = New System.Drawing.Point(0, 0)
        Me.UserAttribErrorForm.Margin = New System.Windows.Forms.Padding(4)
        Me.UserAttribErrorForm.Name = "UserAttribErrorForm"
        Me.UserAttribErrorForm.ReadOnly = True
        Me.UserAttribErrorForm.RowHeadersWidth = 20
        Me.UserAttribErrorForm.Size = New System.Drawing.Size(584, 183)
        Me.UserAttribErrorForm.TabIndex = 0
        '
        'ErrorsFormClose
        '
        Me.ErrorsFormClose.Location = New System.Drawing.Point(262, 185)
        Me.ErrorsFormClose.Name = "ErrorsFormClose"
        Me.ErrorsFormClose.Size = New System.Drawing.Size(75, 25)
        Me.ErrorsFormClose.TabIndex = 1
        Me.ErrorsFormClose.Text = "Close"
        Me.ErrorsFormClose.UseVisualStyleBackColor = True
        '
        'UserAttribErrorsBindingSource
        '
        Me.UserAttribErrorsBindingSource.DataSource = GetType(UserAttribErrors)
        '
        'UserAttribErrors
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(584, 211)
        Me.Controls.Add(Me.ErrorsFormClose)
        Me.Controls.Add(Me.UserAttribErrorForm)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "UserAttribErrors"
        Me.Text = "User Attributes File Errors"
        CType(Me.UserAttribErrorForm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserAttribErrorsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents UserAttribErrorsBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents UserAttribErrorForm As System.Windows.Forms.DataGridView
    Friend WithEvents ErrorsFormClose As System.Windows.Forms.Button
End Class
