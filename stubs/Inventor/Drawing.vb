' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): drawing documents.
' The drawing's part of the document format (see Documents.vb): "sheets": [ ... ] (see below).
Imports Newtonsoft.Json.Linq

Public Class DrawingDocument
    Inherits Document

    Friend Sub New(app As Application)
        MyBase.New(app, DocumentTypeEnum.kDrawingDocumentObject)
    End Sub

    Protected Overrides ReadOnly Property TypeWord As String
        Get
            Return "drawing"
        End Get
    End Property
End Class
