' Stand-in for Autodesk Inventor's application object, with only the members that InventorFunctions
' calls. Its PDF translator writes a one-page PDF whose text is the drawing's file name and first line.

<ProgId("Inventor.Application")>
Public Class Application
    Public SilentOperation, Visible As Boolean
    Public ActiveDocument As Document
    Public ReadOnly Documents As New Documents(Me)
    Public ReadOnly ApplicationAddIns As New ApplicationAddIns()
    Public ReadOnly TransientObjects As New TransientObjects()

    Public Sub Quit()
        ' Only drops the active document, where Inventor's Quit ends the application.
        ActiveDocument = Nothing
    End Sub
End Class

Public Class Documents
    Private ReadOnly App As Application

    Public Sub New(app As Application)
        Me.App = app
    End Sub

    Public Function Open(fullFileName As String, openVisible As Boolean) As Document
        If Not File.Exists(fullFileName) Then Throw New FileNotFoundException("File not found", fullFileName)
        App.ActiveDocument = New Document With {.FullFileName = fullFileName, .App = App}
        Return App.ActiveDocument
    End Function
End Class

Public Class Document
    Public FullFileName As String
    Friend App As Application

    Public Sub SaveAs(fileName As String, saveCopyAs As Boolean)
        ' Copies the drawing's bytes whatever the target extension and keeps FullFileName even
        ' when saveCopyAs is False, where Inventor writes the format the name asks for and,
        ' without saveCopyAs, takes the new name.
        File.Copy(FullFileName, fileName, True)
    End Sub

    Public Sub Close(skipSave As Boolean)
        App.ActiveDocument = Nothing
    End Sub
End Class

''' <summary>The add-ins, 1-based: only the PDF translator.</summary>
Public Class ApplicationAddIns
    Private ReadOnly AddIns() As TranslatorAddIn = {New TranslatorAddIn()}

    Public ReadOnly Property Count As Integer
        Get
            Return AddIns.Length
        End Get
    End Property

    Default Public ReadOnly Property Item(index As Integer) As TranslatorAddIn
        Get
            Return AddIns(index - 1)
        End Get
    End Property
End Class

Public Class TranslatorAddIn
    Public ReadOnly AddInType As Integer = 1795
    Public ReadOnly Description As String = "Autodesk Internal DWF Translator"

    Public Sub Activate()
    End Sub

    Public Function HasSaveCopyAsOptions(document As Document, context As TranslationContext, options As NameValueMap) As Boolean
        Return True
    End Function

    Public Sub SaveCopyAs(document As Document, context As TranslationContext, options As NameValueMap, targetData As DataMedium)
        Dim text = Path.GetFileName(document.FullFileName) & ": " & File.ReadLines(document.FullFileName).FirstOrDefault()
        Dim content = "BT /F1 12 Tf 72 720 Td (" & text.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)") & ") Tj ET"
        Dim objects = {"<< /Type /Catalog /Pages 2 0 R >>",
            "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
            "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Contents 4 0 R /Resources << /Font << /F1 5 0 R >> >> >>",
            "<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf & content & vbLf & "endstream",
            "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>"}
        Dim pdf As New StringBuilder("%PDF-1.4" & vbLf)
        Dim xref As New StringBuilder("xref" & vbLf & "0 6" & vbLf & "0000000000 65535 f " & vbLf)
        For i = 0 To objects.Length - 1
            xref.Append(pdf.Length.ToString("D10") & " 00000 n " & vbLf)
            pdf.Append(i + 1 & " 0 obj" & vbLf & objects(i) & vbLf & "endobj" & vbLf)
        Next
        Dim start = pdf.Length
        pdf.Append(xref).Append("trailer << /Size 6 /Root 1 0 R >>" & vbLf & "startxref" & vbLf & start & vbLf & "%%EOF" & vbLf)
        File.WriteAllText(targetData.FileName, pdf.ToString(), Encoding.ASCII)
    End Sub
End Class

Public Class TransientObjects
    Public Function CreateTranslationContext() As TranslationContext
        Return New TranslationContext()
    End Function

    Public Function CreateNameValueMap() As NameValueMap
        Return New NameValueMap()
    End Function

    Public Function CreateDataMedium() As DataMedium
        Return New DataMedium()
    End Function
End Class

Public Class TranslationContext
    Public [Type] As Integer
End Class

Public Class NameValueMap
    Private ReadOnly Values As New Dictionary(Of String, Object)

    Public Property Value(name As String) As Object
        Get
            Return Values(name)
        End Get
        Set(newValue As Object)
            Values(name) = newValue
        End Set
    End Property
End Class

Public Class DataMedium
    Public FileName As String
End Class
