Imports LanraTor.LanraTor

Namespace AldaZo
Partial Public Class CRCompiler

#Region "MapDrive"

    ''' <summary>
    ''' The statements that map the network drives of the document's MapDrive icons when the job
    ''' starts (template MapDriveCode, one per icon in CRObjectArray order); empty without any.
    ''' </summary>
    Private Function BuildMapDrivesCode(ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
        Dim sb As New System.Text.StringBuilder
        For Each s As CRObjectIcon In BuildDriveMappingsArray()
            Dim md As MapDriveCRObjectIcon = CType(s, MapDriveCRObjectIcon)
            Dim p As New CRParametersCollection
            p.Add(New CRParameter("ALIAS", s.Alias))
            p.Add(New CRParameter("DRIVELETTER", NotNull(md.DriveLetter).Trim.Replace("""", """""")))
            p.Add(New CRParameter("UNCPATH", NotNull(md.UNCPath).Trim.Replace("""", """""")))
            p.Add(New CRParameter("USERNAME", NotNull(md.Username).Replace("""", """""")))
            p.Add(New CRParameter("PASSWORD", NotNull(md.Password).Replace("""", """""")))
            p.Add(New CRParameter("ONFAILURE", md.OnFailureAction.ToString))
            p.Add(New CRParameter("ONALREADYMAPPED", md.OnDriveAlreadyMapped.ToString))
            pf.Parameters = p
            sb.Append(pf.Replace(cs.ItemData("MapDriveCode").GetCode) & vbCrLf)
            pf.Parameters = Nothing
        Next
        Return sb.ToString
    End Function

    ''' <summary>The call of UnMapDrives (template UNMapDrivesCall); empty without MapDrive icons.</summary>
    Private Function BuildUnMapDrivesCall(ByVal cs As CRCodeItemCollection) As String
        If BuildDriveMappingsArray().Count = 0 Then Return ""
        Return cs.ItemData("UNMapDrivesCall").GetCode & vbCrLf
    End Function

    ''' <summary>
    ''' The job class's UnMapDrives method (UNMapDrivesHeader, one UNMapDriveCode per MapDrive
    ''' icon, UNMapDrivesFooter); empty when the document maps no drive.
    ''' </summary>
    Private Function BuildUnMapDrivesCode(ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
        Dim Drives As CRCollectionCRObjectIcon = BuildDriveMappingsArray()
        If Drives.Count = 0 Then Return ""
        Dim sb As New System.Text.StringBuilder
        sb.Append(cs.ItemData("UNMapDrivesHeader").GetCode & vbCrLf)
        For Each s As CRObjectIcon In Drives
            Dim p As New CRParametersCollection
            p.Add(New CRParameter("DRIVELETTER", NotNull(CType(s, MapDriveCRObjectIcon).DriveLetter).Trim.Replace("""", """""")))
            pf.Parameters = p
            sb.Append(pf.Replace(cs.ItemData("UNMapDriveCode").GetCode) & vbCrLf)
            pf.Parameters = Nothing
        Next
        sb.Append(cs.ItemData("UNMapDrivesFooter").GetCode & vbCrLf)
        sb.Append(cs.ItemData("visNetworkDriveMappingClass").GetCode & vbCrLf)
        Return sb.ToString
    End Function

#End Region

End Class
End Namespace
