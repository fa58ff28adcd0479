' Stand-in for DevExpress's RichEditControl (commercial, not to be had here): a document of
' paragraphs and inline pictures, shown and edited in a multiline box. Inside, the document is a
' string in which paragraphs are separated by CR LF and each picture stands as U+FFFC, beside the
' list of the pictures in that order. RTF is read through WinForms' RichTextBox, HTML by a small
' parser of its own.
Imports System.Net
Imports System.Text.RegularExpressions
Imports DevExpress.XtraRichEdit.API.Native

Namespace XtraRichEdit

    Public Enum DocumentFormat
        Rtf
        Html
    End Enum

    Public Class BeforeExportEventArgs
        Inherits EventArgs

        Public Sub New(options As Object)
            Me.Options = options
        End Sub

        Public ReadOnly Property Options As Object
    End Class

    Public Class RichEditControl
        Inherits Control

        Friend Const Bild As Char = ChrW(&HFFFC)
        Private WithEvents Anzeige As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill}
        Private zeigtAn As Boolean

        Public Event BeforeExport(sender As Object, e As BeforeExportEventArgs)

        Public Sub New()
            Document = New Document(Me)
            Controls.Add(Anzeige)
        End Sub

        Public ReadOnly Property Document As Document

        ''' <summary>The paragraphs joined by CR LF, without pictures.</summary>
        Public Overrides Property Text As String
            Get
                Return Document.Inhalt.Replace(Bild, "")
            End Get
            Set(value As String)
                If value = Text Then Return
                Document.Setze(If(value, ""), New List(Of Image), Nothing)
            End Set
        End Property

        ''' <summary>One &lt;p&gt; a paragraph, each picture as &lt;img src="its file"&gt;.</summary>
        Public Property HtmlText As String
            Get
                Return Document.SchreibeHtml(0, Document.Inhalt.Length, Nothing)
            End Get
            Set(value As String)
                LeseHtml(If(value, ""), Nothing)
            End Set
        End Property

        Public Sub LoadDocument(fileName As String)
            ' Only .html and .htm are read as HTML in this stub; any other extension, .txt or
            ' .docx as well, goes down the RTF path, unlike DevExpress, which chooses the format
            ' among all it supports by extension.
            Dim endung As String = Path.GetExtension(fileName).ToLowerInvariant()
            LoadDocument(fileName, If(endung = ".html" OrElse endung = ".htm", DocumentFormat.Html, DocumentFormat.Rtf))
        End Sub

        Public Sub LoadDocument(fileName As String, format As DocumentFormat)
            Dim inhalt As String = File.ReadAllText(fileName)
            If format = DocumentFormat.Html Then
                LeseHtml(inhalt, Path.GetDirectoryName(Path.GetFullPath(fileName)))
            ElseIf inhalt.Trim() = "" Then
                Text = ""
            Else
                ' RTF keeps only its plain text in this stub: RichTextBox.Text drops fonts,
                ' colours, tables and pictures, which DevExpress keeps in the document.
                Using rtf As New RichTextBox
                    rtf.Rtf = inhalt
                    Text = Regex.Replace(rtf.Text, "\r\n|\r|\n", vbCrLf)
                End Using
            End If
        End Sub

        Friend Sub RaiseBeforeExport(e As BeforeExportEventArgs)
            RaiseEvent BeforeExport(Me, e)
        End Sub

        ''' <summary>Shows the document in the box after each change in code.</summary>
        Friend Sub ZeigeAn()
            zeigtAn = True
            Anzeige.Text = Document.Inhalt
            zeigtAn = False
        End Sub

        ''' <summary>What the user edited in the box: the changed middle replaces the document's.</summary>
        Private Sub Anzeige_TextChanged(sender As Object, e As EventArgs) Handles Anzeige.TextChanged
            If zeigtAn Then Return
            Dim alt As String = Document.Inhalt
            Dim neu As String = Regex.Replace(Anzeige.Text, "\r\n|\r|\n", vbCrLf)
            Dim vorne As Integer = 0
            While vorne < alt.Length AndAlso vorne < neu.Length AndAlso alt(vorne) = neu(vorne)
                vorne += 1
            End While
            Dim hinten As Integer = 0
            While hinten < alt.Length - vorne AndAlso hinten < neu.Length - vorne AndAlso alt(alt.Length - 1 - hinten) = neu(neu.Length - 1 - hinten)
                hinten += 1
            End While
            Document.Ersetze(vorne, alt.Length - vorne - hinten, neu.Substring(vorne, neu.Length - vorne - hinten).Replace(Bild, ""), False)
        End Sub

        ''' <summary>
        ''' Paragraphs end at &lt;/p&gt;, &lt;br&gt;, &lt;/div&gt; and the like, other tags are
        ''' dropped, entities decoded, &lt;img src&gt; loads the picture from its file.
        ''' </summary>
        Private Sub LeseHtml(html As String, ordner As String)
            html = Regex.Replace(html, "<(head|style|script|title)\b.*?</\1\s*>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            html = Regex.Replace(html, "<!--.*?-->", "", RegexOptions.Singleline)
            Dim absaetze As New List(Of String)
            Dim absatz As New StringBuilder
            Dim bilder As New List(Of Image)
            Dim dateien As New List(Of String)
            For Each teil As Match In Regex.Matches(html, "<[^>]*>|[^<]+|<[^>]*$")
                Dim t As String = teil.Value
                If Not t.StartsWith("<") Then
                    t = WebUtility.HtmlDecode(Regex.Replace(t, "\s+", " "))
                    If absatz.Length = 0 Then t = t.TrimStart()
                    absatz.Append(t)
                    Continue For
                End If
                Dim tag As Match = Regex.Match(t, "^<\s*(/?)\s*([a-z0-9]+)", RegexOptions.IgnoreCase)
                If Not tag.Success OrElse Not t.EndsWith(">") Then Continue For
                Dim name As String = tag.Groups(2).Value.ToLowerInvariant()
                Dim schliesst As Boolean = tag.Groups(1).Value = "/"
                If name = "img" Then
                    Dim src As Match = Regex.Match(t, "src\s*=\s*(""([^""]*)""|'([^']*)'|([^\s>]+))", RegexOptions.IgnoreCase)
                    If src.Success Then
                        Dim datei As String = WebUtility.HtmlDecode(src.Groups(2).Value & src.Groups(3).Value & src.Groups(4).Value)
                        If datei.StartsWith("file://") Then datei = New Uri(datei).LocalPath
                        If ordner IsNot Nothing Then datei = Path.Combine(ordner, datei)
                        If File.Exists(datei) Then
                            bilder.Add(LadeBild(datei))
                            dateien.Add(Path.GetFullPath(datei))
                            absatz.Append(Bild)
                        End If
                    End If
                ElseIf name = "br" OrElse ((schliesst OrElse absatz.Length > 0) AndAlso Regex.IsMatch(name, "^(p|div|h[1-6]|li|tr|pre|blockquote|table)$")) Then
                    absaetze.Add(absatz.ToString().TrimEnd())
                    absatz.Clear()
                End If
            Next
            If absatz.Length > 0 Then absaetze.Add(absatz.ToString().TrimEnd())
            Document.Setze(String.Join(vbCrLf, absaetze), bilder, dateien)
        End Sub

        ''' <summary>A copy of the picture, so that its file stays free.</summary>
        Private Shared Function LadeBild(datei As String) As Image
            Using geladen As Image = Image.FromFile(datei)
                Return New Bitmap(geladen)
            End Using
        End Function
    End Class

End Namespace

Namespace XtraRichEdit.Export

    Public Class HtmlDocumentExporterOptions
        Public Property Encoding As Encoding = Encoding.UTF8
    End Class

End Namespace

Namespace XtraRichEdit.API.Native

    <Flags>
    Public Enum SearchOptions
        None = 0
        CaseSensitive = 1
    End Enum

    ''' <summary>A stretch of the document; it moves with the text when text before it changes.</summary>
    Public Class DocumentRange
        Friend Start As Integer
        Friend Length As Integer
    End Class

    Public Class SubDocument

        Private ReadOnly Control As RichEditControl
        Friend Inhalt As String = ""
        Private Bilder As New List(Of Image)
        Private Dateien As New List(Of String)
        Private ReadOnly Bereiche As New List(Of WeakReference(Of DocumentRange))

        Friend Sub New(control As RichEditControl)
            Me.Control = control
        End Sub

        Public ReadOnly Property Range As DocumentRange
            Get
                Return NeuerBereich(0, Inhalt.Length)
            End Get
        End Property

        ''' <summary>None matches regardless of case, CaseSensitive does not.</summary>
        Public Function FindAll(text As String, options As SearchOptions) As DocumentRange()
            Dim gefunden As New List(Of DocumentRange)
            If String.IsNullOrEmpty(text) Then Return gefunden.ToArray()
            Dim vergleich As StringComparison = If(options.HasFlag(SearchOptions.CaseSensitive), StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            Dim stelle As Integer = Inhalt.IndexOf(text, vergleich)
            While stelle >= 0
                gefunden.Add(NeuerBereich(stelle, text.Length))
                stelle = Inhalt.IndexOf(text, stelle + text.Length, vergleich)
            End While
            Return gefunden.ToArray()
        End Function

        Public Sub Delete(range As DocumentRange)
            Ersetze(range.Start, range.Length, "", True)
        End Sub

        Public Function ReplaceAll(find As String, replaceWith As String, options As SearchOptions) As Integer
            Dim gefunden As DocumentRange() = FindAll(find, options)
            For Each bereich In gefunden
                Ersetze(bereich.Start, bereich.Length, replaceWith, True)
            Next
            Return gefunden.Length
        End Function

        ''' <summary>
        ''' The range as HTML after the control's BeforeExport; each picture's src is what the
        ''' provider makes of it.
        ''' </summary>
        Public Function GetHtmlText(range As DocumentRange, provider As Office.Services.IUriProvider) As String
            Dim optionen As New Export.HtmlDocumentExporterOptions
            Control.RaiseBeforeExport(New BeforeExportEventArgs(optionen))
            ' Only paragraphs, text and pictures come out in this stub, with no styles, unlike the
            ' DevExpress HTML export, which also writes the document's fonts and formatting.
            Return String.Format("<html><head><meta http-equiv=""Content-Type"" content=""text/html; charset={0}""></head><body>{1}</body></html>",
                                 optionen.Encoding.WebName, SchreibeHtml(range.Start, range.Length, provider))
        End Function

        Friend Function SchreibeHtml(start As Integer, laenge As Integer, provider As Office.Services.IUriProvider) As String
            Dim html As New StringBuilder
            Dim bild As Integer = Inhalt.Substring(0, start).Count(Function(c) c = RichEditControl.Bild)
            For Each absatz In Inhalt.Substring(start, laenge).Split({vbCrLf}, StringSplitOptions.None)
                html.Append("<p>")
                For Each zeichen As Char In absatz
                    Select Case zeichen
                        Case RichEditControl.Bild
                            Dim src As String = If(provider Is Nothing, Dateien(bild), provider.CreateImageUri("", New Office.Utils.OfficeImage(Bilder(bild)), ""))
                            html.AppendFormat("<img src=""{0}"">", Kodiere(src))
                            bild += 1
                        Case Else
                            html.Append(Kodiere(zeichen))
                    End Select
                Next
                html.Append("</p>")
            Next
            Return html.ToString()
        End Function

        Private Shared Function Kodiere(text As String) As String
            Return text.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;")
        End Function

        Friend Sub Setze(inhalt As String, bilder As List(Of Image), dateien As List(Of String))
            Me.Inhalt = inhalt
            Me.Bilder = bilder
            Me.Dateien = If(dateien, New List(Of String))
            Bereiche.Clear()
            Control.ZeigeAn()
        End Sub

        ''' <summary>
        ''' Replaces a stretch with text (pictures in it go), and moves the ranges behind it.
        ''' </summary>
        Friend Sub Ersetze(start As Integer, laenge As Integer, text As String, anzeigen As Boolean)
            Dim ersterBild As Integer = Inhalt.Substring(0, start).Count(Function(c) c = RichEditControl.Bild)
            Dim bilderWeg As Integer = Inhalt.Substring(start, laenge).Count(Function(c) c = RichEditControl.Bild)
            Bilder.RemoveRange(ersterBild, bilderWeg)
            Dateien.RemoveRange(ersterBild, bilderWeg)
            Inhalt = Inhalt.Remove(start, laenge).Insert(start, text)
            Dim verschiebung As Integer = text.Length - laenge
            For Each verweis In Bereiche.ToArray()
                Dim bereich As DocumentRange = Nothing
                If Not verweis.TryGetTarget(bereich) Then
                    Bereiche.Remove(verweis)
                ElseIf bereich.Start >= start + laenge Then
                    bereich.Start += verschiebung
                ElseIf bereich.Start + bereich.Length > start Then
                    Dim ende As Integer = Math.Max(bereich.Start + bereich.Length + verschiebung, start + text.Length)
                    bereich.Start = Math.Min(bereich.Start, start)
                    bereich.Length = ende - bereich.Start
                End If
            Next
            If anzeigen Then Control.ZeigeAn()
        End Sub

        Private Function NeuerBereich(start As Integer, laenge As Integer) As DocumentRange
            Dim bereich As New DocumentRange With {.Start = start, .Length = laenge}
            Bereiche.Add(New WeakReference(Of DocumentRange)(bereich))
            Return bereich
        End Function
    End Class

    Public Class Document
        Inherits SubDocument

        Friend Sub New(control As RichEditControl)
            MyBase.New(control)
        End Sub
    End Class

End Namespace
