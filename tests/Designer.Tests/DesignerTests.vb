Imports System.Xml.Serialization
Imports CRFs.CRStructure
Imports XDoc.AldaZo

' Designs made through the designer's own document (XDocument), as the canvas drops icons and
' links them; the message boxes and the conversion dialog it opens are answered by a timer.
Public Class DesignerTests
    Implements IDisposable

    Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), "designer_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_Form As New Form
    Private ReadOnly m_Canvas As New UserControl
    Private ReadOnly m_Answer As New Timer
    Private m_Messages As Integer = 0

    Public Sub New()
        Directory.CreateDirectory(m_Dir)
        m_Canvas.Size = New Drawing.Size(800, 600)
        m_Form.Controls.Add(m_Canvas)
        m_Form.CreateControl()
        m_Answer.Interval = 100
        AddHandler m_Answer.Tick, AddressOf Answer
        m_Answer.Start()
    End Sub

    ' Picks the first kind in the conversion dialog; closes any message box.
    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms
            If f Is m_Form OrElse Not f.Visible Then Continue For
            If TypeOf f Is ConvertObjectTo Then
                CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
            Else
                m_Messages += 1
                f.Close()
            End If
            Exit For
        Next
    End Sub

    Private Function NewDesign() As XDocument
        Dim doc As New XDocument("", m_Canvas, Nothing, Nothing, 0, Nothing)
        doc.GridSize = 10
        Return doc
    End Function

    ' Saves the design as the main form saves it and reads it back as a design is opened.
    Private Function SaveAndOpen(ByVal doc As XDocument, ByVal FileName As String) As XDocument
        Dim file As String = Path.Combine(m_Dir, FileName)
        doc.SyncronizeSerializedMembers()
        Using s As New FileStream(file, FileMode.Create)
            Call New XmlSerializer(GetType(XDocument)).Serialize(s, doc)
        End Using
        Return New xDocumentIO().DeserializeDocFromFile(file)
    End Function

    Private Function Drop(ByVal doc As XDocument, ByVal DragType As String, ByVal x As Integer) As CRObjectIcon
        Dim p As Drawing.Point = m_Canvas.PointToScreen(New Drawing.Point(x, 50))
        Return doc.AddCRObjectIcon(New ImageList, New ImageList, True, DragType, p.X, p.Y)
    End Function

    Private Shared Function Links(ByVal doc As XDocument) As List(Of String)
        Dim l As New List(Of String)
        For Each c As Connections In doc.ConnectionArray
            l.Add(doc.CRObjectArray.ItemData(c.FromCRObject).Alias & ">" & doc.CRObjectArray.ItemData(c.ToCRObject).Alias & ":" & c.IOType.ToString())
        Next
        l.Sort()
        Return l
    End Function

    <Fact>
    Public Sub TextJoinTextDesignSavedAndReadBack()
        Dim doc As XDocument = NewDesign()
        doc.DesignName = "RoundTrip"
        Dim src As TextCRObjectIcon = Drop(doc, "Text", 20)
        src.Alias = "orders"
        src.PathAndFilename = Path.Combine(m_Dir, "orders.csv")
        src.FirstRowColumnHeaders = True
        Dim f As New CRFileStructure
        f.Add("OrderId", "OrderId", True, "Integer", 10, 0, "")
        f.Add("Amount", "Amount", False, "Double", 20, 0, "")
        src.ColumnLayout = f
        Dim join As CRObjectIcon = Drop(doc, "XFORM", 200)
        join.Alias = "J1"
        Dim dst As TextCRObjectIcon = Drop(doc, "Text", 400)
        dst.Alias = "big"
        dst.PathAndFilename = Path.Combine(m_Dir, "big.csv")
        dst.FilterCode = "Return orders.Amount > 10"
        doc.AddConnector(src, join)
        doc.AddConnector(join, dst)
        Assert.Equal(New String() {"J1>big:Output", "orders>J1:PrimaryInput"}, Links(doc).ToArray())

        ' Saved as the main form saves a design, read back as a design is opened.
        Dim back As XDocument = SaveAndOpen(doc, "RoundTrip.xml")

        Assert.Equal("RoundTrip", back.DesignName)
        Assert.Equal(3, back.CRObjectArray.Count)
        Assert.Equal(Links(doc), Links(back))
        Dim src2 As TextCRObjectIcon = back.CRObjectArray.ItemData(src.Tag)
        Assert.Equal("orders", src2.Alias)
        Assert.Equal(src.PathAndFilename, src2.PathAndFilename)
        Assert.True(src2.FirstRowColumnHeaders)
        Assert.Equal(2, src2.ColumnLayout.Count)
        Assert.Equal("Amount", src2.ColumnLayout(1).AliasColumnName)
        Assert.True(src2.ColumnLayout(0).IsKey)
        Assert.IsType(Of JoinCRObjectIcon)(back.CRObjectArray.ItemData(join.Tag))
        Dim dst2 As TextCRObjectIcon = back.CRObjectArray.ItemData(dst.Tag)
        Assert.Equal("Return orders.Amount > 10", dst2.FilterCode)
        Assert.Equal(CRObjectIcon.IOTypes.Output, dst2.IOType)
    End Sub

    <Fact>
    Public Sub DataToDataLinkIsRefusedInEtlJob()
        Dim doc As XDocument = NewDesign()
        Dim a As CRObjectIcon = Drop(doc, "Text", 20)
        Dim b As CRObjectIcon = Drop(doc, "ODBC", 200)
        doc.AddConnector(a, b)
        Assert.Equal(0, doc.ConnectionArray.Count)
        Assert.Equal(1, m_Messages)
    End Sub

    <Fact>
    Public Sub OdbcConvertedToOtherKindKeepsItsLinks()
        Dim doc As XDocument = NewDesign()
        Dim src As CRObjectIcon = Drop(doc, "Text", 20)
        src.Alias = "orders"
        Dim join As CRObjectIcon = Drop(doc, "XFORM", 200)
        join.Alias = "J1"
        Dim odbc As ODBCCRObjectIcon = Drop(doc, "ODBC", 400)
        odbc.Alias = "target"
        odbc.TableName = "orders_out"
        doc.AddConnector(src, join)
        doc.AddConnector(join, odbc)

        doc.ConvertObjectTo(odbc)

        Assert.Equal(3, doc.CRObjectArray.Count)
        Dim conv As CRObjectIcon = Nothing
        For Each o As CRObjectIcon In doc.CRObjectArray
            If o.Alias = "target" Then conv = o
        Next
        Assert.IsType(Of MSSQLCRObjectIcon)(conv)
        Assert.Equal("orders_out", CType(conv, MSSQLCRObjectIcon).TableName)
        Assert.Equal(New String() {"J1>target:Output", "orders>J1:PrimaryInput"}, Links(doc).ToArray())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Answer.Stop()
        m_Form.Dispose()
        Try
            Directory.Delete(m_Dir, True)
        Catch
        End Try
    End Sub

    ' Two notes dropped and left as they come (same text) are both on the canvas of the opened design.
    <Fact>
    Public Sub TwoNewStickyNotesBothShowWhenTheDesignIsOpened()
        Dim doc As XDocument = NewDesign()
        For Each x As Integer In {20, 300}
            Dim p As Drawing.Point = m_Canvas.PointToScreen(New Drawing.Point(x, 50))
            doc.AddStickyNote("STICKY", p.X, p.Y)
        Next
        Dim back As XDocument = SaveAndOpen(doc, "Notes.xml")
        Dim canvas As New UserControl
        m_Form.Controls.Add(canvas)
        back.SetExternalMembers(canvas, Nothing, Nothing, 0, New ImageList, New ImageList)
        Assert.Equal(2, canvas.Controls.Count)
    End Sub

    ' The text of a saved design, read for the job documentation, keeps an accented alias.
    <Fact>
    Public Sub DesignTextReadForDocumentationKeepsAccentedAlias()
        Dim doc As XDocument = NewDesign()
        Drop(doc, "Text", 20).Alias = "Caf" & ChrW(233)
        doc.SyncronizeSerializedMembers()
        Dim text As New StringWriter
        Call New XmlSerializer(GetType(XDocument)).Serialize(text, doc)
        Dim back As XDocument = New XDoc.JobDocumenter(text.ToString(), Nothing, Nothing, XDoc.JobDocumenter.ReadFromTypes.XML, Nothing).BISJob
        Assert.Equal("Caf" & ChrW(233), back.CRObjectArray(0).Alias)
    End Sub

    <Fact>
    Public Sub DBSwitcherStoredProcedureNameSavedAndReadBack()
        Dim doc As XDocument = NewDesign()
        doc.DesignName = "Orders"
        Dim sw As DBSwitcherCRObjectIcon = Drop(doc, "DBSWITCHER", 20)
        sw.Alias = "orders_target_table_with_a_long_alias"
        ' A generated name for an alias over 28 characters must not throw.
        sw.UseStoredProcedures = True
        sw.StoredProcedureName = "LOAD_ORDERS"

        Dim back As XDocument = SaveAndOpen(doc, "Switcher.xml")

        Dim sw2 As DBSwitcherCRObjectIcon = back.CRObjectArray.ItemData(sw.Tag)
        Assert.True(sw2.UseStoredProcedures)
        Assert.Equal("LOAD_ORDERS", sw2.StoredProcedureName)
    End Sub

    <Fact>
    Public Sub MultiLoadAmpCheckAndDateFormSavedAndReadBack()
        Dim doc As XDocument = NewDesign()
        Dim ml As TDMLCRObjectIcon = Drop(doc, "TDML", 20)
        ml.AMPCheck = TDMLCRObjectIcon.AMPCheckTypes.ALL
        ml.DateForm = TDMLCRObjectIcon.DateFormTypes.ANSIDATE
        Dim sa As TDMLSACRObjectIcon = Drop(doc, "TDMLSA", 200)
        sa.AMPCheck = TDMLSACRObjectIcon.TDMLSAAMPCheckTypes.NONE
        sa.DateForm = TDMLSACRObjectIcon.TDMLSADateFormTypes.INTEGERDATE

        Dim back As XDocument = SaveAndOpen(doc, "MultiLoad.xml")

        Dim ml2 As TDMLCRObjectIcon = back.CRObjectArray.ItemData(ml.Tag)
        Assert.Equal(TDMLCRObjectIcon.AMPCheckTypes.ALL, ml2.AMPCheck)
        Assert.Equal(TDMLCRObjectIcon.DateFormTypes.ANSIDATE, ml2.DateForm)
        Dim sa2 As TDMLSACRObjectIcon = back.CRObjectArray.ItemData(sa.Tag)
        Assert.Equal(TDMLSACRObjectIcon.TDMLSAAMPCheckTypes.NONE, sa2.AMPCheck)
        Assert.Equal(TDMLSACRObjectIcon.TDMLSADateFormTypes.INTEGERDATE, sa2.DateForm)
    End Sub

    <Fact>
    Public Sub NewRunSqlStepFailsJobValidationForMissingSql()
        Dim doc As XDocument = NewDesign()
        Drop(doc, "RUNSQL", 20)
        Using v As New CompilerValidation(CompilerValidation.ValidationTypes.PreCompile, doc, Nothing, Nothing, 0)
            Assert.False(v.ValidateJob())
            Dim comments As New List(Of String)
            For Each w As ValidationWarningClass In v.FinalValidationResults
                comments.Add(w.Comment)
            Next
            Assert.Contains("No SQL has been defined for this object", comments)
        End Using
    End Sub

    <Fact>
    Public Sub DataBeaconCubeNameReplacesTheProfileExtensionInADottedFolder()
        Dim doc As XDocument = NewDesign()
        Dim beacon As DataBeaconCRObjectIcon = Drop(doc, "BEACON", 20)
        beacon.ProfileLocation = "C:\cubes.2024\sales.prf"
        Assert.Equal("C:\cubes.2024\sales.cb4", beacon.GetCubeFilename())
    End Sub

    ' Two files of one name with different extensions both show in the folder's list and table.
    <Fact>
    Public Sub FolderListingShowsFilesThatShareAName()
        File.WriteAllText(Path.Combine(m_Dir, "a.txt"), "")
        File.WriteAllText(Path.Combine(m_Dir, "a.doc"), "")
        Dim dirs As New XDoc.ValtaTecDirectory
        Dim folder As XDoc.ValtaTecDirectoryNode = dirs.GetDirectoryTreeNodesAndFiles(m_Dir)
        Using list As New ListView
            dirs.LoadListViewFromBSN(list, folder, "WORLD")
            Assert.Equal({"a.doc", "a.txt"}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        End Using
        Assert.Equal(2, dirs.LoadDataTableFromBSN(folder, "WORLD").Rows.Count)
    End Sub

    ' Copying from a folder that is not there fails instead of copying nothing.
    <Fact>
    Public Sub CopyFilesFromAMissingFolderFails()
        Dim dirs As New XDoc.ValtaTecDirectory
        Dim missing As String = Path.Combine(m_Dir, "missing")
        Assert.Throws(Of DirectoryNotFoundException)(Sub() dirs.CopyFiles(missing, m_Dir, missing, m_Dir))
    End Sub

    ' The code store's formatter keeps the depth after an If with its action after Then.
    <Fact>
    Public Sub FormatterKeepsDepthAfterASingleLineIf()
        Dim pc As New XDoc.ValteTia.CylaVo
        pc.TextIn = String.Join(vbLf, "Public Sub A()", "If x Then y = 1", "z = 2", "End Sub")
        pc.PrettyCode()
        Assert.Equal(String.Join(vbLf, "Public Sub A()", vbTab & "If x Then y = 1", vbTab & "z = 2", "End Sub") & vbLf,
                     pc.TextOut.ToString)
    End Sub

    <Fact>
    Public Sub OracleLoaderOptionsWrittenAheadOfLoadData()
        Dim doc As XDocument = NewDesign()
        Dim ora As ORCLCRObjectIcon = Drop(doc, "ORCL", 20)
        ora.OPTIONS = "OPTIONS (DIRECT=TRUE)"
        Dim lines As ArrayList = ora.BuildControlFileHeader()
        Assert.Equal("tc.Write(""OPTIONS (DIRECT=TRUE)"")", lines(0))
    End Sub

    <Fact>
    Public Sub CacheSelectionAndNoteSkinChoicesKeptThroughABinarySave()
        Dim cache As New CacheObject
        cache.CacheWizardType = CacheWizardTypes.Custom
        Dim sel As New SAPSelectionParameter("MATNR", False, "C", SAPSelectionParameter.SAPSelectionParameterSigns.Exclude, SAPSelectionParameter.SAPSelectionParameterOperators.Between, "1", "9")
        Dim f As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim back() As Object
        Using m As New MemoryStream
            f.Serialize(m, New Object() {cache, sel, New StickyNotes.Controls.xmlStickyNoteObject With {.m_Skin = StickyNotes.Controls.StickyNote.SkinTypes.Sky}})
            m.Position = 0
            back = f.Deserialize(m)
        End Using
        Assert.Equal(CacheWizardTypes.Custom, CType(back(0), CacheObject).CacheWizardType)
        Assert.Equal(SAPSelectionParameter.SAPSelectionParameterSigns.Exclude, CType(back(1), SAPSelectionParameter).Sign)
        Assert.Equal(SAPSelectionParameter.SAPSelectionParameterOperators.Between, CType(back(1), SAPSelectionParameter).Operator)
        Assert.Equal(StickyNotes.Controls.StickyNote.SkinTypes.Sky, CType(back(2), StickyNotes.Controls.xmlStickyNoteObject).m_Skin)
    End Sub

    ' Icons copied through the binary form still show their properties from the context menu.
    <Fact>
    Public Sub LoaderIconsCopiedThroughABinarySaveShowTheirProperties()
        Dim doc As XDocument = NewDesign()
        For Each kind As String In {"ORCL", "TDML", "TDMLSA"}
            Drop(doc, kind, 20)
        Next
        doc.SyncronizeSerializedMembers()
        Dim shown As New List(Of Object)
        AddHandler doc.RefreshProperties, Sub(obj As Object, down As Boolean, name As String) shown.Add(obj)
        Dim canvas As New UserControl
        m_Form.Controls.Add(canvas)
        For Each copy As CRObjectIcon In doc.CRObjectArray.Clone()
            copy.InitializeSerializedMembers()
            copy.SetExternalMembers(doc, canvas, New ImageList, New ImageList)
            copy.AddToParent(copy.Tag)
            CType(canvas.Controls(canvas.Controls.Count - 3), Label).ContextMenuStrip.Items(0).PerformClick()
            Assert.Contains(copy, shown)
        Next
    End Sub

End Class
