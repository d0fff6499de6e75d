' Shows a task instance's Msg1 and Msg2 values as text in two text boxes, filled by LoadData.
Imports EdmLib
Public Class TaskDetailsPage

    Public Sub LoadData(ByRef inst As IEdmTaskInstance)
        tbMsg2.Text = inst.GetValEx("Msg2").ToString
        tbMsg1.Text = inst.GetValEx("Msg1").ToString
    End Sub

    Private Sub TaskDetailsPage_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
End Class
