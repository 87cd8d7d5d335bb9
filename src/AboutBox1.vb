''' <summary>
''' Shows the product name, version, copyright and description of this program, with OK.
''' </summary>
Public Class AboutBox1
    Inherits Form

    ''' <summary>
    ''' Builds the whole dialog in code. The title reads "About " followed by the assembly's Title
    ''' attribute.
    ''' </summary>
    Public Sub New()
        Me.Text = String.Format("About {0}", My.Application.Info.Title)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Dim liLabel As New Label
        liLabel.Dock = DockStyle.Fill
        liLabel.Padding = New Padding(9)
        ' The four assembly fields are joined with a blank line between each pair, so an empty
        ' field still leaves its gap.
        liLabel.Text = String.Join(vbCrLf & vbCrLf, New String() { _
            My.Application.Info.ProductName, _
            String.Format("Version {0}", My.Application.Info.Version), _
            My.Application.Info.Copyright, _
            My.Application.Info.Description})
        Dim liOK As New Button
        liOK.Text = "OK"
        liOK.DialogResult = DialogResult.OK
        liOK.Dock = DockStyle.Bottom
        ' The Fill label is added before the Bottom button. The control added later is docked
        ' first, so the button takes the bottom edge and the label fills only the space above it.
        Me.Controls.Add(liLabel)
        Me.Controls.Add(liOK)
        ' OK is both the accept and the cancel button, so Enter and Esc each close the dialog with
        ' DialogResult.OK.
        Me.AcceptButton = liOK
        Me.CancelButton = liOK
    End Sub

End Class
