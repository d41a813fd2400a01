Imports CRFs.CRStructure
Imports XDoc.AldaZo

' Designs with the database icons that can't be reached here (SQL Server, Oracle, DB2): the
' code store's templates for them must give a job that the server compiles. Also the MapDrive
' step's failure branch.
Partial Public Class JobCompilerTests

    ' An icon placed and connected to Table; Server is data source, user, password, catalog, server.
    Private Shared Function PlaceDb(Of T As {CRObjectIcon, New})(ByVal doc As XDocument, ByVal a As String, ByVal dt As CRObjectIcon.DataTypes, ByVal io As CRObjectIcon.IOTypes, ByVal Table As String, ByVal Server() As String) As T
        Dim o As Object = Place(Of T)(doc, a, dt, io)
        o.SetConnectionInfo(Table, Server(0), Server(1), Server(2), Server(3), "", Server(4))
        Return o
    End Function

    Private Function FamilyDesign(ByVal Family As String) As XDocument
        Dim doc As New XDocument()
        doc.DesignName = Family & "Job"
        Dim cols As CRFileStructure = Layout("Id:Integer:key", "Name:String", "Born:DateTime")
        Dim src As CRObjectIcon
        Dim outs As New List(Of CRObjectIcon)
        Dim io As CRObjectIcon.IOTypes = CRObjectIcon.IOTypes.Output
        Select Case Family
            Case "MSSQL"
                Dim sv() As String = {"", "sa", "pw", "crm", "127.0.0.1"}
                src = PlaceDb(Of MSSQLCRObjectIcon)(doc, "mssrc", CRObjectIcon.DataTypes.MSSQLBulk, CRObjectIcon.IOTypes.PrimaryInput, "people", sv)
                outs.Add(PlaceDb(Of MSSQLBULKCRObjectIcon)(doc, "msbulk", CRObjectIcon.DataTypes.SQLBULK, io, "people_copy", sv))
                outs.Add(PlaceDb(Of OLEDBCRObjectIcon)(doc, "oleout", CRObjectIcon.DataTypes.OLEDB, io, "people_ole", New String() {"SQLOLEDB.1", "sa", "pw", "crm", "127.0.0.1"}))
                Dim sw As DBSwitcherCRObjectIcon = PlaceDb(Of DBSwitcherCRObjectIcon)(doc, "swout", CRObjectIcon.DataTypes.DBSWITCHER, io, "people_sw", sv)
                sw.DatabaseType = "MSSQL"
                outs.Add(sw)
            Case "ORACLE"
                Dim sv() As String = {"", "scott", "tiger", "", "127.0.0.1:1521/XE"}
                src = PlaceDb(Of ODPNETCRObjectIcon)(doc, "orsrc", CRObjectIcon.DataTypes.ODPNET, CRObjectIcon.IOTypes.PrimaryInput, "PEOPLE", sv)
                Dim ob As ORCLCRObjectIcon = Place(Of ORCLCRObjectIcon)(doc, "orbulk", CRObjectIcon.DataTypes.OraBulk, io)
                ob.Tablename = "PEOPLE_COPY"
                outs.Add(ob)
                outs.Add(PlaceDb(Of ODPNETCRObjectIcon)(doc, "orout", CRObjectIcon.DataTypes.ODPNET, io, "PEOPLE_OUT", sv))
                Dim sw As DBSwitchCRObjectIcon = PlaceDb(Of DBSwitchCRObjectIcon)(doc, "swout", CRObjectIcon.DataTypes.DBSWITCH, io, "PEOPLE_SW", sv)
                sw.DatabaseType = "ODPNET"
                outs.Add(sw)
            Case Else
                Dim sv() As String = {"", "db2inst1", "pw", "SAMPLE", "127.0.0.1:50000"}
                ' A stored procedure that runs before the job.
                PlaceDb(Of DB2SPCRObjectIcon)(doc, "db2sp", CRObjectIcon.DataTypes.DB2PROC, CRObjectIcon.IOTypes.Transformer, "", sv).ProcedureName = "REFRESH_PEOPLE"
                src = PlaceDb(Of DB2CRObjectIcon)(doc, "db2src", CRObjectIcon.DataTypes.DB2DOTNET, CRObjectIcon.IOTypes.PrimaryInput, "PEOPLE", sv)
                Dim bl As DB2BulkCRObjectIcon = PlaceDb(Of DB2BulkCRObjectIcon)(doc, "db2bulk", CRObjectIcon.DataTypes.DB2BULK, io, "PEOPLE_COPY", sv)
                bl.WorkingDirectory = m_Dir
                outs.Add(bl)
                ' The rows' values also become job parameters.
                outs.Add(Place(Of ParamCRObjectIcon)(doc, "params", CRObjectIcon.DataTypes.PARAM, io))
        End Select
        src.ColumnLayout = cols
        Place(Of JoinCRObjectIcon)(doc, "J1", CRObjectIcon.DataTypes.Transfomer, CRObjectIcon.IOTypes.Transformer)
        Link(doc, src.Alias, "J1", cLine.cIOTypes.PrimaryInput)
        For Each o As CRObjectIcon In outs
            ' Added in place: the Oracle loader icon shows its properties form on a new layout.
            For Each c As FileStructure In Layout("Id:Integer:key", "Name:String", "Born:DateTime")
                c.Code = "Return " & src.Alias & "." & c.AliasColumnName
                o.ColumnLayout.Add(c)
            Next
            Link(doc, "J1", o.Alias, cLine.cIOTypes.Output)
        Next
        Return doc
    End Function

    <Theory>
    <InlineData("MSSQL")>
    <InlineData("ORACLE")>
    <InlineData("DB2")>
    Public Sub DatabaseFamilyJobCompiles(ByVal Family As String)
        Directory.CreateDirectory(m_Dir)
        Dim cd As CRCodeDom = Compile(FamilyDesign(Family), Family & "Job")
        Dim errors As String = ""
        For Each e As System.CodeDom.Compiler.CompilerError In cd.Errors
            errors &= e.ErrorNumber & " " & e.ErrorText & " in: " & File.ReadAllLines(Path.Combine(m_Dir, Family & "Job.vb"))(Math.Max(e.Line - 1, 0)) & vbLf
        Next
        Assert.False(cd.Errors.HasErrors, errors)
    End Sub

    ' A DB2 bulk load left with no working directory compiles.
    <Fact>
    Public Sub DB2BulkLoadWithNoWorkingDirectoryCompiles()
        Directory.CreateDirectory(m_Dir)
        Dim doc As XDocument = FamilyDesign("DB2")
        doc.CRObjectArray.OfType(Of DB2BulkCRObjectIcon).Single().WorkingDirectory = ""
        Assert.False(Compile(doc, "DB2Job").Errors.HasErrors)
    End Sub

    ' A drive that can't be mapped (this system has no drive letters) with "continue on" is
    ' logged and the job goes on.
    <Fact>
    Public Sub UnmappableDriveIsLoggedAndTheJobGoesOn()
        Dim doc As XDocument = OrdersDesign("Return True")
        Dim md As MapDriveCRObjectIcon = Place(Of MapDriveCRObjectIcon)(doc, "X", CRObjectIcon.DataTypes.MAPDRIVE, CRObjectIcon.IOTypes.Transformer)
        md.DriveLetter = "X:"
        md.UNCPath = "\\127.0.0.1\share"
        md.OnFailureAction = MapDriveCRObjectIcon.OnFailureActions.ContinueOn
        RunJob(Compile(doc), "OrdersJob")
        Assert.Contains("Unable to map drive X: to \\127.0.0.1\share: this system has no drive letters", File.ReadAllText(Path.Combine(m_Dir, "OrdersJobLog.crf")))
    End Sub

    ' An Oracle table written through the .NET provider whose layout ends in two columns that are
    ' not written: the job's insert binds only the written ones, with no comma left over.
    <Fact>
    Public Sub OracleInsertLeavesOutTrailingUnwrittenColumns()
        Directory.CreateDirectory(m_Dir)
        Dim doc As XDocument = FamilyDesign("ORACLE")
        Dim orout As CRObjectIcon = doc.CRObjectArray.Cast(Of CRObjectIcon).Single(Function(o) o.Alias = "orout")
        For Each c As FileStructure In Layout("Note:String", "Flag:String")
            c.ShouldWrite = False
            orout.ColumnLayout.Add(c)
        Next
        Compile(doc, "ORACLEJob")
        Assert.Contains("Return ""INSERT INTO PEOPLE_OUT (Id, Name, Born ) VALUES( :Id,  :Name,  :Born )""", File.ReadAllText(Path.Combine(m_Dir, "ORACLEJob.vb")))
    End Sub

End Class
