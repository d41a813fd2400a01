Imports PelreTo.PririRia

''' <summary>
''' The stored procedure requests of the designer's procedure steps.
''' </summary>
<Collection("Server")>
Public Class ProcedureCommandTests
    Private ReadOnly S As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        S = fixture
    End Sub

    <Fact>
    Public Sub ProcedureList_UnreachableDatabaseAnswersTheError()
        Using c As New TestClient(S.Port)
            Dim cmd As New CRProcessCommand("ADMIN_REQUESTDB2PROCEDURES", CRProcessCommand.CRCommandState.Send)
            cmd.ObjectToProcess = New CRSimpleMessage("Server=127.0.0.1:50000;Database=SAMPLE")
            c.Conn.Send(cmd)
            Dim reply = c.WaitFor("PROCESSREQUESTDB2PROCEDURES")
            Assert.Equal("PROCESSSERVERERROR", reply.Command)
            Dim er = CType(reply.ObjectToProcess, CRServerError)
            Assert.Contains("No DB2 server answers", er.ErrorMessage)
            Assert.DoesNotContain("Invalid Command", er.ErrorMessage)

            'The server goes on serving
            Dim back = CType(c.Request("FILEIO_READTEXTFILE", New CRSimpleMessage(S.DomainFile("none.txt")), "PROCESSREADTEXTFILE").ObjectToProcess, CRSimpleMessage)
            Assert.StartsWith("ERROR:", back.Message)
        End Using
    End Sub
End Class
