Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports A = DocumentFormat.OpenXml.Drawing
Imports DW = DocumentFormat.OpenXml.Drawing.Wordprocessing
Imports PIC = DocumentFormat.OpenXml.Drawing.Pictures

''' <summary>
''' Writes a Word document (.docx) with the Open XML SDK. Text, headings, page breaks, tables and
''' pictures are added to the body in order; a bookmark keeps a place that is filled in later with
''' the body of another DOCXFramework (RawXML). StartDocument opens the package in a work folder
''' below the temp directory (from Template.docx in the template directory when there is one),
''' EndDocumentAndSave writes the body into it, BuildDOCXFile closes it and gives its path, and
''' Cleanup removes the work folder. Paragraphs can be added before StartDocument: a framework used
''' only for RawXML needs no package.
''' </summary>
Public Class DOCXFramework

    Public Enum ImageTypes As Integer
        jpeg
        png
        gif
        bmp
    End Enum

    Private m_UserName As String
    Private m_TempDir As String
    Private m_TemplateDir As String
    Private m_WorkDir As String = ""
    Private m_FilePath As String = ""
    Private m_Package As WordprocessingDocument = Nothing
    Private m_Body As New Body
    Private m_ImageCount As UInteger = 0

    Public Sub New(ByVal UserName As String, ByVal TempDirectory As String, ByVal TemplateDirectory As String)
        m_UserName = If(UserName, "")
        m_TempDir = If(TempDirectory, "")
        m_TemplateDir = If(TemplateDirectory, "")
        If m_TempDir.Trim = "" Then m_TempDir = Path.GetTempPath()
    End Sub

    ''' <summary>The paragraphs written so far, as Word XML (the children of the body).</summary>
    Public ReadOnly Property RawXML() As String
        Get
            Return m_Body.InnerXml
        End Get
    End Property

    Public Sub StartDocument()
        m_WorkDir = Path.Combine(m_TempDir, "DOCX_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(m_WorkDir)
        m_FilePath = Path.Combine(m_WorkDir, "Documentation.docx")
        Dim template As String = ""
        If m_TemplateDir.Trim <> "" Then template = Path.Combine(m_TemplateDir, "Template.docx")
        If template <> "" AndAlso File.Exists(template) Then
            File.Copy(template, m_FilePath)
            m_Package = WordprocessingDocument.Open(m_FilePath, True)
            If m_Package.MainDocumentPart.Document Is Nothing Then m_Package.MainDocumentPart.Document = New Document(New Body)
        Else
            m_Package = WordprocessingDocument.Create(m_FilePath, WordprocessingDocumentType.Document)
            m_Package.AddMainDocumentPart()
            m_Package.MainDocumentPart.Document = New Document(New Body)
        End If
        m_Package.PackageProperties.Creator = m_UserName
        m_Body = New Body
    End Sub

#Region "Text"

    Public Sub InsertTitleText(ByVal Text As String)
        AddText(Text, 56, True, False, "", Nothing, JustificationValues.Center)
    End Sub

    Public Sub InsertHeading1(ByVal Text As String)
        AddText(Text, 32, True, False, "", "1F3864", Nothing)
    End Sub

    Public Sub InsertRegularText12ptBold(ByVal Text As String)
        AddText(Text, 24, True, False, "", Nothing, JustificationValues.Center)
    End Sub

    Public Sub InsertRegularText10pt(ByVal Text As String)
        AddText(Text, 20, False, False, "", Nothing, Nothing)
    End Sub

    Public Sub InsertCourierText10pt(ByVal Text As String)
        AddText(Text, 20, False, False, "Courier New", Nothing, Nothing)
    End Sub

    ''' <summary>Indent in plain Courier, then the text in dark red, bold and highlighted.</summary>
    Public Sub Courier10ptSpacedDarkRedHighlight(ByVal Indent As String, ByVal Text As String)
        Dim p As New Paragraph
        p.Append(MakeRun(If(Indent, ""), 20, False, "Courier New", Nothing, False))
        p.Append(MakeRun(If(Text, ""), 20, True, "Courier New", "8B0000", True))
        m_Body.Append(p)
    End Sub

    Public Sub InsertEmptyLinesBig(ByVal Count As Integer)
        For i As Integer = 1 To Count
            AddText("", 32, False, False, "", Nothing, Nothing)
        Next
    End Sub

    Public Sub InsertEmptyLinesSmall(ByVal Count As Integer)
        For i As Integer = 1 To Count
            AddText("", 12, False, False, "", Nothing, Nothing)
        Next
    End Sub

    Public Sub InsertPageBreak()
        m_Body.Append(New Paragraph(New Run(New Break With {.Type = BreakValues.Page})))
    End Sub

    ''' <summary>A table with a bold header row and one row per entry of Rows.</summary>
    Public Sub InsertTable(ByVal Headers() As String, ByVal Rows As List(Of String()))
        Dim t As New Table
        Dim props As New TableProperties(New TableBorders( _
            New TopBorder With {.Val = BorderValues.Single, .Size = 4}, _
            New LeftBorder With {.Val = BorderValues.Single, .Size = 4}, _
            New BottomBorder With {.Val = BorderValues.Single, .Size = 4}, _
            New RightBorder With {.Val = BorderValues.Single, .Size = 4}, _
            New InsideHorizontalBorder With {.Val = BorderValues.Single, .Size = 4}, _
            New InsideVerticalBorder With {.Val = BorderValues.Single, .Size = 4}))
        t.Append(props)
        Dim grid As New TableGrid
        For i As Integer = 0 To Headers.Length - 1
            grid.Append(New GridColumn With {.Width = CStr(9000 \ Headers.Length)})
        Next
        t.Append(grid)
        t.Append(MakeRow(Headers, True))
        If Not Rows Is Nothing Then
            For Each r As String() In Rows
                t.Append(MakeRow(r, False))
            Next
        End If
        m_Body.Append(t)
        ' Word needs a paragraph between a table and what follows it.
        m_Body.Append(New Paragraph)
    End Sub

    Private Function MakeRow(ByVal cells() As String, ByVal bold As Boolean) As TableRow
        Dim tr As New TableRow
        For Each c As String In cells
            tr.Append(New TableCell(New Paragraph(MakeRun(If(c, ""), 18, bold, "", Nothing, False))))
        Next
        Return tr
    End Function

    Private Sub AddText(ByVal Text As String, ByVal halfPoints As Integer, ByVal bold As Boolean, ByVal italic As Boolean, ByVal font As String, ByVal color As String, ByVal align As JustificationValues?)
        Dim p As New Paragraph
        If align.HasValue Then p.Append(New ParagraphProperties(New Justification With {.Val = align.Value}))
        p.Append(MakeRun(If(Text, ""), halfPoints, bold, font, color, False))
        m_Body.Append(p)
    End Sub

    Private Function MakeRun(ByVal Text As String, ByVal halfPoints As Integer, ByVal bold As Boolean, ByVal font As String, ByVal color As String, ByVal highlight As Boolean) As Run
        Dim rp As New RunProperties
        If font <> "" Then rp.Append(New RunFonts With {.Ascii = font, .HighAnsi = font, .ComplexScript = font})
        If bold Then rp.Append(New Bold)
        If Not color Is Nothing Then rp.Append(New Color With {.Val = color})
        rp.Append(New FontSize With {.Val = halfPoints.ToString})
        If highlight Then rp.Append(New Highlight With {.Val = HighlightColorValues.Yellow})
        Dim r As New Run(rp)
        ' Line breaks in the text become breaks in the run.
        Dim lines() As String = Text.Replace(vbCrLf, vbLf).Split(CChar(vbLf))
        For i As Integer = 0 To lines.Length - 1
            If i > 0 Then r.Append(New Break)
            r.Append(New Text(lines(i)) With {.Space = SpaceProcessingModeValues.Preserve})
        Next
        Return r
    End Function

#End Region

#Region "Bookmarks"

    ''' <summary>Adds an empty paragraph holding the bookmark Name.</summary>
    Public Sub InsertBookmark(ByVal Name As String)
        Dim id As String = (m_Body.Descendants(Of BookmarkStart).Count + 1).ToString
        m_Body.Append(New Paragraph(New BookmarkStart With {.Name = Name, .Id = id}, New BookmarkEnd With {.Id = id}))
    End Sub

    ''' <summary>
    ''' Puts the Word XML given (the RawXML of another framework) where the bookmark's paragraph
    ''' is, and drops that paragraph. Nothing happens when there is no such bookmark.
    ''' </summary>
    Public Sub ReplaceBookmark(ByVal Name As String, ByVal XML As String)
        Dim p As Paragraph = BookmarkParagraph(Name)
        If p Is Nothing Then Exit Sub
        Dim fragment As New Body
        fragment.InnerXml = If(XML, "")
        For Each el As OpenXmlElement In fragment.ChildElements.ToList
            p.InsertBeforeSelf(el.CloneNode(True))
        Next
        p.Remove()
    End Sub

    Public Sub RemoveBookmark(ByVal Name As String)
        Dim p As Paragraph = BookmarkParagraph(Name)
        If Not p Is Nothing Then p.Remove()
    End Sub

    Private Function BookmarkParagraph(ByVal Name As String) As Paragraph
        For Each b As BookmarkStart In m_Body.Descendants(Of BookmarkStart)()
            If b.Name IsNot Nothing AndAlso b.Name.Value = Name Then
                Return b.Ancestors(Of Paragraph)().FirstOrDefault
            End If
        Next
        Return Nothing
    End Function

#End Region

#Region "Pictures"

    ''' <summary>
    ''' Stores the picture in the document and returns its reference (relationship id and size in
    ''' pixels and EMU, 96 dpi); InsertImage then shows it. Nothing when there is no picture.
    ''' </summary>
    Public Function AddImageReference(ByVal Image As MemoryStream, ByVal ImageType As ImageTypes) As DOCXImageData
        If Image Is Nothing Then Return Nothing
        If m_Package Is Nothing Then Throw New InvalidOperationException("StartDocument must be called before pictures are added.")
        Dim partType As PartTypeInfo
        Select Case ImageType
            Case ImageTypes.png : partType = ImagePartType.Png
            Case ImageTypes.gif : partType = ImagePartType.Gif
            Case ImageTypes.bmp : partType = ImagePartType.Bmp
            Case Else : partType = ImagePartType.Jpeg
        End Select
        Dim part As ImagePart = m_Package.MainDocumentPart.AddImagePart(partType)
        Image.Position = 0
        part.FeedData(Image)
        Dim data As New DOCXImageData
        data.ImageID = m_Package.MainDocumentPart.GetIdOfPart(part)
        Image.Position = 0
        Using bmp As New System.Drawing.Bitmap(Image)
            data.WidthInPixels = bmp.Width
            data.HeightInPixels = bmp.Height
        End Using
        data.WidthInEmu = data.WidthInPixels * 9525
        data.HeightInEmu = data.HeightInPixels * 9525
        Return data
    End Function

    ''' <summary>
    ''' Shows a picture added with AddImageReference, scaled down to the page width (6 inches)
    ''' when it is wider.
    ''' </summary>
    Public Sub InsertImage(ByVal ImageData As DOCXImageData)
        If ImageData Is Nothing OrElse ImageData.ImageID = "" Then Exit Sub
        Dim cx As Long = ImageData.WidthInEmu
        Dim cy As Long = ImageData.HeightInEmu
        Const maxWidth As Long = 6L * 914400L
        If cx > maxWidth Then
            cy = CLng(cy * maxWidth / cx)
            cx = maxWidth
        End If
        m_ImageCount += 1UI
        Dim graphic As New A.Graphic(New A.GraphicData( _
            New PIC.Picture( _
                New PIC.NonVisualPictureProperties( _
                    New PIC.NonVisualDrawingProperties With {.Id = 0UI, .Name = "Image" & m_ImageCount.ToString}, _
                    New PIC.NonVisualPictureDrawingProperties), _
                New PIC.BlipFill( _
                    New A.Blip With {.Embed = ImageData.ImageID}, _
                    New A.Stretch(New A.FillRectangle)), _
                New PIC.ShapeProperties( _
                    New A.Transform2D(New A.Offset With {.X = 0L, .Y = 0L}, New A.Extents With {.Cx = cx, .Cy = cy}), _
                    New A.PresetGeometry(New A.AdjustValueList) With {.Preset = A.ShapeTypeValues.Rectangle}))) _
            With {.Uri = "http://schemas.openxmlformats.org/drawingml/2006/picture"})
        Dim inline As New DW.Inline( _
            New DW.Extent With {.Cx = cx, .Cy = cy}, _
            New DW.DocProperties With {.Id = m_ImageCount, .Name = "Picture " & m_ImageCount.ToString}, _
            New DW.NonVisualGraphicFrameDrawingProperties(New A.GraphicFrameLocks With {.NoChangeAspect = True}), _
            graphic)
        m_Body.Append(New Paragraph(New Run(New Drawing(inline))))
    End Sub

#End Region

#Region "Saving"

    ''' <summary>Writes the body into the package (keeping the template's section settings).</summary>
    Public Sub EndDocumentAndSave()
        If m_Package Is Nothing Then Throw New InvalidOperationException("StartDocument was not called.")
        Dim doc As Document = m_Package.MainDocumentPart.Document
        Dim oldBody As Body = doc.Body
        Dim sect As SectionProperties = Nothing
        If Not oldBody Is Nothing Then
            sect = oldBody.Elements(Of SectionProperties)().FirstOrDefault
            oldBody.Remove()
        End If
        Dim newBody As Body = CType(m_Body.CloneNode(True), Body)
        If Not sect Is Nothing Then newBody.Append(sect.CloneNode(True))
        doc.Append(newBody)
        doc.Save()
    End Sub

    ''' <summary>Closes the package and returns the path of the .docx file.</summary>
    Public Function BuildDOCXFile() As String
        If Not m_Package Is Nothing Then
            m_Package.Dispose()
            m_Package = Nothing
        End If
        Return m_FilePath
    End Function

    ''' <summary>Closes the package if open and deletes the work folder with what is left in it.</summary>
    Public Sub Cleanup()
        Try
            If Not m_Package Is Nothing Then
                m_Package.Dispose()
                m_Package = Nothing
            End If
        Catch ex As Exception
        End Try
        Try
            If m_WorkDir <> "" AndAlso Directory.Exists(m_WorkDir) Then Directory.Delete(m_WorkDir, True)
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
