' Loads the service's stored Properties into a PropertyGrid when the form opens, and on save
' writes the edited object back and returns OK as the dialog result.
Imports ValtaTro.Service

Public Class FrmSettings

    Dim settingsProperties As Properties

    Private Sub FrmSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        settingsProperties = ValtaTro.Service.Properties.Load()
        PropertyGrid.SelectedObject = settingsProperties
        PropertyGrid.Refresh()

    End Sub

    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles BtnSave.Click
        settingsProperties.Save()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class
