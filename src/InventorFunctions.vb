Imports System
Imports EdmLib

Public Class InventorFunctions
    Dim oInvApp As Object
    Dim oDrawing As Object

    ''' <summary>
    ''' Returns an empty string on success, otherwise a message describing the failure.
    ''' </summary>
    Public Function OpenInventor(ByVal sfilename As String) As String
        OpenInventor = ""
        Try
            ' Attaches to a running Inventor if there is one; when none is running GetObject
            ' throws and a new instance is started.
            oInvApp = GetObject(, "Inventor.Application")
        Catch

            oInvApp = CreateObject("Inventor.Application", "")
        End Try

        If Not oInvApp Is Nothing Then

            Try
                ' Suppresses Inventor dialogs so an unattended task does not stall waiting for
                ' input.
                oInvApp.SilentOperation = True
                oInvApp.visible = True
                oDrawing = oInvApp.Documents.Open(sfilename, True)
            Catch ex As Exception
                OpenInventor = "Error opening file:  " & sfilename & vbCrLf & ex.ToString
            End Try
        Else
            OpenInventor = "Cannot open/launch Invetor.  Make sure it is installed on the computer running the task and can be launched."
        End If
    End Function

    ''' <summary>
    ''' Requires a successful OpenInventor first. It quits Inventor even when OpenInventor attached
    ''' to an instance that was already running.
    ''' </summary>
    Public Function CloseInvetor()
        oDrawing.Close(True)
        oInvApp.quit()
    End Function

    Public Function SaveAsAutodeskTranslator(ByVal DestFileName As String, ByVal DwfFlag As Boolean) As String
        ' Set a reference to the translator Add-In.
        Dim PDFTranslator As Object
        SaveAsAutodeskTranslator = ""

        Try
            Dim oTransAddIns As Object
            oTransAddIns = oInvApp.ApplicationAddIns

            ' The add-in collection is 1-based. The first add-in matching both type and
            ' description ends the search.
            For ii As Integer = 1 To oTransAddIns.Count
                If (oTransAddIns(ii).AddInType = 1795) Then
                    ' Check description
                    If (oTransAddIns(ii).Description = "Autodesk Internal DWF Translator") Then
                        'Set addin variable
                        PDFTranslator = oTransAddIns.Item(ii)
                        Exit For
                    End If
                End If
            Next

            ' Make sure that the translator is found. It won't be if Inventor
            ' is run on a computer without the PDF2D add-in installed.
            If PDFTranslator Is Nothing Then
                SaveAsAutodeskTranslator = "Could not access PDF translator."
                Exit Function
            End If

            PDFTranslator.Activate()

            ' Set a reference to the TranslationContext object.
            Dim oContext As Object
            oContext = oInvApp.TransientObjects.CreateTranslationContext

            ' Create a NameValueMap object
            Dim oOptions As Object
            oOptions = oInvApp.TransientObjects.CreateNameValueMap

            ' only if translator has options...
            If PDFTranslator.HasSaveCopyAsOptions(oInvApp.ActiveDocument, oContext, oOptions) Then
                ' If the translator reports no save options, nothing is written and an empty
                ' string is still returned.
                If DwfFlag = True Then
                    'Only the DWFX translator currently has this option
                    oOptions.Value("Publish_Mode") = 62723
                End If

                'Options for PDF translator
                oOptions.Value("Publish_All_Sheets") = 1
                oOptions.Value("Include_Sheet_Tables") = True

                ' Set the file to save the data in.
                Dim oDataMedium As Object
                oContext.Type = 13059

                oDataMedium = oInvApp.TransientObjects.CreateDataMedium
                oDataMedium.fileName = DestFileName

                ' Publish the document.
                PDFTranslator.SaveCopyAs(oInvApp.ActiveDocument, oContext, oOptions, oDataMedium)
            End If

        Catch ex As Exception
            ' Failures come back as text rather than being thrown, as in the other methods.
            Return ex.ToString
        End Try

    End Function

    Public Function SaveAs(ByVal DestFileName As String) As Object
        SaveAs = ""
        Try
            oDrawing.SaveAs(DestFileName, True)
        Catch ex As Exception
            Return ex.ToString
        End Try

    End Function
End Class
