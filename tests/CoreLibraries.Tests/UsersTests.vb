Imports System.Runtime.Serialization.Formatters.Binary
Imports DralaVio.LanraTor

Public Class UsersTests
    Private Shared Function NewStore(ByVal dir As String) As DranoZoFunctions
        Directory.CreateDirectory(dir)
        Return New DranoZoFunctions(Path.Combine(dir, "Users.dat"), Path.Combine(dir, "Roles.dat"), Path.Combine(dir, "UserRoles.dat"))
    End Function

    ' The user data travels to the client inside the connection object, as the server sends it.
    Private Shared Function Travel(ByVal data As CRUsersAndRoleData) As CRUsersAndRoleData
        Dim ms As New MemoryStream
        Dim bf As New BinaryFormatter
        bf.Serialize(ms, data)
        ms.Position = 0
        Return CType(bf.Deserialize(ms), CRUsersAndRoleData)
    End Function

    <Fact>
    Public Sub UserMadeOnServerValidatesInClient()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "crusers_" & Guid.NewGuid.ToString("N"))
        Try
            Dim store As DranoZoFunctions = NewStore(dir)
            Assert.True(store.AddUser("jdoe", "Secret1", False))
            Assert.False(store.AddUser("JDOE", "other", False))
            Assert.True(store.ValidateUser("jdoe", "Secret1"))

            Dim client As CRUsersAndRoleData = Travel(store.GetAllUserAndRoleData())
            Assert.True(client.Users.ValidateUser("jdoe", "Secret1", DranoZoFunctions.eValidateMe))
            Assert.False(client.Users.ValidateUser("jdoe", "secret1", DranoZoFunctions.eValidateMe))
            Assert.False(client.Users.ValidateUser("jdoe", "Secret1", "another key"))
            Assert.False(client.Users.ValidateUser("nobody", "Secret1", DranoZoFunctions.eValidateMe))

            Assert.True(store.ChangeUserPassword("jdoe", "Secret2"))
            Assert.False(store.ValidateUser("jdoe", "Secret1"))
            Assert.True(store.ValidateUser("jdoe", "Secret2"))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub RoleGrantsDesignInItsDomainOnly()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "crusers_" & Guid.NewGuid.ToString("N"))
        Try
            Dim store As DranoZoFunctions = NewStore(dir)
            store.AddUser("jdoe", "pw", False)
            Assert.True(store.AddRole("Design", "Sales"))
            Assert.True(store.AddUserToRole("jdoe", "Design", "Sales"))
            Assert.True(store.IsUserInRole("jdoe", "Design", "Sales"))

            Dim check As New CRSecurityCheck(store.GetRolesForUser("jdoe"))
            Assert.Equal(CRSecurityCheck.SecurityAnswers.CanDesignIn, check.CanUserDesignIn("sales"))
            Assert.Equal(CRSecurityCheck.SecurityAnswers.NO_ACCESS, check.CanUserDesignIn("Finance"))
            Assert.Equal(CRSecurityCheck.SecurityAnswers.NO_ACCESS, check.CanUserJobControlIn("Sales"))
            Assert.Equal(CRSecurityCheck.SecurityAnswers.aOK, check.DoesUserHaveAnyDesignCapability())
            Assert.Equal(CRSecurityCheck.SecurityAnswers.No, check.IsUserAnAdministrator())
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
