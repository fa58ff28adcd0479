' Stand-in for the TWAIN scanner interface (a Windows DLL driving a device, not to be had here).
' The "scanner" is a folder of images named by the environment variable SCANNER_PAGES: each image
' in it is one scanned page. Without that folder there is no scanner.
Public Module TwainOperations

    Private Function SeitenOrdner() As String
        Return Environment.GetEnvironmentVariable("SCANNER_PAGES")
    End Function

    ''' <summary>Whether the page folder exists.</summary>
    Public Function ScannerVerfuegbar() As Boolean
        Dim ordner As String = SeitenOrdner()
        Return Not String.IsNullOrEmpty(ordner) AndAlso Directory.Exists(ordner)
    End Function

    ''' <summary>The name of the stand-in's source, or "" when no scanner is installed.</summary>
    Public Function GetScanSource() As String
        If ScannerVerfuegbar() Then Return "SCANNER_PAGES"
        Return ""
    End Function

    ''' <summary>
    ''' Each image of the page folder, in name order, is saved in the format of the extension as a
    ''' new file in the temp folder; returns those files.
    ''' </summary>
    Public Function ScanImages(extension As String, showUI As Boolean, source As String) As List(Of String)
        Dim seiten As New List(Of String)
        Dim format As ImageFormat = ImageFormat.Png
        Select Case extension.ToLowerInvariant()
            Case ".jpg", ".jpeg" : format = ImageFormat.Jpeg
            Case ".bmp" : format = ImageFormat.Bmp
            Case ".tif", ".tiff" : format = ImageFormat.Tiff
        End Select
        Dim dateien As String() = Directory.GetFiles(SeitenOrdner())
        Array.Sort(dateien, StringComparer.Ordinal)
        For Each datei In dateien
            Dim ziel As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & extension)
            Using bild As Image = Image.FromFile(datei)
                bild.Save(ziel, format)
            End Using
            seiten.Add(ziel)
        Next
        Return seiten
    End Function

End Module
