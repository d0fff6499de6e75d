' Plain data holder whose public fields are written to and read from the named XML elements.
Imports System
Imports System.Xml
Imports System.Xml.Serialization

Public Class PdfInfo
    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor.
    ''' </summary>
    Public Sub New()

    End Sub
    <XmlElement("PDFLocation")> Public PDFLocation As String
    <XmlElement("Latest")> Public Latest As Boolean
    <XmlElement("LogFile")> Public LogFile As String
End Class
