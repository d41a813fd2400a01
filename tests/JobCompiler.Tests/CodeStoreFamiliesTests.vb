Imports CRFs.CRStructure
Imports LanraTor.LanraTor
Imports XDoc.AldaZo
Imports EvmeLio.PelroDor.EvmeLio

' Jobs with the icons whose databases can't be had here (Teradata, Netezza, SAP), generated from
' the program's CRCodeStore.xml and compiled by the server's CRCodeDom; an EDI job also runs.
Partial Public Class JobCompilerTests

    Private Function NewDesign(ByVal Name As String) As XDocument
        Directory.CreateDirectory(m_Dir)
        Dim doc As New XDocument()
        doc.DesignName = Name
        Return doc
    End Function

    ' Source -> join -> each output.
    Private Shared Sub Join(ByVal doc As XDocument, ByVal Name As String, ByVal Source As CRObjectIcon, ByVal ParamArray Outputs() As CRObjectIcon)
        Place(Of JoinCRObjectIcon)(doc, Name, CRObjectIcon.DataTypes.Transfomer, CRObjectIcon.IOTypes.Transformer)
        Link(doc, Source.Tag, Name, cLine.cIOTypes.PrimaryInput)
        For Each o As CRObjectIcon In Outputs
            o.ColumnLayout = Layout("Id:Integer:key", "Name:String")
            o.ColumnLayout(0).Code = "Return " & Source.Alias & ".Id"
            o.ColumnLayout(1).Code = "Return " & Source.Alias & ".Name"
            Link(doc, Name, o.Tag, cLine.cIOTypes.Output)
        Next
    End Sub

    Private Function TextSource(ByVal doc As XDocument) As TextCRObjectIcon
        Dim t As TextCRObjectIcon = Place(Of TextCRObjectIcon)(doc, "src", CRObjectIcon.DataTypes.Text, CRObjectIcon.IOTypes.PrimaryInput)
        t.PathAndFilename = Path.Combine(m_Dir, "src.csv")
        t.ColumnLayout = Layout("Id:Integer:key", "Name:String")
        Return t
    End Function

    ' A step before the job, in the given place of the steps (unique across them).
    Private Shared Sub Order(ByVal doc As XDocument, ByVal s As CRObjectIcon, ByVal n As Integer)
        s.SetExternalMembers(doc, Nothing, Nothing, Nothing)
        CObj(s).ExecutionOrder = n
    End Sub

    Private Shared Function Parameter(ByVal Name As String, ByVal Value As String) As SPParameterCollection
        Dim ps As New SPParameterCollection
        Dim p As New SPParameter
        p.ParameterName = Name
        p.ParameterMode = "IN"
        p.ParameterType = "VARCHAR"
        p.ParameterValue = Value
        ps.Add(p)
        Return ps
    End Function

    ' Teradata: a table read and written through the .NET provider, FastLoad and MultiLoad
    ' targets, and before the job a stored procedure and stand-alone FastLoad and MultiLoad steps.
    Private Function TeradataDesign() As XDocument
        Dim doc As XDocument = NewDesign("TeradataJob")
        Dim src As TDDNCRObjectIcon = Place(Of TDDNCRObjectIcon)(doc, "tdsrc", CRObjectIcon.DataTypes.TDDN, CRObjectIcon.IOTypes.PrimaryInput)
        src.SetConnectionInfo("customers", "", "etl", "secret", "sales", "", "127.0.0.1")
        src.ColumnLayout = Layout("Id:Integer:key", "Name:String")
        Dim tdout As TDDNCRObjectIcon = Place(Of TDDNCRObjectIcon)(doc, "tdout", CRObjectIcon.DataTypes.TDDN, CRObjectIcon.IOTypes.Output)
        tdout.SetConnectionInfo("customers_copy", "", "etl", "secret", "sales", "", "127.0.0.1")
        Dim fl As TDFLCRObjectIcon = Place(Of TDFLCRObjectIcon)(doc, "tdfl", CRObjectIcon.DataTypes.TDFL, CRObjectIcon.IOTypes.Output)
        fl.WorkingDirectory = m_Dir
        fl.TableName = "customers_fl"
        Dim ml As TDMLCRObjectIcon = Place(Of TDMLCRObjectIcon)(doc, "tdml", CRObjectIcon.DataTypes.TDML, CRObjectIcon.IOTypes.Output)
        ml.WorkingDirectory = m_Dir
        ml.TableName = "customers_ml"
        Join(doc, "J1", src, tdout, fl, ml)
        Dim sp As TDSPCRObjectIcon = Place(Of TDSPCRObjectIcon)(doc, "tdsp", CRObjectIcon.DataTypes.TDSP, CRObjectIcon.IOTypes.Output)
        sp.ProcedureName = "refresh_customers"
        sp.ParameterValues = Parameter("region", "North")
        sp.PreDML = "DELETE FROM audit WHERE name = 'x'"
        Order(doc, sp, 1)
        Dim fsa As TDFLSACRObjectIcon = Place(Of TDFLSACRObjectIcon)(doc, "tdflsa", CRObjectIcon.DataTypes.TDFLSA, CRObjectIcon.IOTypes.Output)
        fsa.WorkingDirectory = m_Dir
        fsa.TableName = "stage"
        Order(doc, fsa, 2)
        Dim msa As TDMLSACRObjectIcon = Place(Of TDMLSACRObjectIcon)(doc, "tdmlsa", CRObjectIcon.DataTypes.TDMLSA, CRObjectIcon.IOTypes.Output)
        msa.WorkingDirectory = m_Dir
        msa.TableName = "stage"
        Order(doc, msa, 3)
        Return doc
    End Function

    ' Netezza: an nzload target, and before the job a stored procedure and a stand-alone nzload.
    Private Function NetezzaDesign() As XDocument
        Dim doc As XDocument = NewDesign("NetezzaJob")
        Dim nz As NZBULKCRObjectIcon = Place(Of NZBULKCRObjectIcon)(doc, "nzout", CRObjectIcon.DataTypes.NZBULK, CRObjectIcon.IOTypes.Output)
        nz.LoadFilename = Path.Combine(m_Dir, "nz.dat")
        nz.ControlFileName = Path.Combine(m_Dir, "nz.ctl")
        nz.TableName = "customers"
        Join(doc, "J1", TextSource(doc), nz)
        Dim sp As NZSPCRObjectIcon = Place(Of NZSPCRObjectIcon)(doc, "nzsp", CRObjectIcon.DataTypes.NZSP, CRObjectIcon.IOTypes.Output)
        sp.ProcedureName = "refresh_customers"
        sp.ParameterValues = Parameter("region", "North")
        Order(doc, sp, 1)
        Dim sa As NZBULKSACRObjectIcon = Place(Of NZBULKSACRObjectIcon)(doc, "nzsa", CRObjectIcon.DataTypes.NZBULKSA, CRObjectIcon.IOTypes.Output)
        sa.LoadFilename = Path.Combine(m_Dir, "nzsa.dat")
        sa.ControlFileName = Path.Combine(m_Dir, "nzsa.ctl")
        Order(doc, sa, 2)
        Return doc
    End Function

    ' SAP: a function module, a table, a query and a BW cube, each read into a text file.
    Private Function SAPDesign() As XDocument
        Dim doc As XDocument = NewDesign("SAPJob")
        Dim abap As SAPBAPICRObjectIcon = Place(Of SAPBAPICRObjectIcon)(doc, "abap", CRObjectIcon.DataTypes.ABAP, CRObjectIcon.IOTypes.PrimaryInput)
        abap.FunctionName = "Z_CUSTOMERS"
        Dim tbl As SAPTBLCRObjectIcon = Place(Of SAPTBLCRObjectIcon)(doc, "tbl", CRObjectIcon.DataTypes.SAPTBL, CRObjectIcon.IOTypes.PrimaryInput)
        tbl.TableName = "KNA1"
        tbl.WHEREClause = "LAND1 = 'DE'"
        Dim qry As SAPQUERYCRObjectIcon = Place(Of SAPQUERYCRObjectIcon)(doc, "qry", CRObjectIcon.DataTypes.SAPQUERY, CRObjectIcon.IOTypes.PrimaryInput)
        Dim bw As SAPBWCRObjectIcon = Place(Of SAPBWCRObjectIcon)(doc, "bw", CRObjectIcon.DataTypes.SAPBW, CRObjectIcon.IOTypes.PrimaryInput)
        Dim n As Integer = 0
        For Each s As CRObjectIcon In New CRObjectIcon() {abap, tbl, qry, bw}
            s.ColumnLayout = Layout("Id:Integer:key", "Name:String")
            n += 1
            Dim t As TextCRObjectIcon = Place(Of TextCRObjectIcon)(doc, "out" & n, CRObjectIcon.DataTypes.Text, CRObjectIcon.IOTypes.Output)
            t.PathAndFilename = Path.Combine(m_Dir, "out" & n & ".csv")
            Join(doc, "J" & n, s, t)
        Next
        Return doc
    End Function

    Public Shared ReadOnly Property Families() As IEnumerable(Of Object())
        Get
            Return New Object()() {New Object() {"Teradata"}, New Object() {"Netezza"}, New Object() {"SAP"}}
        End Get
    End Property

    <Theory>
    <MemberData(NameOf(Families))>
    Public Sub FamilyDesignCompiles(ByVal Family As String)
        Select Case Family
            Case "Teradata"
                Compile(TeradataDesign(), "TeradataJob")
            Case "Netezza"
                Compile(NetezzaDesign(), "NetezzaJob")
            Case "SAP"
                Compile(SAPDesign(), "SAPJob", {"ERPConnect"})
        End Select
    End Sub

    ' A FastLoad target writes its load file and script, then starts fastload as the code says;
    ' without the tool the load fails and so does the job.
    <Fact>
    Public Sub FastLoadTargetFailsTheJobWhenTheLoadFails()
        Dim doc As XDocument = NewDesign("FastLoadJob")
        File.WriteAllText(Path.Combine(m_Dir, "src.csv"), "7,Ann" & vbLf & "8,Bob" & vbLf)
        Dim fl As TDFLCRObjectIcon = Place(Of TDFLCRObjectIcon)(doc, "tdfl", CRObjectIcon.DataTypes.TDFL, CRObjectIcon.IOTypes.Output)
        fl.WorkingDirectory = m_Dir
        fl.TableName = "customers"
        fl.LoadFile = "customers.txt"
        Join(doc, "J1", TextSource(doc), fl)
        Compile(doc, "FastLoadJob")

        Assert.NotEqual(0, RunJobExe("FastLoadJob"))
        Assert.Equal(New String() {"7|Ann", "8|Bob"}, File.ReadAllLines(Path.Combine(m_Dir, fl.LoadFile)))
        Assert.Contains("BEGIN LOADING customers ", File.ReadAllText(Path.Combine(m_Dir, fl.ControlFile)))
        Assert.Contains("FastLoad tdfl ended with exit code", File.ReadAllText(Path.Combine(m_Dir, "FastLoadJobLog.crf")))
    End Sub

    ' FastLoad and MultiLoad targets left with no working directory write their files in the job's
    ' folder.
    <Fact>
    Public Sub LoadTargetsWithNoWorkingDirectoryUseTheJobFolder()
        Dim doc As XDocument = NewDesign("NoDirJob")
        File.WriteAllText(Path.Combine(m_Dir, "src.csv"), "7,Ann" & vbLf)
        Dim fl As TDFLCRObjectIcon = Place(Of TDFLCRObjectIcon)(doc, "tdfl", CRObjectIcon.DataTypes.TDFL, CRObjectIcon.IOTypes.Output)
        fl.LoadFile = "fl.txt"
        Dim ml As TDMLCRObjectIcon = Place(Of TDMLCRObjectIcon)(doc, "tdml", CRObjectIcon.DataTypes.TDML, CRObjectIcon.IOTypes.Output)
        ml.LoadFile = "ml.txt"
        Join(doc, "J1", TextSource(doc), fl, ml)
        Compile(doc, "NoDirJob")
        RunJobExe("NoDirJob")
        Assert.Equal(New String() {"7|Ann"}, File.ReadAllLines(Path.Combine(m_Dir, "fl.txt")))
        Assert.Equal(New String() {"7|Ann"}, File.ReadAllLines(Path.Combine(m_Dir, "ml.txt")))
    End Sub

    ' An X12-like purchase order (segments end with ~, elements are split by *) converted by its
    ' schema into rows, joined into a text file with the line totals.
    <Fact>
    Public Sub EDIJobConvertsMessageAndWritesRows()
        Dim doc As XDocument = NewDesign("EDIJob")
        File.WriteAllText(Path.Combine(m_Dir, "order.edi"), "ST*850*0001~N1*ST*Ann Smith~IT1*1*5*EA*2.5~IT1*2*3*EA*1.25~N1*ST*Bob~IT1*1*2*EA*10~SE*7*0001~")
        Dim msg As New Message()
        msg.name = "850"
        Dim n1 As New Segment("N1", "N1")
        n1.Elements.Add(New Element("Name", "N102", 2, "Customer", 0, "String", 40, False, False, ""))
        Dim it1 As New Segment("IT1", "IT1")
        it1.Elements.Add(New Element("Line", "IT101", 1, "Line", 0, "Integer", 5, False, False, ""))
        it1.Elements.Add(New Element("Qty", "IT102", 2, "Qty", 0, "Integer", 5, False, False, ""))
        it1.Elements.Add(New Element("Price", "IT104", 4, "Price", 0, "Double", 10, True, False, ""))
        msg.Segments.Add(n1)
        msg.Segments.Add(it1)
        msg.Serialize(Path.Combine(m_Dir, "850.xml"))

        Dim edi As EDICRObjectIcon = Place(Of EDICRObjectIcon)(doc, "po", CRObjectIcon.DataTypes.EDI, CRObjectIcon.IOTypes.PrimaryInput)
        edi.EDIFilePath = Path.Combine(m_Dir, "order.edi")
        edi.EDISchema = Path.Combine(m_Dir, "850.xml")
        edi.TextOutputPath = Path.Combine(m_Dir, "order.txt")
        edi.EDIEOLMarker = EDICRObjectIcon.EDIEOLMarkers.Other
        edi.EDIEOLMarkerOther = AscW("~"c)
        edi.EDIDelimiterType = EDICRObjectIcon.EDIDelimiterTypes.Star
        edi.TextDelimiterType = EDICRObjectIcon.TextDelimiterTypes.Comma
        edi.TextEOLMarker = EDICRObjectIcon.TextEOLMarkers.UNIX
        edi.ColumnLayout = Layout("Customer:String", "Line:Integer", "Qty:Integer", "Price:Double")
        Place(Of JoinCRObjectIcon)(doc, "J1", CRObjectIcon.DataTypes.Transfomer, CRObjectIcon.IOTypes.Transformer)
        Dim lines As TextCRObjectIcon = Place(Of TextCRObjectIcon)(doc, "lines", CRObjectIcon.DataTypes.Text, CRObjectIcon.IOTypes.Output)
        lines.PathAndFilename = Path.Combine(m_Dir, "lines.csv")
        lines.ColumnLayout = Layout("Customer:String", "Line:Integer", "Total:Double")
        lines.ColumnLayout(0).Code = "Return po.Customer"
        lines.ColumnLayout(1).Code = "Return po.Line"
        lines.ColumnLayout(2).Code = "Return po.Qty * po.Price"
        Link(doc, "po", "J1", cLine.cIOTypes.PrimaryInput)
        Link(doc, "J1", "lines", cLine.cIOTypes.Output)

        RunJob(Compile(doc, "EDIJob", {"EvmeLioPelroDorEvmeLio"}), "EDIJob")
        Assert.Equal(New String() {"Ann Smith,1,12.5", "Ann Smith,2,3.75", "Bob,1,20"}, File.ReadAllLines(Path.Combine(m_Dir, "lines.csv")))
    End Sub

    <Fact>
    Public Sub UntickedWriteColumnStaysUntickedAfterTheLayoutIsStoredAndRead()
        Dim f As CRFileStructure = Layout("Id:Integer:key", "Note:String")
        f(1).ShouldWrite = False
        Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        Dim ms As New MemoryStream()
        bf.Serialize(ms, f)
        ms.Position = 0
        Dim back As CRFileStructure = CType(bf.Deserialize(ms), CRFileStructure)
        Assert.True(back(0).ShouldWrite)
        Assert.False(back(1).ShouldWrite)
    End Sub
End Class
