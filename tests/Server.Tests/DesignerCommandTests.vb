Imports PelreTo.PririRia
Imports LanraTor.LanraTor

''' <summary>
''' The requests the designer sends, each answered with the reply command its sender waits for.
''' </summary>
<Collection("Server")>
Public Class DesignerCommandTests
    Private ReadOnly S As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        S = fixture
    End Sub

    <Fact>
    Public Sub AllParameters_JobsThenTheDomainsItDoesNotSet()
        Dim jw As New CRJobWorld("ParamJob", "\", ServerFixture.Domain, S.Root)
        Dim jobParams As New CRParameterFunctions(jw.ParameterFileName, 30)
        jobParams.AddParameter("REGION", "north")
        jobParams.AddParameter("TARGET", "job")
        'The server's folder as the server names it: with a backslash after it
        Dim domainFile As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c) & "\Parameters\" & ServerFixture.Domain & ".xml"
        Dim domainParams As New CRParameterFunctions(domainFile, 30)
        domainParams.AddParameter("TARGET", "domain")
        domainParams.AddParameter("DSN", "pg")
        Try
            Using c As New TestClient(S.Port)
                Dim msg As New CRSimpleMessage(jw.ParameterFileName)
                msg.UDF1 = jw.AppDomainName
                Dim all = CType(c.Request("ADMIN_REQUESTALLPARAMETERS", msg, "PROCESSALLJOBPARAMETERS").ObjectToProcess, CRParametersCollection)
                Assert.Equal({"REGION=north", "TARGET=job", "DSN=pg"}, all.Cast(Of CRParameter).Select(Function(p) p.pName & "=" & p.pValue).ToArray())
            End Using
        Finally
            File.Delete(domainFile)
        End Try
    End Sub

    <Fact>
    Public Sub TextFile_WrittenThenReadBack()
        Dim f As String = S.DomainFile("schema.txt")
        Using c As New TestClient(S.Port)
            Dim msg As New CRSimpleMessage(f)
            msg.UDF1 = "ISA*00~" & vbCrLf & "GS*PO~"
            Assert.Equal("True", CType(c.Request("FILEIO_WRITETEXTFILE", msg, "PROCESSWRITETEXTFILE").ObjectToProcess, CRSimpleMessage).Message)
            Dim back = CType(c.Request("FILEIO_READTEXTFILE", New CRSimpleMessage(f), "PROCESSREADTEXTFILE").ObjectToProcess, CRSimpleMessage)
            Assert.Equal(msg.UDF1, back.Message)
            Dim missing = CType(c.Request("FILEIO_READTEXTFILE", New CRSimpleMessage(f & ".none"), "PROCESSREADTEXTFILE").ObjectToProcess, CRSimpleMessage)
            Assert.StartsWith("ERROR:", missing.Message)
        End Using
    End Sub

    <Fact>
    Public Sub JobDateStamps_SaveTimeAndNotCompiled()
        Dim jw As New CRJobWorld("StampJob", "\", ServerFixture.Domain, S.Root)
        File.WriteAllText(jw.JobDesignFile, "<design/>")
        Using c As New TestClient(S.Port)
            Dim msg As New CRSimpleMessage(jw.JobDesignFile)
            msg.UDF1 = jw.AppDomainName
            Dim stamps = CType(c.Request("FILEIO_GETJOBDATESTAMPS", msg, "PROCESSGETJOBDATESTAMPS").ObjectToProcess, CRSimpleMessage)
            Assert.Equal(File.GetLastWriteTime(jw.JobDesignFile).ToString(), stamps.Message)
            Assert.Equal("", stamps.UDF1)
            Assert.Equal("NotCompiled", stamps.UDF2)
        End Using
    End Sub

    '''<summary>An ODBC connect string for the test's PostgreSQL (CR_TEST_PGSQL).</summary>
    Private Shared Function PostgresOdbc() As String
        Dim pg As New System.Data.Common.DbConnectionStringBuilder()
        pg.ConnectionString = Environment.GetEnvironmentVariable("CR_TEST_PGSQL")
        Return "Driver={PostgreSQL Unicode};Server=" & pg("Server") & ";Port=" & pg("Port") & ";Database=" & pg("Database") & ";Uid=" & pg("User ID") & ";Pwd=" & pg("Password")
    End Function

    <Fact>
    Public Sub NonQuery_RunsOnPostgresThroughOdbc()
        Dim odbc As String = PostgresOdbc()
        Dim table As String = "crtest_nq_" & Guid.NewGuid.ToString("N")
        Using c As New TestClient(S.Port)
            Dim run = Function(sql As String)
                          Dim msg As New CRSimpleMessage(odbc)
                          msg.UDF1 = "ODBC"
                          msg.UDF2 = sql
                          Return CType(c.Request("ADMIN_RUNNONQUERYSQLSTATEMENT", msg, "PROCESSRUNNONQUERYSQLSTATEMENT").ObjectToProcess, CRSimpleMessage)
                      End Function
            Assert.Equal("OK", run("CREATE TABLE " & table & " (id int)").Message)
            Try
                Dim ins = run("INSERT INTO " & table & " VALUES (1), (2)")
                Assert.Equal("OK", ins.Message)
                Assert.Equal("2", ins.UDF1)
                Dim bad = run("INSERT INTO " & table & "_none VALUES (1)")
                Assert.Equal("ERROR", bad.Message)
                Assert.Contains("_none", bad.UDF1)
            Finally
                run("DROP TABLE " & table)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub OdbcTables_ListCatalogSchemaAndName()
        Using c As New TestClient(S.Port)
            Dim tables = CType(c.Request("ADMIN_REQUESTODBCTABLES", PostgresOdbc(), "PROCESSODBCTABLES").ObjectToProcess, DataTable)
            Assert.Contains(tables.Rows.Cast(Of DataRow), Function(r) CStr(r(1)) = "pg_catalog" AndAlso CStr(r(2)) = "pg_class")
        End Using
    End Sub

    <Fact>
    Public Sub DataTable_SelectsFromPostgresThroughOdbc()
        Dim msg As New CRSimpleMessage("DataObject")
        msg.Obj = New GenericDataObject With {.TypeName = "ODBC", .ConnectString = PostgresOdbc(), .SQL = "SELECT n FROM generate_series(1, 3) AS n"}
        Using c As New TestClient(S.Port)
            Dim answer = CType(c.Request("DB_GETDATATABLE", msg, "PROCESSDBDATATABLE").ObjectToProcess, CRSimpleMessage)
            Assert.Equal("OK", answer.Message)
            Assert.Equal({1, 2, 3}, CType(answer.Obj, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("n"))).ToArray())
        End Using
    End Sub
End Class
