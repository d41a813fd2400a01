Imports CRFs.CRStructure
Imports XDoc.AldaZo

' Each editor family opened through the property it edits, as the designer's property grid does.
Public Class PropertyEditorTests

    <Fact>
    Public Sub SignOnEditorWritesUserAndPassword()
        Dim icon As New MSSQLCRObjectIcon
        icon.SignOn = "old"
        Dim result As Object
        Using tm = WhenShown(Of UserPasswordForm)(Sub(f)
                                                      Find(Of TextBox)(f, "txtUserName").Text = "sa"
                                                      Find(Of TextBox)(f, "txtPassword").Text = "secret"
                                                      Find(Of Button)(f, "btnOK").PerformClick()
                                                  End Sub)
            result = EditProperty(icon, "SignOn")
        End Using
        Assert.Equal("sa", result)
        Assert.Equal("secret", icon.Password)
    End Sub

    <Fact>
    Public Sub CacheWizardEnablesCustomCache()
        Dim icon As New MSSQLCRObjectIcon
        icon.Action = MSSQLCRObjectIcon.MSSQLActions.UpdateOrInsertNew
        Dim result As Object
        Using tm = WhenShown(Of CacheWizard)(Sub(f)
                                                 Find(Of CheckBox)(f, "chkEnabled").Checked = True
                                                 Find(Of RadioButton)(f, "optCustom").Checked = True
                                                 Find(Of TextBox)(f, "txtWhereClause").Text = "Id > 10"
                                                 Find(Of Button)(f, "btnOK").PerformClick()
                                             End Sub)
            result = EditProperty(icon, "Cache")
        End Using
        Assert.Equal("Caching Enabled...", result)
        Assert.True(icon.CacheObj.Enabled)
        Assert.Equal(CacheWizardTypes.Custom, icon.CacheObj.CacheWizardType)
        Assert.Equal("Id > 10", icon.CacheObj.WHEREClause)
    End Sub
End Class
