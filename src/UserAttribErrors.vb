' Shows user attribute errors in a three-column grid whose column widths and selection colours are
' set on load; closing the form also hides the compile progress bar on frmUsrAttrib's default
' instance.
Imports System.Windows.Forms
Public Class UserAttribErrors

    Private Sub UserAttribErrors_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim c1, c2, c3 As DataGridViewColumn

        ' Assumes the grid already has at least three columns when the form loads.
        c1 = UserAttribErrorForm.Columns(0)
        c2 = UserAttribErrorForm.Columns(1)
        c3 = UserAttribErrorForm.Columns(2)

        c1.Width = 120
        c2.Width = 180
        c3.Width = 260

        'Sets selected cell color same as background to avoid cell selection on load
        UserAttribErrorForm.DefaultCellStyle.SelectionBackColor = UserAttribErrorForm.DefaultCellStyle.BackColor
        UserAttribErrorForm.DefaultCellStyle.SelectionForeColor = UserAttribErrorForm.DefaultCellStyle.ForeColor
    End Sub
    Private Sub ErrorsFormClose_Click(sender As Object, e As EventArgs) Handles ErrorsFormClose.Click
        Me.Close()
        My.Forms.frmUsrAttrib.CompileProgressBar.Hide()
    End Sub
End Class
