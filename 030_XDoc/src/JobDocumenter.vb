Imports System.IO

''' <summary>
''' Writes the Word documentation of one job into a DOCXFramework: a heading with the job's name,
''' its kind and application domain, the picture of the design, the job parameters, and for each
''' object of the design its name, kind, role, comments and column layout, then the job's pre and
''' post code. The job is either the open document or the text of a saved design (read as the
''' designer reads its files). BISJob is the document read; IsJobSequenceJob tells whether it is
''' a job sequence (batch process).
''' </summary>
Public Class JobDocumenter

    Public Enum ReadFromTypes As Integer
        XML
    End Enum

    Private m_Doc As AldaZo.XDocument
    Private m_ImageData As DOCXImageData
    Private m_DOCX As DOCXFramework
    Private m_AppDomains() As LanraTor.LanraTor.CRApplicationDomain

    Public Sub New(ByVal xDoc As AldaZo.XDocument, ByVal ImageData As DOCXImageData, ByVal DOCX As DOCXFramework, ByVal WindowHandle As IntPtr, ByVal AppDomains() As LanraTor.LanraTor.CRApplicationDomain)
        m_Doc = xDoc
        m_ImageData = ImageData
        m_DOCX = DOCX
        m_AppDomains = AppDomains
    End Sub

    Public Sub New(ByVal DesignText As String, ByVal ImageData As DOCXImageData, ByVal DOCX As DOCXFramework, ByVal ReadFrom As ReadFromTypes, ByVal AppDomains() As LanraTor.LanraTor.CRApplicationDomain)
        m_ImageData = ImageData
        m_DOCX = DOCX
        m_AppDomains = AppDomains
        m_Doc = ReadDesign(DesignText)
    End Sub

    ''' <summary>
    ''' The design text is written to a temporary file and read back through xDocumentIO, so it
    ''' gets the same encoding and post-load steps as a design opened from disk.
    ''' </summary>
    Private Shared Function ReadDesign(ByVal DesignText As String) As AldaZo.XDocument
        Dim io As New AldaZo.xDocumentIO
        Dim tmp As String = Path.GetTempFileName()
        Try
            io.DumpTextToFile(tmp, DesignText)
            Return io.DeserializeDocFromFile(tmp)
        Finally
            Try
                File.Delete(tmp)
            Catch ex As Exception
            End Try
        End Try
    End Function

    Public ReadOnly Property BISJob() As AldaZo.XDocument
        Get
            Return m_Doc
        End Get
    End Property

    Public Function IsJobSequenceJob() As Boolean
        Return Not m_Doc Is Nothing AndAlso m_Doc.JobType = AldaZo.XDocument.JobTypes.BatchProcess
    End Function

    Public Sub BuildDocumentation()
        If m_Doc Is Nothing Or m_DOCX Is Nothing Then Exit Sub

        Dim jobName As String = m_Doc.DesignName
        If jobName Is Nothing OrElse jobName.Trim = "" Then jobName = Path.GetFileNameWithoutExtension(If(m_Doc.Filename, ""))
        m_DOCX.InsertHeading1("Job: " & jobName)
        m_DOCX.InsertRegularText10pt("Job type: " & If(IsJobSequenceJob(), "Job Sequence", "ETL Job"))
        If Not m_Doc.AppDomain Is Nothing AndAlso m_Doc.AppDomain <> "" Then
            m_DOCX.InsertRegularText10pt("Application domain: " & m_Doc.AppDomain)
        End If
        If Not m_Doc.Filename Is Nothing AndAlso m_Doc.Filename <> "" Then
            m_DOCX.InsertRegularText10pt("Design file: " & m_Doc.Filename)
        End If
        m_DOCX.InsertEmptyLinesSmall(1)

        If Not m_ImageData Is Nothing AndAlso m_ImageData.ImageID <> "" Then
            m_DOCX.InsertImage(m_ImageData)
            m_DOCX.InsertEmptyLinesSmall(1)
        End If

        If Not m_Doc.ParameterCollection Is Nothing AndAlso m_Doc.ParameterCollection.Count > 0 Then
            m_DOCX.InsertHeading1("Job Parameters")
            Dim rows As New List(Of String())
            For Each p As LanraTor.LanraTor.CRParameter In m_Doc.ParameterCollection
                rows.Add(New String() {p.pName, p.pValue})
            Next
            m_DOCX.InsertTable(New String() {"Parameter", "Value"}, rows)
        End If

        If Not m_Doc.CRObjectArray Is Nothing AndAlso m_Doc.CRObjectArray.Count > 0 Then
            m_DOCX.InsertHeading1("Objects")
            For Each ob As AldaZo.CRObjectIcon In m_Doc.CRObjectArray
                DocumentObject(ob)
            Next
        End If

        AddCode("Pre-Job Code", m_Doc.InternalPreJobCode)
        AddCode("Post-Job Code", m_Doc.InternalPostJobCode)
        m_DOCX.InsertPageBreak()
    End Sub

    Private Sub DocumentObject(ByVal ob As AldaZo.CRObjectIcon)
        m_DOCX.InsertRegularText12ptBold(ob.Alias & "  (" & ob.DataType.ToString & ")")
        If Not ob.Name Is Nothing AndAlso ob.Name <> "" AndAlso ob.Name <> ob.Alias Then
            m_DOCX.InsertRegularText10pt("Name: " & ob.Name)
        End If
        m_DOCX.InsertRegularText10pt("Role: " & ob.IOType.ToString)
        If Not ob.Comments Is Nothing AndAlso ob.Comments.Trim <> "" Then
            m_DOCX.InsertRegularText10pt("Comments: " & ob.Comments)
        End If
        Dim fs As CRFs.CRStructure.CRFileStructure = Nothing
        Try
            fs = ob.ColumnLayout
        Catch ex As Exception
            fs = Nothing
        End Try
        If Not fs Is Nothing AndAlso fs.Count > 0 Then
            Dim rows As New List(Of String())
            For Each c As CRFs.CRStructure.FileStructure In fs
                rows.Add(New String() {c.AliasColumnName, c.ActualColumnName, c.Datatype, c.ColumnSize.ToString, c.ColumnDecs.ToString, If(c.IsKey, "Yes", "")})
            Next
            m_DOCX.InsertTable(New String() {"Alias", "Column", "Type", "Size", "Decimals", "Key"}, rows)
        End If
        m_DOCX.InsertEmptyLinesSmall(1)
    End Sub

    Private Sub AddCode(ByVal title As String, ByVal code As String)
        If code Is Nothing OrElse code.Trim = "" Then Exit Sub
        m_DOCX.InsertHeading1(title)
        m_DOCX.InsertCourierText10pt(code)
    End Sub

End Class
