''' <summary>
''' Shows the program's name and version, with an OK button that closes the dialog.
''' </summary>
Public Class About
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblProductName As Label
    Friend WithEvents lblVersion As Label
    Friend WithEvents OKButton As Button

    Public Sub New()
        lblProductName = New Label With {.Text = Application.ProductName, .Location = New Point(12, 15), .AutoSize = True}
        lblVersion = New Label With {.Text = "Version " & Application.ProductVersion, .Location = New Point(12, 40), .AutoSize = True}
        ' Setting DialogResult lets a click close the form when shown with ShowDialog and return
        ' OK, so no Click handler is needed.
        OKButton = New Button With {.Text = "OK", .Location = New Point(190, 70), .DialogResult = DialogResult.OK}
        Me.Controls.AddRange(New Control() {lblProductName, lblVersion, OKButton})
        ' Pressing Enter also triggers OKButton and closes the dialog the same way.
        Me.AcceptButton = OKButton
        Me.ClientSize = New Size(280, 105)
        ' A fixed border with no maximize or minimize box keeps the layout at the client size set
        ' above.
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "About " & Application.ProductName
    End Sub

End Class
