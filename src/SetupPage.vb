' A form page edits one task setting, the path to an XML file, which can be chosen through a file
' dialog. LoadData fills the text box from the task property "PathToXml", and StoreData writes the
' text box back under that same key.
Imports EdmLib
Imports System.Windows.Forms

Public Class SetupPage

    Private Sub btnPickFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPickFile.Click
        Dim objOpen As New OpenFileDialog()
        objOpen.Filter = "xml files (*.xml)|*.xml"

        ' Cancelling the dialog leaves the current path unchanged.
        If objOpen.ShowDialog() = DialogResult.OK Then
            Me.tbXmlPath.Text = objOpen.FileName
        Else

        End If

    End Sub
    Sub LoadData(ByRef poCmd As EdmCmd)

        Dim poExtra As EdmLib.IEdmTaskProperties
        poExtra = poCmd.mpoExtra

        tbXmlPath.Text = poExtra.GetValEx("PathToXml")

    End Sub

    Sub StoreData(ByRef poCmd As EdmCmd)

        Dim poExtra As EdmLib.IEdmTaskProperties
        poExtra = poCmd.mpoExtra

        poExtra.SetValEx("PathToXml", tbXmlPath.Text)

    End Sub
End Class
