' Exports a RichEditControl document to HTML for a mail message, saving each embedded image as a
' PNG in the temp directory and referencing it in the HTML by a cid: URI. Export attaches a
' BeforeExport handler that sets UTF-8 encoding, requests the HTML with this object as URI
' provider, then detaches the handler.
Imports System.IO
Imports System.Text
Imports DevExpress.Office.Services
Imports DevExpress.Utils
Imports DevExpress.Office.Utils
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.API.Native
Imports DevExpress.XtraRichEdit.Export


Public Class RichEditMailMessageExporter_MAPI
    Implements IUriProvider

    ReadOnly control As RichEditControl
    ''' <summary>
    ''' Holds the exported HTML after Export returns.
    ''' </summary>
    Public html As String
    Public Anhänge As New List(Of String)
    ''' <summary>
    ''' Counts images named so far and is never reset, so a second Export continues numbering.
    ''' </summary>
    Dim imageId As Integer
    ReadOnly tempFiles As String = Path.GetTempPath()

    Public Sub New(ByVal control As RichEditControl, ByRef html As String, ByVal anhänge As List(Of String))
        Guard.ArgumentNotNull(control, "control")
        Guard.ArgumentNotNull(html, "html")
        Guard.ArgumentNotNull(anhänge, "anhänge")
        Me.control = control
        Me.html = html
        Me.Anhänge = anhänge
    End Sub

    Public Overridable Sub Export()
        If Not Directory.Exists(tempFiles) Then
            Directory.CreateDirectory(tempFiles)
        End If
        AddHandler control.BeforeExport, AddressOf OnBeforeExport
        html = control.Document.GetHtmlText(control.Document.Range, Me)
        RemoveHandler control.BeforeExport, AddressOf OnBeforeExport
    End Sub

    Private Sub OnBeforeExport(sender As Object, e As BeforeExportEventArgs)
        Dim options As HtmlDocumentExporterOptions = TryCast(e.Options, HtmlDocumentExporterOptions)
        If options IsNot Nothing Then
            options.Encoding = Encoding.UTF8
        End If
    End Sub

    Public Function CreateCssUri(rootUri As String, styleText As String, relativeUri As String) As String Implements IUriProvider.CreateCssUri
        Return String.Empty
    End Function

    Public Function CreateImageUri(rootUri As String, image As OfficeImage, relativeUri As String) As String Implements IUriProvider.CreateImageUri
        Dim CID As String
        ' The name is built before the increment, so the first image is Bild1.png, then Bild2.png.
        Dim Bildname As String = String.Format("Bild{0}.png", imageId + 1)
        Try
            imageId += 1
            Dim absoluteUri As String = Path.Combine(tempFiles, Bildname)
            image.NativeImage.Save(absoluteUri, System.Drawing.Imaging.ImageFormat.Png)
            Anhänge.Add(absoluteUri)
            CID = "cid:" & Bildname
        Catch ex As Exception
            ' On a failed save, the error is logged and the cid is still returned, but no
            ' attachment path is added.
            Fehlerbehandlung.log.Error(ex.Message, ex)
            CID = "cid:" & Bildname
        End Try
        Return CID
    End Function
End Class
