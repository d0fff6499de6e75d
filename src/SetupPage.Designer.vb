Imports EdmLib

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupPage
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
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
        Me.tbXmlPath = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnPickFile = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'tbXmlPath
        '
        Me.tbXmlPath.Location = New System.Drawing.Point(21, 45)
        Me.tbXmlPath.Name = "tbXmlPath"
        Me.tbXmlPath.Size = New System.Drawing.Size(317, 20)
        Me.tbXmlPath.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(122, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Shared Path to XML File"
        '
        'btnPickFile
        '
        Me.btnPickFile.Location = New System.Drawing.Point(353, 45)
        Me.btnPickFile.Name = "btnPickFile"
        Me.btnPickFile.Size = New System.Drawing.Size(31, 23)
        Me.btnPickFile.TabIndex = 8
        Me.btnPickFile.Text = "..."
        Me.btnPickFile.UseVisualStyleBackColor = True
        '
        'SetupPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnPickFile)
        Me.Controls.Add(Me.tbXmlPath)
        Me.Controls.Add(Me.Label1)
        Me.Name = "SetupPage"
        Me.Size = New System.Drawing.Size(459, 318)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbXmlPath As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnPickFile As System.Windows.Forms.Button

End Class
