' Holds the client's process-wide state and the routines that turn that state and a job design
' into text for the user. The shared fields (connection, user, licence level, server and temp
' paths, application domains) are plain module variables, so they must be set before the routines
' that read them run. BuildBackupReport and BuildJobDocumentationHTML each build a complete HTML
' page as one string. The job page captures a window screenshot and walks the arrays a CRCompiler
' builds from the design. It calls BuildObjectDocumentation for each object, which in turn calls
' BuildHTMLFileStructure, BlankHTMLTableRow and HtmlText. The rest are small helpers: a
' server-error popup, path and file-name splitters, licence code to text, and an HTTP reachability
' probe.
Imports CRFs.CRStructure
Imports PelreTo.PririRia
Imports XDoc.AldaZo
Imports CalnoRix.CRSmartyPants
Imports DralaVio.LanraTor
Imports CREvaluator.CREvaluate
Imports VIS.VISUtils
Imports System.Net

''' <summary>
''' Because this is a Module, every member below is shared and reachable anywhere in the project
''' without qualification, so these fields act as single process-wide values rather than per-window
''' state.
''' </summary>
Public Module Globals


#Region " Public Const "

  ''' <summary>
  ''' Licence levels kept in ClientCapability, spaced in steps of ten. GetClientCapabilityString
  ''' compares them only by exact value, so their numeric order carries no meaning in this module.
  ''' </summary>
  Public Const ENT_VERSION As Int16 = 10
  Public Const PRO_VERSION As Int16 = 20
  Public Const PERS_VERSION As Int16 = 30
  Public Const TRIAL_VERSION As Int16 = 40
  Public Const EXPIRED_VERSION As Int16 = 50
  Public Const INVALID_VERSION As Int16 = 60
  Public Const HOME_VERSION As Int16 = 70
  ' The serial-key dialog's names for the codes above; a trial key reads as InvalidSerialNumber.
  Public Enum CoreClientCaps As Int16
    ''' <summary>
    ''' Each enum member is defined from the constant above it, so an enum value and its Int16 code
    ''' convert to each other with CType. Changing a constant changes the enum member along with it.
    ''' </summary>
    soltaRixCapEnterprise = ENT_VERSION
    soltaRixCapProfessional = PRO_VERSION
    soltaRixCapPersonal = PERS_VERSION
    soltaRixCapInvalidSerialNumber = TRIAL_VERSION
    soltaRixCapEvalExpired = EXPIRED_VERSION
    soltaRixCapInvalid = INVALID_VERSION
    soltaRixCapHome = HOME_VERSION
  End Enum

  ''' <summary>
  ''' Menu group numbers. Together with the FILE_, VIEW_, BUILD_, SERVER_ and TB_ groups below,
  ''' every value is distinct, so one number names exactly one item; a new item needs a number not
  ''' already taken in these groups.
  ''' </summary>
  Public Const MNU_FILE As Int32 = 0
  Public Const MNU_VIEW As Int32 = 10
  Public Const MNU_BUILD As Int32 = 14
  Public Const MNU_SERVER As Int32 = 20
  Public Const MNU_WINDOW As Int32 = 23
  Public Const MNU_HELP As Int32 = 27

  ''' <summary>
  ''' File items take 1 to 8, directly after MNU_FILE at 0.
  ''' </summary>
  Public Const FILE_NEW As Int32 = 1
  Public Const FILE_OPEN As Int32 = 2
  Public Const FILE_SAVE As Int32 = 3
  Public Const FILE_SAVEAS As Int32 = 4
  Public Const FILE_CLOSE As Int32 = 5
  Public Const FILE_EXPORT As Int32 = 6
  Public Const FILE_IMPORT As Int32 = 7
  Public Const FILE_EXIT As Int32 = 8

  ''' <summary>
  ''' Designer, administer and properties sit in the 11 to 13 block after MNU_VIEW at 10, while job
  ''' control, toolbar and sample data take 29, 33 and 34, outside that block.
  ''' </summary>
  Public Const VIEW_DESIGNER As Int32 = 11
  Public Const VIEW_JOBCONTROL As Int32 = 29
  Public Const VIEW_ADMINISTER As Int32 = 12
  Public Const VIEW_PROPERTIES As Int32 = 13
  Public Const VIEW_TOOLBAR As Int32 = 33
  Public Const VIEW_SAMPLEDATA As Int32 = 34


  ''' <summary>
  ''' Build items 15 to 19 follow MNU_BUILD at 14; references and imports take 30 and 31 instead.
  ''' </summary>
  Public Const BUILD_PRECOMPILE As Int32 = 15
  Public Const BUILD_EXECUTABLE As Int32 = 16
  Public Const BUILD_COMPONENT As Int32 = 17
  Public Const BUILD_SOURCECODE As Int32 = 18
  Public Const BUILD_EXECUTIONPATH As Int32 = 19
  Public Const BUILD_REFERENCES As Int32 = 30
  Public Const BUILD_IMPORTS As Int32 = 31

  ''' <summary>
  ''' Statistics and connect use 21 and 22 after MNU_SERVER at 20; backup report takes 32.
  ''' </summary>
  Public Const SERVER_SERVERSTATISTICS As Int32 = 21
  Public Const SERVER_BACKUPREPORT As Int32 = 32
  Public Const SERVER_CONNECT As Int32 = 22


  ''' <summary>
  ''' Toolbar numbers run from 48 to 66 with 58 left out, so they never collide with the menu
  ''' numbers above.
  ''' </summary>
  Public Const TB_NEW As Int32 = 48
  Public Const TB_OPEN As Int32 = 49
  Public Const TB_SAVE As Int32 = 50
  Public Const TB_ADMINISTRATOR As Int32 = 51
  Public Const TB_JOBCONTROL As Int32 = 52
  Public Const TB_DESIGNER As Int32 = 53
  Public Const TB_LINE As Int32 = 54
  Public Const TB_ZOOM As Int32 = 55
  Public Const TB_GRIDSIZE As Int32 = 56
  Public Const TB_PROPERTIES As Int32 = 57
  Public Const TB_PRECOMPILE As Int32 = 59
  Public Const TB_BUILDEXECUTABLE As Int32 = 60
  Public Const TB_BUILDCOMPONENT As Int32 = 61
  Public Const TB_BUILDSOURCE As Int32 = 62
  Public Const TB_BUILDEXECUTIONPATH As Int32 = 63
  Public Const TB_REFERENCES As Int32 = 64
  Public Const TB_IMPORTS As Int32 = 65
  Public Const TB_VIEWDATA As Int32 = 66



#End Region

  ''' <summary>
  ''' Identity of this client machine, kept as text.
  ''' </summary>
  Public ClientDNSName As String
  Public ClientIPAddress As String

  'Whether this client is connected to a valid server
  Public ValidConnection As Boolean
  ''' <summary>
  ''' ServerIPAddress is printed into the Server row of both the backup report and the job
  ''' documentation, exactly as stored. ServerPort is held as a string rather than a number.
  ''' </summary>
  Public ServerIPAddress As String
  Public ServerPort As String
  Public CurrentUsername As String
  Public CurrentPassword As String
  ''' <summary>
  ''' CurrentServerPath is printed as the Server Path row of the backup report; the temp and cache
  ''' paths beside it are not read by any routine here.
  ''' </summary>
  Public CurrentServerPath As String
  Public CurrentServerTempPath As String
  Public CurrentServerCachePath As String
  Public CurrentServerType As String
  Public CurrentDBBuilderLocation As String
  Public CurrentDBWatermarkLocation As String

  ''' <summary>
  ''' BuildJobDocumentationHTML saves jobscreen.jpg here, and its HTML names the image by bare file
  ''' name, so the page only shows the screenshot when it is saved in this same folder.
  ''' </summary>
  Public ClientTempDirectory As String
  ''' <summary>
  ''' Holds one of the *_VERSION codes. GetClientCapabilityString turns it into display text, and
  ''' any value outside those codes reads as "Invalid".
  ''' </summary>
  Public ClientCapability As Int16
  Public ClientTrialDaysLeft As Int32
  Public ClientSerialNumber As String
  Public ClientSchemes As VISSchemes
  Public ClientActivated As String
  Public ClientShowStartup As Boolean

#Region " User Security "
  ''' <summary>
  ''' Role data for the signed-in user; none of the routines in this module read these three fields.
  ''' </summary>
  Public IsUserAdmin As Boolean
  Public MyUserRoles As DralaVio.LanraTor.CRUsersAndRoleData
  Public MyCurrentRoles As ArrayList
#End Region

  ''' <summary>
  ''' WithEvents at module level lets any procedure in this module handle the connection's events
  ''' through a Handles clause naming MyConnection.
  ''' </summary>
  Public WithEvents MyConnection As SmartConnection

  ''' <summary>
  ''' BuildBackupReport writes one table row per element. An empty array gives no domain rows, while
  ''' an array left as Nothing makes its For Each throw a NullReferenceException.
  ''' </summary>
  Public AppDomains() As LanraTor.LanraTor.CRApplicationDomain

  Public ServerWaitTime As Integer = 600

#Region "Build Server Error Message (obj)"
  ''' <summary>
  ''' Shows a server-side failure to the user in a modal box. Only a CRServerError is reported; any
  ''' other object, including Nothing, is ignored without a message.
  ''' </summary>
  Public Sub BuildServerErrorMessage(ByVal obj As Object)
    Dim sErrorString As String
    Dim sEOL As String

    sEOL = ControlChars.CrLf
    sErrorString = ""

    ' TypeOf on Nothing is False, so a missing error object falls through without showing
    ' anything.
    If TypeOf (obj) Is CRServerError Then
      Dim ServerError As CRServerError
      ServerError = CType(obj, CRServerError)

      ' Str reserves a leading position for the sign, so a non-negative code prints with a space
      ' before it; for example, Str(404) gives " 404" and the line reads "Error Code:  404".
      sErrorString = sErrorString & "Error Code: " & Str(ServerError.ErrorCode) & sEOL
      sErrorString = sErrorString & "Error Message: " & ServerError.ErrorMessage & sEOL
      sErrorString = sErrorString & "From Server Function: " & ServerError.FromServerFunction & sEOL
      sErrorString = sErrorString & "Attempting: " & ServerError.AttemptingWhat & sEOL
      sErrorString = sErrorString & "Other Info: " & ServerError.OtherInfo & sEOL

      ' Five lines, one per field, each ending in CR LF, shown with the critical icon and a fixed
      ' title.
      MsgBox(sErrorString, MsgBoxStyle.Critical, "Error occurred")
    End If
  End Sub
#End Region

#Region "Server Backup Report Functions"
  ''' <summary>
  ''' Builds a standalone HTML page telling an operator which server folders to back up. It reads
  ''' ServerIPAddress, CurrentServerPath and AppDomains as they stand and inserts them into the
  ''' markup without HTML escaping, so those globals must be filled before the call.
  ''' </summary>
  Public Function BuildBackupReport() As String
    Dim sToReturn As String
    Dim sEOL As String
    Dim ap As LanraTor.LanraTor.CRApplicationDomain

    'html start
    sToReturn = "<html>" & sEOL
    sToReturn = sToReturn & "<head>" & sEOL
    sToReturn = sToReturn & "<title>ValtaTec Integration Studio Backup Report</title>" & sEOL
    sToReturn = sToReturn & "<meta http-equiv=""Content-Type"" content=""text/html; charset=iso-8859-1"">" & sEOL
    sToReturn = sToReturn & "</head>" & sEOL
    sToReturn = sToReturn & "" & sEOL
    sToReturn = sToReturn & "<body>" & sEOL

    'Add image to html
    sToReturn = sToReturn & "<p><img src=""visheader.gif"" width=""400"" height=""70""> " & sEOL
    sToReturn = sToReturn & "</p>" & sEOL

    'Add table to html
    sToReturn = sToReturn & "<table width=""80%"" border=""0"">" & sEOL
    sToReturn = sToReturn & "  <tr> " & sEOL
    sToReturn = sToReturn & "    <td colspan=""2""><font size=""5"">Backup Report</font></td>" & sEOL
    sToReturn = sToReturn & "  </tr>" & sEOL

    sToReturn = sToReturn & "  <tr> " & sEOL
    sToReturn = sToReturn & "    <td height=""35"" colspan=""2""><b>Server:</b> " & ServerIPAddress & "</td>" & sEOL
    sToReturn = sToReturn & "  </tr>" & sEOL

    sToReturn = sToReturn & "  <tr> " & sEOL
    sToReturn = sToReturn & "    <td colspan=""2"">Backup the following directories and all sub-directories below " & sEOL
    sToReturn = sToReturn & "      them</td>" & sEOL
    sToReturn = sToReturn & "  </tr>" & sEOL

    sToReturn = sToReturn & "  <tr> " & sEOL
    sToReturn = sToReturn & "    <td>&nbsp;</td>" & sEOL
    sToReturn = sToReturn & "    <td>&nbsp;</td>" & sEOL
    sToReturn = sToReturn & "  </tr>" & sEOL

    'Server directory
    sToReturn = sToReturn & "  <tr> " & sEOL
    sToReturn = sToReturn & "    <td width=""23%""><b>Server Path:</b></td>" & sEOL
    sToReturn = sToReturn & "    <td>" & CurrentServerPath & "</td>" & sEOL
    sToReturn = sToReturn & "  </tr>" & sEOL
    sToReturn = sToReturn & "  <tr> " & sEOL
    sToReturn = sToReturn & "    <td>&nbsp;</td>" & sEOL
    sToReturn = sToReturn & "    <td>&nbsp;</td>" & sEOL
    sToReturn = sToReturn & "  </tr>" & sEOL

    'Application Domains
    sToReturn = sToReturn & "  <tr> " & sEOL
    sToReturn = sToReturn & "    <td><b>Application Domains:</b></td>" & sEOL
    sToReturn = sToReturn & "    <td>&nbsp;</td>" & sEOL
    sToReturn = sToReturn & "  </tr>" & sEOL
    sToReturn = sToReturn & "  <tr> " & sEOL
    sToReturn = sToReturn & "    <td>&nbsp;</td>" & sEOL
    sToReturn = sToReturn & "    <td>&nbsp;</td>" & sEOL
    sToReturn = sToReturn & "  </tr>" & sEOL

    ' Each domain's folder is m_FilePath followed directly by the domain name and a backslash; no
    ' separator is added between them. For example, m_FilePath "D:\srv\domains\" and name "Sales"
    ' give "D:\srv\domains\Sales\", so m_FilePath must already end with a backslash.
    For Each ap In AppDomains
      sToReturn = sToReturn & "  <tr>" & sEOL
      sToReturn = sToReturn & "    <td>" & ap.m_ApplicationDomainName & "</td>" & sEOL
      sToReturn = sToReturn & "    <td>" & ap.m_FilePath & ap.m_ApplicationDomainName & "\" & "</td>" & sEOL
      sToReturn = sToReturn & "  </tr>" & sEOL

    Next

    sToReturn = sToReturn & "</table>" & sEOL
    sToReturn = sToReturn & "<p>&nbsp; </p>" & sEOL

    'html end
    sToReturn = sToReturn & "</body>" & sEOL
    sToReturn = sToReturn & "</html>" & sEOL

    Return sToReturn
  End Function
#End Region


#Region " Build Job Documentation"
  ''' <summary>
  ''' Works in two phases. First it captures the window behind hndl as jobscreen.jpg in
  ''' ClientTempDirectory; a failure there is swallowed. Then it builds the page from pDoc through
  ''' the compiler's arrays. On a failure in the second phase the user sees a message box, and the
  ''' method returns whatever HTML was built up to that point.
  ''' </summary>
  Public Function BuildJobDocumentationHTML(ByVal hndl As IntPtr, ByVal pDoc As XDoc.AldaZo.XDocument) As String
    'Given a Job design, build an html report, and return the html as a string
    Dim sEOL As String
    Dim CRCompiler As CRCompiler
    Dim ToReturn As String
    Dim sFromConnect As String
    Dim SC As ScreenshotGenerator
    Dim bit As System.Drawing.Bitmap
    Dim bit2 As System.Drawing.Bitmap

    sEOL = ControlChars.CrLf
    ' The compiler must hold the document before any Build*Array call below, since every section
    ' of the page is read back through it.
    SC = New ScreenshotGenerator
    CRCompiler = New CRCompiler
    CRCompiler.Document = pDoc

    Try

      ' The capture works from the handle given, so the screenshot shows whatever that window
      ' displays at call time.
      SC.Window = hndl

      bit = SC.Capture
      ' The resized copy is the one saved; the page's img tag fixes the display at 640 by 480 in
      ' any case.
      bit2 = SC.ResizeBitmap640480(bit)

      ' ClientTempDirectory is joined with no separator, so it must end in a backslash. A failed
      ' delete is ignored. Save may then throw, and the outer catch leaves no new image. GDI+ takes
      ' the path as it is (no path mapping under Mono), so the separators are the system's.
      If IO.File.Exists(ClientTempDirectory + "jobscreen.jpg") Then
        Try
          IO.File.Delete(ClientTempDirectory + "jobscreen.jpg")
        Catch ex As Exception
        End Try
      End If
      bit2.Save(ClientTempDirectory.Replace("\"c, IO.Path.DirectorySeparatorChar) + "jobscreen.jpg", Drawing.Imaging.ImageFormat.Jpeg)
    Catch ex As Exception
      'Just catch and don't show an image
    Finally
      ' Runs whether or not the save succeeded; the Nothing tests matter because Capture or the
      ' resize may have thrown before a bitmap was assigned.
      If Not bit Is Nothing Then
        bit.Dispose()
      End If
      bit = Nothing
      If Not bit2 Is Nothing Then
        bit2.Dispose()
      End If
      bit2 = Nothing
      SC = Nothing
    End Try

    ' Everything below is appended to one string in page order, so moving a block moves its
    ' section on the page.
    Try
      ToReturn = "<html>" & sEOL
      ToReturn = ToReturn & "<head>" & sEOL
      ToReturn = ToReturn & "<title>ValtaTec Integration Studio Job Documentation</title>" & sEOL
      ToReturn = ToReturn & "<meta http-equiv=""Content-Type"" content=""text/html; charset=iso-8859-1"">" & _
          sEOL
      ToReturn = ToReturn & "</head>" & sEOL
      ToReturn = ToReturn & "" & sEOL
      ToReturn = ToReturn & "<body>" & sEOL

      'Add image to html
      ToReturn = ToReturn & "<p><img src=""visheader.gif"" width=""400"" height=""70""> " & sEOL
      ToReturn = ToReturn & "</p>" & sEOL

      'Add table to html - Job name
      ToReturn = ToReturn & "<table width=""80%"" border=""0"">" & sEOL
      ToReturn = ToReturn & "  <tr> " & sEOL
      ' The design name is inserted without HtmlText, so a name containing markup characters goes
      ' into the page unescaped.
      ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""5"" face=""Arial, Helvetica, sans-serif"">Job Documentation: " & _
          pDoc.DesignName & "</font></td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL
      ToReturn = ToReturn & "  <tr> " & sEOL
      ToReturn = ToReturn & "    <td height=""35"" colspan=""2""><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">Server: </font>" & _
          ServerIPAddress & "</td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL
      ToReturn = ToReturn & "  <tr> " & sEOL
      ToReturn = ToReturn & "    <td>&nbsp;</td>" & sEOL
      ToReturn = ToReturn & "    <td>&nbsp;</td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL
      ToReturn = ToReturn & "</table>" & sEOL

      ToReturn = ToReturn & "<table width=""80%"" border=""0"">" & sEOL

      Dim AllComments As CRCollectionCRObjectIcon
      Dim CommentObj As CRObjectIcon
      ' When BuildCommentsArray returns Nothing the section keeps its opening and closing table
      ' tags but has no rows.
      AllComments = CRCompiler.BuildCommentsArray
      If AllComments Is Nothing = False Then
        For Each CommentObj In AllComments
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
              CType(CommentObj, CommentCRObjectIcon).Name & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
          ' Trim makes whitespace-only text count as empty, so a comment holding only spaces or
          ' newlines gets no row.
          If CType(CommentObj, CommentCRObjectIcon).Comments.Trim <> "" Then
            ToReturn = ToReturn & "  <tr> " & sEOL
            ' HtmlText runs before the Replace calls so that the inserted br tags are not escaped
            ' themselves. A line feed becomes a line break and a tab becomes four non-breaking
            ' spaces; carriage returns are left in place.
            ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
                HtmlText(CType(CommentObj, CommentCRObjectIcon).Comments).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") & "</font></td>" & sEOL
            ToReturn = ToReturn & "  </tr>" & sEOL
          End If
          If CType(CommentObj, CommentCRObjectIcon).Documentation.Trim <> "" Then
            ToReturn = ToReturn & "  <tr> " & sEOL
            ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
                HtmlText(CType(CommentObj, CommentCRObjectIcon).Documentation).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") & "</font></td>" & sEOL
            ToReturn = ToReturn & "  </tr>" & sEOL
          End If

          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn & "     <td>&nbsp;</td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
        Next
      End If
      ToReturn = ToReturn & "</table>" & sEOL

      'Show Screenshot
      ToReturn = ToReturn & "<table width=""80%"" border=""0"">" & sEOL
      ToReturn = ToReturn & "  <tr> " & sEOL
      ToReturn = ToReturn & "  <td> " & sEOL
      ' The img tag is written whether or not the capture above succeeded, and it relies on
      ' jobscreen.jpg sitting beside the saved page.
      ToReturn = ToReturn & "    <p><img src=""jobscreen.jpg"" width=""640"" height=""480""> " & sEOL
      ToReturn = ToReturn & "  </td> " & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL
      ToReturn = ToReturn & "</table>" & sEOL

      'Read through the array and pick up on the xform objects
      Dim JoinsArray As CRCollectionCRObjectIcon
      Dim JoinObj As JoinCRObjectIcon
      Dim cn As Connections
      Dim sFrom As String
      Dim FromCRObj As CRObjectIcon
      Dim OutputObjColl As CRCollectionCRObjectIcon
      Dim ReferenceObjColl As CRCollectionCRObjectIcon
      Dim fs As FileStructure
      Dim KeyObjColl As CRCollectionCRObjectIcon

      ' For Each casts each element to JoinCRObjectIcon, so an element of another type throws
      ' InvalidCastException and ends in the Catch at the bottom of this method.
      JoinsArray = CRCompiler.BuildXFORMArray
      For Each JoinObj In JoinsArray

        ' The three lists are rebuilt for each join, so objects linked to one join never appear
        ' under the next one.
        ReferenceObjColl = Nothing
        ReferenceObjColl = New CRCollectionCRObjectIcon

        OutputObjColl = Nothing
        OutputObjColl = New CRCollectionCRObjectIcon

        KeyObjColl = Nothing
        KeyObjColl = New CRCollectionCRObjectIcon

        ' Every connection in the document is scanned once per join, so the work grows with joins
        ' times connections.
        For Each cn In pDoc.ConnectionArray
          ' A connection belongs to this join when either end carries the join's Tag; sFrom then
          ' receives the key at the other end, which is the object to list.
          If (cn.FromCRObject = JoinObj.Tag) Or (cn.ToCRObject = JoinObj.Tag) Then
            If cn.FromCRObject = JoinObj.Tag Then
              sFrom = cn.ToCRObject
            End If
            If cn.ToCRObject = JoinObj.Tag Then
              sFrom = cn.FromCRObject
            End If
            FromCRObj = Nothing
            ' The object is looked up by key in the document's object array. A key with no entry
            ' gives Nothing and the connection is skipped.
            FromCRObj = CType(pDoc.CRObjectArray.ItemData(sFrom), CRObjectIcon)

            If Not FromCRObj Is Nothing Then
              ' Classification uses the connection's IO type rather than its direction: Output
              ' goes to the output list, PrimaryInput to the input list and Reference to the
              ' reference list. Any other IO type is left out of the page.
              Select Case cn.IOType
                Case cLine.cIOTypes.Output
                  'Add this to the output list
                  OutputObjColl.Add(FromCRObj)
                Case cLine.cIOTypes.PrimaryInput
                  'Add this to the input list
                  KeyObjColl.Add(FromCRObj)
                Case cLine.cIOTypes.Reference
                  'Add this to the reference list
                  ReferenceObjColl.Add(FromCRObj)
              End Select
            End If
          End If

        Next

        ToReturn = ToReturn & "<table width=""80%"" border=""0"">" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ' Heading in the form "Mappings: Name [Alias]", one per join.
        ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""5"" face=""Arial, Helvetica, sans-serif"">Mappings: " & _
            JoinObj.Name & " [" & JoinObj.Alias & "] " & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL

        ' One block per output object, listing how each of its columns is filled.
        For Each FromCRObj In OutputObjColl
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
              "Output object: " & FromCRObj.Name & " [" & FromCRObj.Alias & "]" & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL

          For Each fs In FromCRObj.ColumnLayout
            ToReturn = ToReturn & "  <tr> " & sEOL
            ' Left cell is the column's code expression, escaped; the right cell names the target.
            ' For example, code "src.Name" with output alias "out" and column alias "FullName"
            ' gives a row reading "src.Name" then "--> out.FullName".
            ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
                HtmlText(fs.Code).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") & "</font></td>" & sEOL
            ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
                "--> " & FromCRObj.Alias & "." & fs.AliasColumnName & "</font></td>" & sEOL
            ToReturn = ToReturn & "  </tr>" & sEOL
          Next
          ToReturn = ToReturn & BlankHTMLTableRow()
        Next
        ToReturn = ToReturn & "</table>"

        ToReturn = ToReturn & BlankHTMLTableRow()

        ToReturn = ToReturn & "<table width=""80%"" border=""0"">" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
            "Object Documentation: " & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL

        'Input documentation
        For Each FromCRObj In KeyObjColl
          ToReturn = ToReturn & BuildObjectDocumentation("Input", FromCRObj)
        Next
        ToReturn = ToReturn & BlankHTMLTableRow()

        For Each FromCRObj In ReferenceObjColl
          ToReturn = ToReturn & BuildObjectDocumentation("Reference", FromCRObj)
        Next
        ToReturn = ToReturn & BlankHTMLTableRow()

        For Each FromCRObj In OutputObjColl
          ToReturn = ToReturn & BuildObjectDocumentation("Output", FromCRObj)
        Next
        ToReturn = ToReturn & BlankHTMLTableRow()
        ToReturn = ToReturn & "</table>"

        ' The Nothing test has to come first, because Trim on a Nothing string throws a
        ' NullReferenceException.
        If JoinObj.InternalPreJoinCode Is Nothing = False Then
          If JoinObj.InternalPreJoinCode.Trim <> "" Then

            ToReturn = ToReturn & "<table width=""80%"" border=""0"">" & sEOL
            ToReturn = ToReturn & "  <tr> " & sEOL
            ToReturn = ToReturn & "    <td><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
                "Pre-Join Code: " & "</font></td>" & sEOL
            ToReturn = ToReturn & "  </tr>" & sEOL
            ToReturn = ToReturn & "  <tr> " & sEOL
            ToReturn = ToReturn & "    <td><font color=""#000000"" size=""1"" face=""Courier New, Courier, mono"">" & _
                HtmlText(JoinObj.InternalPreJoinCode).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") & "</font></td>" & sEOL
            ToReturn = ToReturn & "  </tr>" & sEOL
            ToReturn = ToReturn & "</table>"
          End If
        End If

        ' Same pattern as the pre-join block above: a title row and a monospace code row, shown
        ' only when the code is non-blank.
        If JoinObj.InternalPostJoinCode Is Nothing = False Then
          If JoinObj.InternalPostJoinCode.Trim <> "" Then

            ToReturn = ToReturn & "<table width=""80%"" border=""0"">" & sEOL
            ToReturn = ToReturn & "  <tr> " & sEOL
            ToReturn = ToReturn & "    <td><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
                "Post-Join Code: " & "</font></td>" & sEOL
            ToReturn = ToReturn & "  </tr>" & sEOL
            ToReturn = ToReturn & "  <tr> " & sEOL
            ToReturn = ToReturn & "    <td><font color=""#000000"" size=""1"" face=""Courier New, Courier, mono"">" & _
                HtmlText(JoinObj.InternalPostJoinCode).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") & "</font></td>" & sEOL
            ToReturn = ToReturn & "  </tr>" & sEOL
            ToReturn = ToReturn & "</table>"
          End If

        End If


      Next
      Dim BatchArray As CRCollectionCRObjectIcon
      Dim BatchArrayOut As CRCollectionCRObjectIcon


      ' Batch objects are fetched by the two keys "JobStarts" and "JobFinished"; they are listed
      ' in that order below.
      BatchArray = CRCompiler.BuildBatchArray("JobStarts")
      BatchArrayOut = CRCompiler.BuildBatchArray("JobFinished")
      ' The heading appears only when both collections exist and at least one of them has items.
      ' The loops below run on their own, so a collection returned as Nothing makes its For Each
      ' throw and ends in the Catch.
      If BatchArray Is Nothing = False AndAlso BatchArrayOut Is Nothing = False AndAlso _
          ((BatchArray.Count > 0) Or (BatchArrayOut.Count > 0)) Then
        ToReturn = ToReturn & "<table width=""80%"" border=""0"">" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""5"" face=""Arial, Helvetica, sans-serif"">" & _
            "Batch Objects: " & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      'Show SubBatch
      For Each FromCRObj In BatchArray
        ToReturn = ToReturn & BuildObjectDocumentation("", FromCRObj)
        ToReturn = ToReturn & BlankHTMLTableRow()
      Next

      'Show SubBatch
      For Each FromCRObj In BatchArrayOut
        ToReturn = ToReturn & BuildObjectDocumentation("", FromCRObj)
        ToReturn = ToReturn & BlankHTMLTableRow()
      Next
      ToReturn = ToReturn & "</table>"

      Dim ExecArray As CRCollectionCRObjectIcon
      Dim ExecArrayOut As CRCollectionCRObjectIcon

      ' Execution objects are fetched by "BeforeJob" and "AfterJob" and follow the same heading
      ' rule as the batch objects.
      ExecArray = CRCompiler.BuildExecsArray("BeforeJob")
      ExecArrayOut = CRCompiler.BuildExecsArray("AfterJob")

      If ExecArray Is Nothing = False AndAlso ExecArrayOut Is Nothing = False AndAlso _
          ((ExecArray.Count > 0) Or (ExecArrayOut.Count > 0)) Then
        ToReturn = ToReturn & "<table width=""80%"" border=""0"">" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""5"" face=""Arial, Helvetica, sans-serif"">" & _
            "Execution Objects: " & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      'Show SubBatch
      For Each FromCRObj In ExecArray
        ToReturn = ToReturn & BuildObjectDocumentation("", FromCRObj)
        ToReturn = ToReturn & BlankHTMLTableRow()
      Next

      'Show SubBatch
      For Each FromCRObj In ExecArrayOut
        ToReturn = ToReturn & BuildObjectDocumentation("", FromCRObj)
        ToReturn = ToReturn & BlankHTMLTableRow()
      Next
      ToReturn = ToReturn & "</table>"

      ' Global variable declarations are shown in a small monospace font, only when present and
      ' non-blank.
      If pDoc.GlobalVarCode Is Nothing = False Then
        If pDoc.GlobalVarCode.Trim <> "" Then

          ToReturn = ToReturn & "<table width=""80%"" border=""0"">" & sEOL
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
              "Global Variables: " & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""1"" face=""Courier New, Courier, mono"">" & _
              HtmlText(pDoc.GlobalVarCode).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
          ToReturn = ToReturn & "</table>"
        End If
      End If
      ' GlobalNewCode is listed under "Constructor Code", using the same non-blank test as the
      ' other code blocks.
      If pDoc.GlobalNewCode Is Nothing = False Then
        If pDoc.GlobalNewCode.Trim <> "" Then

          ToReturn = ToReturn & "<table width=""80%"" border=""0"">" & sEOL
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
              "Constructor Code: " & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""1"" face=""Courier New, Courier, mono"">" & _
              HtmlText(pDoc.GlobalNewCode).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
          ToReturn = ToReturn & "</table>"
        End If
      End If

      'Show PreJob and PostJob remote code

      If pDoc.InternalPreJobCode Is Nothing = False Then
        ' Pre-job and post-job code close the page, shown under the same null-then-blank test.
        If pDoc.InternalPreJobCode.Trim <> "" Then

          ToReturn = ToReturn & "<table width=""80%"" border=""0"">" & sEOL
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
              "Pre-Job Code: " & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""1"" face=""Courier New, Courier, mono"">" & _
              HtmlText(pDoc.InternalPreJobCode).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
          ToReturn = ToReturn & "</table>"
        End If
      End If

      If pDoc.InternalPostJobCode Is Nothing = False Then
        If pDoc.InternalPostJobCode.Trim <> "" Then

          ToReturn = ToReturn & "<table width=""80%"" border=""0"">" & sEOL
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
              "Post-Job Code: " & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""1"" face=""Courier New, Courier, mono"">" & _
              HtmlText(pDoc.InternalPostJobCode).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
          ToReturn = ToReturn & "</table>"
        End If
      End If

      'html end
      ToReturn = ToReturn & "<p>&nbsp; </p>" & sEOL
      ToReturn = ToReturn & "</body>" & sEOL
      ToReturn = ToReturn & "</html>" & sEOL

    Catch ex As Exception
      ' The message joins the exception text, the inner exception text in square brackets and the
      ' stack trace, each separated by CR LF. ToReturn keeps what was built so far and is returned
      ' below.
      If Not ex Is Nothing Then
        sFromConnect = ex.Message
        If Not ex.InnerException Is Nothing Then
          sFromConnect = sFromConnect & sEOL & " [" & ex.InnerException.Message & "]"
        End If
        If Not ex.StackTrace Is Nothing Then
          sFromConnect = sFromConnect & sEOL & sEOL & ex.StackTrace
        End If
      End If
      MsgBox(sFromConnect, MsgBoxStyle.Exclamation, "Error")
    End Try

    ' On success this is the complete page; after a caught failure it is the part built before the
    ' exception.
    Return ToReturn
  End Function

  ''' <summary>
  ''' Returns table rows only, with no table tags of its own, so the caller must wrap the result in
  ''' a two-column table. The DataType of s chooses which blocks are written, and a type matched by
  ''' no block yields just the heading and a spacer row. ObjectType is both printed in the heading
  ''' and tested for "Input" and "Output".
  ''' </summary>
  Private Function BuildObjectDocumentation(ByVal ObjectType As String, ByVal s As CRObjectIcon) As String
    Dim sEOL As String
    Dim ToReturn As String
    Dim objDBSwitch As Object
    Dim Data_Source As String
    Dim Other As String
    Dim Server As String
    Dim Catalog As String
    Dim TableName As String
    Dim UId As String
    Dim Password As String

    sEOL = ControlChars.CrLf

    ToReturn = ""

    ToReturn = ToReturn & "  <tr> " & sEOL
    ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""4"" face=""Arial, Helvetica, sans-serif"">" & _
        ObjectType & " Object: " & s.Name & " [" & s.Alias & "]" & "</font></td>" & sEOL
    ToReturn = ToReturn & "  </tr>" & sEOL

    ' Storing the object in an Object variable makes every member access on objDBSwitch late
    ' bound, resolved at run time against the object's actual type. A member that type lacks
    ' throws MissingMemberException at that line.
    objDBSwitch = Convert.ChangeType(s, s.GetType)

    ' These data types share one database block; Text, PERFBOOK, BATCHJOB, BATCH, PrePostJob and
    ' FTP each have their own block further down.
    If ((s.DataType = CRObjectIcon.DataTypes.ACCESS) _
    Or (s.DataType = CRObjectIcon.DataTypes.DB2DOTNET) _
    Or (s.DataType = CRObjectIcon.DataTypes.MSSQLBulk) _
    Or (s.DataType = CRObjectIcon.DataTypes.OLEDB) _
    Or (s.DataType = CRObjectIcon.DataTypes.OraBulk) _
    Or (s.DataType = CRObjectIcon.DataTypes.ODBC) _
    Or (s.DataType = CRObjectIcon.DataTypes.DBSWITCH) _
    Or (s.DataType = CRObjectIcon.DataTypes.ODPNET) _
    Or (s.DataType = CRObjectIcon.DataTypes.MSSQLBulk) _
    Or (s.DataType = CRObjectIcon.DataTypes.SQLBULK)) Then
      ' Comments open the block when non-blank, followed by a spacer row.
      If objDBSwitch.Comments.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
            "Comments" & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn + "    <td colspan=""2""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            HtmlText(objDBSwitch.Comments).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL

        ToReturn = ToReturn & BlankHTMLTableRow()
      End If

      ' The seven locals receive their values only through this call. The rows below print them,
      ' and each blank value leaves its row out; Password is fetched but never written to the
      ' page.
      objDBSwitch.GetConnectionInfo(TableName, Data_Source, UId, Password, Catalog, Other, Server)


      ' DBSWITCH shows its own connect string and database type in place of the data source,
      ' server, catalog and user rows used by the other database types.
      If s.DataType = CRObjectIcon.DataTypes.DBSWITCH Then
        If CType(objDBSwitch, DBSwitchCRObjectIcon).ConnectString.Trim <> "" Then
          ToReturn = ToReturn & "  <tr> "
          ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">ConnectString:</font></td>" & sEOL
          ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              CType(objDBSwitch, DBSwitchCRObjectIcon).ConnectString.Trim & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
        End If
        ' DatabaseType is compared without Trim, so a value of spaces alone still gets a row.
        If CType(objDBSwitch, DBSwitchCRObjectIcon).DatabaseType <> "" Then
          ToReturn = ToReturn & "  <tr> "
          ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">DatabaseType:</font></td>" & sEOL
          ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              CType(objDBSwitch, DBSwitchCRObjectIcon).DatabaseType & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
        End If
        If TableName.Trim <> "" Then
          ToReturn = ToReturn & "  <tr> "
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Table Name:</font></td>" & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              TableName & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
        End If
        ToReturn = ToReturn & "  <tr> "
        ' PreLoadKeysIntoMemory is written even when False, printed through ToString as "True" or
        ' "False".
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">PreLoadKeysIntoMemory:</font></td>" & sEOL
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            CType(objDBSwitch, DBSwitchCRObjectIcon).PreLoadKeysIntoMemory.ToString & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL

      Else
        'ODP.NET setting: PreLoadKeysIntoMemory 
        If s.DataType = CRObjectIcon.DataTypes.ODPNET Then
          ' Of the non-DBSWITCH types, only ODP.NET shows this flag.
          ToReturn = ToReturn & "  <tr> "
          ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">PreLoadKeysIntoMemory:</font></td>" & sEOL
          ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              CType(objDBSwitch, ODPNETCRObjectIcon).PreLoadKeysIntoMemory.ToString & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
        End If

        ' Each connection value gets a row only when non-blank, in the order data source, other
        ' parameters, server, catalog, table and user name.
        If Data_Source.Trim <> "" Then
          ToReturn = ToReturn & "  <tr> "
          ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Data Source:</font></td>" & sEOL
          ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              Data_Source & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
        End If
        If Other.Trim <> "" Then
          ToReturn = ToReturn & "  <tr> "
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Other Params:</font></td>" & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              Other & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
        End If
        If Server.Trim <> "" Then
          ToReturn = ToReturn & "  <tr> "
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Server:</font></td>" & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              Server & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
        End If
        If Catalog.Trim <> "" Then
          ToReturn = ToReturn & "  <tr> "
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Catalog:</font></td>" & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              Catalog & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
        End If
        If TableName.Trim <> "" Then
          ToReturn = ToReturn & "  <tr> "
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Table Name:</font></td>" & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              TableName & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
        End If
        If UId.Trim <> "" Then
          ToReturn = ToReturn & "  <tr> "
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">User Name:</font></td>" & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              UId & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
        End If
      End If


      ' Output objects also show their action. Unless they are SQLBULK, they show rows per
      ' transaction and any create-table statement as well.
      If ObjectType = "Output" Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Action: </font></td>" & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            objDBSwitch.Action.ToString & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        If s.DataType <> CRObjectIcon.DataTypes.SQLBULK Then
          ToReturn = ToReturn & "  <tr> "
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">RowsPerTransaction: </font></td>" & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              objDBSwitch.RowsPerTransaction & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr></font>" & sEOL

          ToReturn = ToReturn & BlankHTMLTableRow()
          ' This test does not guard the earlier lines, which already read objDBSwitch members.
          If Not objDBSwitch Is Nothing Then
            If objDBSwitch.CreateTable Is Nothing = False Then
              If objDBSwitch.CreateTable.Trim <> "" Then
                ToReturn = ToReturn & "  <tr> "
                ToReturn = ToReturn & "    <td><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
                    "Create Table Statement: " & "</font></td>" & sEOL
                ' The create statement is inserted without the line-break and tab conversion
                ' used for the other code blocks.
                ToReturn = ToReturn + "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
                    HtmlText(objDBSwitch.CreateTable) + "</font></td>" + sEOL
                ToReturn = ToReturn & "  </tr>" & sEOL
                ToReturn = ToReturn & BlankHTMLTableRow()
              End If
            End If
          End If
        End If
      End If

      ' The select statement is escaped but its line breaks are not converted, and HTML collapses
      ' whitespace, so a multi-line select renders as one line.
      If ObjectType = "Input" Then
        If s.DataType <> CRObjectIcon.DataTypes.SQLBULK Then
          Dim sSQLSelect As String
          sSQLSelect = objDBSwitch.SQLSelect
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              HtmlText(sSQLSelect) & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
          ToReturn = ToReturn & BlankHTMLTableRow()
        End If
      End If

      ' Pre-DML and post-DML code are shown for every database type except SQLBULK, whatever the
      ' label.
      If s.DataType <> CRObjectIcon.DataTypes.SQLBULK Then
        If objDBSwitch.PreDML.Trim <> "" Then
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
              "Pre-DML Code" & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn + "    <td colspan=""2""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
              HtmlText(objDBSwitch.PreDML).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") + "</font></td>" + sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
          ToReturn = ToReturn & BlankHTMLTableRow()
        End If
        If objDBSwitch.PostDML.Trim <> "" Then
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
              "Post-DML Code" & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn + "    <td colspan=""2""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
              HtmlText(objDBSwitch.PostDML).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") + "</font></td>" + sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
          ToReturn = ToReturn & BlankHTMLTableRow()
        End If
      End If

      ' SQLBULK lists its bulk-insert settings in a fixed order. Rows joined with + depend on the
      ' late-bound value being a String, since + with a numeric operand tries to add rather than
      ' join; the rows joined with & always join.
      If s.DataType = CRObjectIcon.DataTypes.SQLBULK Then


        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            "LocalDataFile: " & "</font></td>" & sEOL
        ToReturn = ToReturn + "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.LocalDataFile + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            "BulkInsertDataFile: " & "</font></td>" & sEOL
        ToReturn = ToReturn + "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.BulkInsertDataFile + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            "BATCHSIZE: " & "</font></td>" & sEOL
        ToReturn = ToReturn + "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.BATCHSIZE + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            "CHECK_CONSTRAINTS: " & "</font></td>" & sEOL
        ' Non-string settings go through ToString, so a Boolean prints as "True" or "False".
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            objDBSwitch.CHECK_CONSTRAINTS.ToString & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            "CODEPAGE: " & "</font></td>" & sEOL
        ToReturn = ToReturn + "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.CODEPAGE + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            "FIELDTERMINATOR: " & "</font></td>" & sEOL
        ToReturn = ToReturn + "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.FIELDTERMINATOR + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            "KEEPIDENTITY: " & "</font></td>" & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            objDBSwitch.KEEPIDENTITY.ToString & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            "KEEPNULLS: " & "</font></td>" & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            objDBSwitch.KEEPNULLS.ToString & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            "MAXERRORS: " & "</font></td>" & sEOL
        ToReturn = ToReturn + "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.MAXERRORS + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            "ROWS_PER_BATCH: " & "</font></td>" & sEOL
        ToReturn = ToReturn + "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.ROWS_PER_BATCH + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            "ROWTERMINATOR: " & "</font></td>" & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            objDBSwitch.ROWTERMINATOR.ToString & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            "TABLOCK: " & "</font></td>" & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            objDBSwitch.TABLOCK.ToString & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & BlankHTMLTableRow()


        ' FTP settings appear only when an FTP object is attached. They show whether FTP runs, the
        ' server, the user name and the server path.
        If objDBSwitch.FTPObject Is Nothing = False Then
          Dim ftpInfo As SimpleFTPInfo
          'Show the ftp object...show the FTP information
          ftpInfo = objDBSwitch.FTPObject
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              "FTP File: " & "</font></td>" & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              ftpInfo.DoFTP.ToString & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              "FTP Server: " & "</font></td>" & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              ftpInfo.FTPServer & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              "FTP Username: " & "</font></td>" & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              ftpInfo.FTPUsername & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
          ToReturn = ToReturn & "  <tr> " & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              "FTP Server Path: " & "</font></td>" & sEOL
          ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
              ftpInfo.FTPServerPath & "</font></td>" & sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL

        End If

      End If

      ' The column layout table is nested inside one cell that spans both columns of the caller's
      ' table.
      ToReturn = ToReturn & BlankHTMLTableRow()
      'Create a table showing the file structure
      ToReturn = ToReturn & "  <tr> " & sEOL
      ToReturn = ToReturn & "    <td colspan=""2"">" & sEOL
      ToReturn = ToReturn + BuildHTMLFileStructure(s.ColumnLayout)
      ToReturn = ToReturn & "    </td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL
    End If

    ' Text objects show action, file name, path, layout and delimiter settings, then the column
    ' layout table.
    If s.DataType = CRObjectIcon.DataTypes.Text Then
      If objDBSwitch.Comments.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
            "Comments" & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn + "    <td colspan=""2""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            HtmlText(objDBSwitch.Comments).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & BlankHTMLTableRow()
      End If

      'Write the action
      ToReturn = ToReturn & "  <tr> "
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Action:</font></td>" & sEOL
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
          objDBSwitch.Action.ToString & "</font></td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL

      ' Filename and Path are tested for Nothing before Trim, so a missing value skips the row
      ' instead of throwing.
      If Not objDBSwitch.Filename Is Nothing Then
        If objDBSwitch.Filename.Trim <> "" Then
          ToReturn = ToReturn & "  <tr> "
          ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Filename:</font></td>" & sEOL
          ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
              objDBSwitch.Filename + "</font></td>" + sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
        End If
      End If

      If Not objDBSwitch.Path Is Nothing Then
        If objDBSwitch.Path.Trim <> "" Then
          ToReturn = ToReturn & "  <tr> "
          ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Path:</font></td>" & sEOL
          ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
              objDBSwitch.Path + "</font></td>" + sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
        End If
      End If

      ToReturn = ToReturn & "  <tr> "
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Layout Type:</font></td>" & sEOL
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
          objDBSwitch.LayoutType.ToString & "</font></td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL

      ToReturn = ToReturn & "  <tr> "
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Delimiter Type:</font></td>" & sEOL
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
          objDBSwitch.DelimiterType.ToString & "</font></td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL

      ' Enum ToString gives the member's name, so this matches only a member named Other; renaming
      ' that member would hide the custom delimiter row.
      If objDBSwitch.DelimiterType.ToString = "Other" Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Delimiter:</font></td>" & sEOL
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            objDBSwitch.DelimiterTypeOther.ToString & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      ToReturn = ToReturn & "  <tr> "
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">EOLMarker:</font></td>" & sEOL
      ' The row labelled EOLMarker prints the object's EOFMarker value.
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
          objDBSwitch.EOFMarker.ToString & "</font></td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL

      ToReturn = ToReturn & BlankHTMLTableRow()

      'Create a table showing the file structure
      ToReturn = ToReturn & "  <tr> " & sEOL
      ToReturn = ToReturn & "    <td colspan=""2"">" & sEOL
      ToReturn = ToReturn + BuildHTMLFileStructure(s.ColumnLayout)
      ToReturn = ToReturn & "    </td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL

    End If

    ' PERFBOOK objects show comments, description, descriptive name, owner, book name, data file
    ' path and copy target, then any FTP settings and the column layout table.
    If s.DataType = CRObjectIcon.DataTypes.PERFBOOK Then
      If objDBSwitch.Comments.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
            "Comments" & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn + "    <td colspan=""2""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            HtmlText(objDBSwitch.Comments).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & BlankHTMLTableRow()
      End If

      ' Description and DescriptiveName are trimmed without a Nothing test, so each must hold a
      ' string.
      If objDBSwitch.Description.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
            "Description" & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn + "    <td colspan=""2""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            HtmlText(objDBSwitch.Description).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & BlankHTMLTableRow()
      End If

      If objDBSwitch.DescriptiveName.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
            "DescriptiveName" & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn + "    <td colspan=""2""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            HtmlText(objDBSwitch.DescriptiveName).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & BlankHTMLTableRow()
      End If

      ' The four path and name values below are each tested for Nothing before trimming, so a
      ' missing one just skips its row.
      If Not objDBSwitch.Owner Is Nothing Then
        If objDBSwitch.Owner.Trim <> "" Then
          ToReturn = ToReturn & "  <tr> "
          ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Owner:</font></td>" & sEOL
          ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
              objDBSwitch.Owner + "</font></td>" + sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
        End If
      End If

      If Not objDBSwitch.PerformanceBookName Is Nothing Then
        If objDBSwitch.PerformanceBookName.Trim <> "" Then
          ToReturn = ToReturn & "  <tr> "
          ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">PerformanceBookName:</font></td>" & sEOL
          ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
              objDBSwitch.PerformanceBookName + "</font></td>" + sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
        End If
      End If

      If Not objDBSwitch.DataFilePath Is Nothing Then
        If objDBSwitch.DataFilePath.Trim <> "" Then
          ToReturn = ToReturn & "  <tr> "
          ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">DataFilePath:</font></td>" & sEOL
          ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
              objDBSwitch.DataFilePath + "</font></td>" + sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
        End If
      End If

      If Not objDBSwitch.CopyFileTo Is Nothing Then
        If objDBSwitch.CopyFileTo.Trim <> "" Then
          ToReturn = ToReturn & "  <tr> "
          ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">CopyFileTo:</font></td>" & sEOL
          ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
              objDBSwitch.CopyFileTo + "</font></td>" + sEOL
          ToReturn = ToReturn & "  </tr>" & sEOL
        End If
      End If

      ToReturn = ToReturn & BlankHTMLTableRow()

      ' Same four FTP rows as in the SQLBULK block, shown only when an FTP object is attached.
      If objDBSwitch.FTPObject Is Nothing = False Then
        Dim ftpInfo As SimpleFTPInfo
        'Show the ftp object...show the FTP information
        ftpInfo = objDBSwitch.FTPObject
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            "FTP File: " & "</font></td>" & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            ftpInfo.DoFTP.ToString & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            "FTP Server: " & "</font></td>" & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            ftpInfo.FTPServer & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            "FTP Username: " & "</font></td>" & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            ftpInfo.FTPUsername & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            "FTP Server Path: " & "</font></td>" & sEOL
        ToReturn = ToReturn & "    <td><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            ftpInfo.FTPServerPath & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      ToReturn = ToReturn & BlankHTMLTableRow()

      'Create a table showing the file structure
      ToReturn = ToReturn & "  <tr> " & sEOL
      ToReturn = ToReturn & "    <td colspan=""2"">" & sEOL
      ToReturn = ToReturn + BuildHTMLFileStructure(s.ColumnLayout)
      ToReturn = ToReturn & "    </td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL
    End If

    'JOB
    If s.DataType = CRObjectIcon.DataTypes.BATCHJOB Then
      ' BATCHJOB objects show comments, action, file name and path, then the column layout table;
      ' Filename and Path are trimmed without a Nothing test.
      If objDBSwitch.Comments.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
            "Comments" & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn + "    <td colspan=""2""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            HtmlText(objDBSwitch.Comments).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & BlankHTMLTableRow()
      End If

      'Write the action
      ToReturn = ToReturn & "  <tr> "
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Action:</font></td>" & sEOL
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
          objDBSwitch.Action.ToString & "</font></td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL

      If objDBSwitch.Filename.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Filename:</font></td>" & sEOL
        ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.Filename + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      If objDBSwitch.Path.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Path:</font></td>" & sEOL
        ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.Path + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      ToReturn = ToReturn & BlankHTMLTableRow()
      ToReturn = ToReturn & "  <tr> " & sEOL
      ToReturn = ToReturn & "    <td colspan=""2"">" & sEOL
      ToReturn = ToReturn + BuildHTMLFileStructure(s.ColumnLayout)
      ToReturn = ToReturn & "    </td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL
    End If

    'EXTERNAL
    If s.DataType = CRObjectIcon.DataTypes.BATCH Then
      ' A BATCH object passes this test and the one after this block, so both blocks are written
      ' for it in order, and each has its own Comments row.
      If objDBSwitch.Comments.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
            "Comments" & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn + "    <td colspan=""2""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            HtmlText(objDBSwitch.Comments).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & BlankHTMLTableRow()
      End If

      ToReturn = ToReturn & "  <tr> "
      ' BulkLoadType is always written. The string settings after it each need a non-blank value,
      ' while EOLMarker and TerminatedBy need only to be non-Nothing.
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">BulkLoadType:</font></td>" & sEOL
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
          objDBSwitch.BulkLoadType.ToString & "</font></td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL

      If objDBSwitch.ControlFilename.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">ControlFilename:</font></td>" & sEOL
        ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.ControlFilename + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      If objDBSwitch.DateMask.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">DateMask:</font></td>" & sEOL
        ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.DateMask + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      ' A non-Nothing marker is printed through ToString even if that text is empty.
      If objDBSwitch.EOLMarker Is Nothing = False Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">EOLMarker:</font></td>" & sEOL
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            objDBSwitch.EOLMarker.ToString & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      If objDBSwitch.OPTIONS.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">OPTIONS:</font></td>" & sEOL
        ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.OPTIONS + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      If objDBSwitch.StringsEnclosedBy.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">StringsEnclosedBy:</font></td>" & sEOL
        ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.StringsEnclosedBy + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      If objDBSwitch.Tablename.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Tablename:</font></td>" & sEOL
        ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.Tablename + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      If objDBSwitch.TerminatedBy Is Nothing = False Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">TerminatedBy:</font></td>" & sEOL
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
            objDBSwitch.TerminatedBy.ToString & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      ToReturn = ToReturn & BlankHTMLTableRow()

      'Create a table showing the file structure
      ToReturn = ToReturn & "  <tr> " & sEOL
      ToReturn = ToReturn & "    <td colspan=""2"">" & sEOL
      ToReturn = ToReturn + BuildHTMLFileStructure(s.ColumnLayout)
      ToReturn = ToReturn & "    </td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL
    End If


    ' This second BATCH block adds when the batch runs and its code; it starts with the Comments
    ' row again.
    If s.DataType = CRObjectIcon.DataTypes.BATCH Then

      If objDBSwitch.Comments.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
            "Comments" & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn + "    <td colspan=""2""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            HtmlText(objDBSwitch.Comments).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & BlankHTMLTableRow()
      End If

      ToReturn = ToReturn & "  <tr> " & sEOL
      ToReturn = ToReturn & "    <td><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
          "RunWhen: " & "</font></td>" & sEOL
      ToReturn = ToReturn & "    <td><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
          objDBSwitch.RunWhen.ToString & "</font></td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL


      ToReturn = ToReturn & "  <tr> " & sEOL
      ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
          "Batch Code: " & "</font></td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL
      ToReturn = ToReturn & "  <tr> " & sEOL
      ' The batch code is escaped, and line feeds and tabs are converted, as in the other code
      ' blocks; it uses the smallest monospace size.
      ToReturn = ToReturn + "    <td colspan=""2""><font color=""#000000"" size=""1"" face=""Courier New, Courier, mono"">" + _
          HtmlText(objDBSwitch.NonVisibleCode).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") + "</font></td>" + sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL

      ToReturn = ToReturn & BlankHTMLTableRow()
    End If

    ' PrePostJob objects show wait type, command, arguments, execute flag, execution order and
    ' timeout; command and arguments appear only when non-blank.
    If s.DataType = CRObjectIcon.DataTypes.PrePostJob Then

      If objDBSwitch.Comments.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
            "Comments" & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn + "    <td colspan=""2""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            HtmlText(objDBSwitch.Comments).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & BlankHTMLTableRow()
      End If
      'Write the action
      ToReturn = ToReturn & "  <tr> "
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">WaitType:</font></td>" & sEOL
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
          objDBSwitch.WaitType.ToString & "</font></td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL

      If objDBSwitch.Command.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Command:</font></td>" & sEOL
        ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.Command + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      If objDBSwitch.CommandLineArguments.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">CommandLineArguments:</font></td>" & sEOL
        ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.CommandLineArguments + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      ToReturn = ToReturn & "  <tr> "
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Execute:</font></td>" & sEOL
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
          objDBSwitch.Execute.ToString & "</font></td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL

      ToReturn = ToReturn & "  <tr> "
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Execution Order:</font></td>" & sEOL
      ' ExecutionOrder and Timeout are joined with &, so any value type prints as its string form.
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
          objDBSwitch.ExecutionOrder & "</font></td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL

      ToReturn = ToReturn & "  <tr> "
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Timeout:</font></td>" & sEOL
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
          objDBSwitch.Timeout & "</font></td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL


      ToReturn = ToReturn & BlankHTMLTableRow()
    End If

    ' FTP transfer objects show execute flag, order, direction, file list, local path, server,
    ' server path, transfer type, user name and pre/post OS commands. No password row is written.
    If s.DataType = CRObjectIcon.DataTypes.FTP Then

      If objDBSwitch.Comments.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn & "    <td colspan=""2""><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
            "Comments" & "</font></td>" & sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & "  <tr> " & sEOL
        ToReturn = ToReturn + "    <td colspan=""2""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            HtmlText(objDBSwitch.Comments).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
        ToReturn = ToReturn & BlankHTMLTableRow()
      End If
      'Write the action

      ToReturn = ToReturn & "  <tr> "
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Execute:</font></td>" & sEOL
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
          objDBSwitch.Execute.ToString & "</font></td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL

      ToReturn = ToReturn & "  <tr> "
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Execution Order:</font></td>" & sEOL
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
          objDBSwitch.ExecutionOrder & "</font></td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL

      ToReturn = ToReturn & "  <tr> "
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Direction:</font></td>" & sEOL
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
          objDBSwitch.Direction.ToString & "</font></td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL

      If objDBSwitch.Files.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Files:</font></td>" & sEOL
        ' The file list converts line feeds to breaks but leaves tabs as they are, unlike the
        ' command blocks below.
        ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            HtmlText(objDBSwitch.Files).Replace(Chr(10), "<br>") + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      If objDBSwitch.LocalPath.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">LocalPath:</font></td>" & sEOL
        ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.LocalPath + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      If objDBSwitch.Server.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">Server:</font></td>" & sEOL
        ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.Server + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      If objDBSwitch.ServerPath.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">ServerPath:</font></td>" & sEOL
        ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.ServerPath + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      ToReturn = ToReturn & "  <tr> "
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">TransferType:</font></td>" & sEOL
      ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" & _
          objDBSwitch.TransferType.ToString & "</font></td>" & sEOL
      ToReturn = ToReturn & "  </tr>" & sEOL

      If objDBSwitch.UserName.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">UserName:</font></td>" & sEOL
        ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            objDBSwitch.UserName + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      If objDBSwitch.PreFTPOpSysCommands.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">PreFTPOpSysCommands:</font></td>" & sEOL
        ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            HtmlText(objDBSwitch.PreFTPOpSysCommands).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      If objDBSwitch.PostFTPOpSysCommands.Trim <> "" Then
        ToReturn = ToReturn & "  <tr> "
        ToReturn = ToReturn & "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">PostFTPOpSysCommands:</font></td>" & sEOL
        ToReturn = ToReturn + "    <td width ""50%""><font color=""#000000"" size=""2"" face=""Arial, Helvetica, sans-serif"">" + _
            HtmlText(objDBSwitch.PostFTPOpSysCommands).Replace(Chr(10), "<br>").Replace(Chr(9), "&nbsp;&nbsp;&nbsp;&nbsp") + "</font></td>" + sEOL
        ToReturn = ToReturn & "  </tr>" & sEOL
      End If

      ToReturn = ToReturn & BlankHTMLTableRow()
    End If



    ' Every object ends with this spacer row, even when no DataType block matched.
    ToReturn = ToReturn & BlankHTMLTableRow()

    Return ToReturn
  End Function

  ''' <summary>
  ''' Builds a nine-column table with one row per column definition in fs. It is declared with no
  ''' return type, so it returns Object, which callers join into their strings with +. Any exception
  ''' while building, such as fs being Nothing or a column with Nothing Comments, makes it return ""
  ''' and drops the whole table.
  ''' </summary>
  Public Function BuildHTMLFileStructure(ByVal fs As CRFileStructure)
    Dim s As FileStructure
    Dim sEOL As String
    Dim sHTML As String
    Dim sHTMLCell As String
    Dim sHTMLHeader As String
    sEOL = ControlChars.CrLf

    Try
      ' Body cells use black size-1 text; header cells use blue size-2 text on a light green
      ' background set per cell.
      sHTMLCell = "<font color=""#000000"" size=""1"" face=""Arial, Helvetica, sans-serif"">"
      sHTMLHeader = "<font color=""#0000FF"" size=""2"" face=""Arial, Helvetica, sans-serif"">"

      sHTML = ""
      sHTML = sHTML & "<table width=""90%"" border=""1"" cellpadding=""0"" cellspacing=""0"" bordercolor=""#CCCCCC"">" & sEOL
      sHTML = sHTML & "  <tr> " & sEOL
      ' The title cell spans nine columns, matching the nine headers below; adding a column means
      ' changing this colspan as well.
      sHTML = sHTML & "    <td colspan=""9""><font color=""#000000"" size=""3"" face=""Arial, Helvetica, sans-serif"">" & _
          "Column Layout: " & "</font></td>" & sEOL
      sHTML = sHTML & "  </tr>" & sEOL
      sHTML = sHTML & "  <tr> " & sEOL
      sHTML = sHTML & "    <td bgcolor=""#99FFCC"">" & sHTMLHeader & "Alias</font></td>" & sEOL
      sHTML = sHTML & "    <td bgcolor=""#99FFCC"">" & sHTMLHeader & "Actual</font></td>" & sEOL
      sHTML = sHTML & "    <td bgcolor=""#99FFCC"">" & sHTMLHeader & "Key</font></td>" & sEOL
      sHTML = sHTML & "    <td bgcolor=""#99FFCC"">" & sHTMLHeader & "Type</font></td>" & sEOL
      sHTML = sHTML & "    <td bgcolor=""#99FFCC"">" & sHTMLHeader & "Size</font></td>" & sEOL
      sHTML = sHTML & "    <td bgcolor=""#99FFCC"">" & sHTMLHeader & "Dec</font></td>" & sEOL
      sHTML = sHTML & "    <td bgcolor=""#99FFCC"">" & sHTMLHeader & "Write</font></td>" & sEOL
      sHTML = sHTML & "    <td bgcolor=""#99FFCC"">" & sHTMLHeader & "Refactor</font></td>" & sEOL
      sHTML = sHTML & "    <td bgcolor=""#99FFCC"">" & sHTMLHeader & "Comments</font></td>" & sEOL
      sHTML = sHTML & "  </tr>" & sEOL
      ' Cells are filled straight from the column fields without HtmlText, so markup characters in
      ' names or comments reach the page as written.
      For Each s In fs
        sHTML = sHTML & "  <tr> " & sEOL
        sHTML = sHTML & "    <td>" & sHTMLCell & s.AliasColumnName & "</font></td>" & sEOL
        sHTML = sHTML & "    <td>" & sHTMLCell & s.ActualColumnName & "</font></td>" & sEOL
        ' Flags show "Yes" when True and a non-breaking space otherwise, so the cell keeps its
        ' border in older browsers.
        If s.IsKey = True Then
          sHTML = sHTML & "    <td>" & sHTMLCell & "Yes" & "</font></td>" & sEOL
        Else
          sHTML = sHTML & "    <td>" & sHTMLCell & "&nbsp;" & "</font></td>" & sEOL
        End If
        sHTML = sHTML & "    <td>" & sHTMLCell & s.Datatype & "</font></td>" & sEOL
        sHTML = sHTML & "    <td>" & sHTMLCell & s.ColumnSize.ToString & "</font></td>" & sEOL
        sHTML = sHTML & "    <td>" & sHTMLCell & s.ColumnDecs.ToString & "</font></td>" & sEOL
        If s.ShouldWrite = True Then
          sHTML = sHTML & "    <td>" & sHTMLCell & "Yes" & "</font></td>" & sEOL
        Else
          sHTML = sHTML & "    <td>" & sHTMLCell & "&nbsp;" & "</font></td>" & sEOL
        End If
        ' FixSingleQuote is the flag shown under the "Refactor" header.
        If s.FixSingleQuote = True Then
          sHTML = sHTML & "    <td>" & sHTMLCell & "Yes" & "</font></td>" & sEOL
        Else
          sHTML = sHTML & "    <td>" & sHTMLCell & "&nbsp;" & "</font></td>" & sEOL
        End If
        ' Trim runs on Comments with no Nothing test, so a Nothing value throws and the Catch
        ' returns "" for the whole table.
        If s.Comments.Trim <> "" Then
          sHTML = sHTML & "    <td>" & sHTMLCell & s.Comments & "</font></td>" & sEOL
        Else
          sHTML = sHTML & "    <td>" & sHTMLCell & "&nbsp;" & "</font></td>" & sEOL
        End If
        sHTML = sHTML & "  </tr>" & sEOL
      Next

      sHTML = sHTML & "</table>"
    Catch ex As Exception
      sHTML = ""
    End Try

    Return sHTML
  End Function

  ''' <summary>
  ''' A spacer row of two empty cells, sized for the two-column tables built above; the non-breaking
  ''' spaces keep the row from collapsing to zero height.
  ''' </summary>
  Public Function BlankHTMLTableRow() As String
    Dim sEOL As String
    Dim ToReturn As String

    sEOL = ControlChars.CrLf

    ToReturn = ""
    ToReturn = ToReturn & "  <tr> " & sEOL
    ToReturn = ToReturn & "    <td>&nbsp;</td>" & sEOL
    ToReturn = ToReturn & "    <td>&nbsp;</td>" & sEOL
    ToReturn = ToReturn & "  </tr>" & sEOL

    Return ToReturn
  End Function

  ''' <summary>
  ''' Escapes the three characters that would otherwise be read as markup; Nothing comes back as
  ''' Nothing. Quotes are left as they are, which suits text placed between tags rather than inside
  ''' attributes.
  ''' </summary>
  Private Function HtmlText(ByVal s As String) As String
    If s Is Nothing Then Return s
    ' The ampersand must be replaced first; otherwise the ampersands of the entities just added
    ' would be escaped again. For example, "a<b & c" becomes "a&lt;b &amp; c".
    Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
  End Function

#End Region

#Region " Extraction Routines "
  ''' <summary>
  ''' Returns the directory part of a path, including the last backslash. For example,
  ''' "C:\jobs\load.job" gives "C:\jobs\".
  ''' </summary>
  Public Function ExtractPath(ByVal FullJobPathAndName As String) As String
    Dim s As String
    Dim i As Integer
    Dim iPathChar As Integer

    ' A Nothing input gives a lone backslash rather than an empty string.
    If FullJobPathAndName Is Nothing Then
      Return "\"
    End If

    s = FullJobPathAndName
    iPathChar = -1
    ' Scans from the end for the last backslash; a forward slash does not count as a separator
    ' here.
    For i = s.Length - 1 To 0 Step -1
      If s.Chars(i) = "\" Then
        iPathChar = i
        Exit For
      End If
    Next

    Dim sPath As String
    ' The +1 keeps the trailing backslash. With no backslash, iPathChar stays -1 and the length
    ' becomes 0, so an input like "load.job" returns "".
    sPath = s.Substring(0, iPathChar + 1)

    Return sPath

  End Function
  ''' <summary>
  ''' Returns everything after the last backslash, extension included. For example,
  ''' "C:\jobs\load.job" gives "load.job", an input with no backslash comes back whole, and one
  ''' ending in a backslash gives "".
  ''' </summary>
  Public Function ExtractFileName(ByVal FullPathAndName As String) As String
    Dim i As Integer
    Dim s As String
    Dim iPeriodPosition As String
    Dim iPathChar As Integer

    'Takes a full path and name and extracts the file name without the
    'directory path

    If FullPathAndName Is Nothing Then
      Return ""
    End If

    If FullPathAndName Is "" Then
      Return ""
    End If

    Try
      iPeriodPosition = InStr(FullPathAndName, ".")
      s = FullPathAndName
      iPathChar = -1
      ' Same backward scan as ExtractPath: only a backslash is treated as a separator, so
      ' "a/b.txt" is returned unchanged.
      For i = s.Length - 1 To 0 Step -1
        If s.Chars(i) = "\" Then
          iPathChar = i
          Exit For
        End If
      Next

      ' Substring from iPathChar + 1 is always within range, since iPathChar is at least -1 and at
      ' most Length - 1.
      s = FullPathAndName.Substring(iPathChar + 1)
    Catch ex As Exception
      s = ""
    Finally
    End Try

    Return s
  End Function
  ''' <summary>
  ''' The cut is made at the last period in the whole input. Example:
  ''' for "C:\jobs\load.job", InStrRev gives 13 (1-based) and the last backslash is at index 7, so
  ''' Substring(8, 13 - 1 - 8) returns "load". With no period, or with the last period before the
  ''' last backslash, the length is negative, Substring throws, and "" is returned.
  ''' </summary>
  Public Function ExtractFileNameNoExt(ByVal FullPathAndName As String) As String
    Dim i As Integer
    Dim s As String
    Dim iPeriodPosition As String
    Dim iPathChar As Integer

    'Takes a full path and name and extracts the file name without the
    'directory path

    If FullPathAndName Is Nothing Then
      Return ""
    End If

    If FullPathAndName Is "" Then
      Return ""
    End If

    Try
      ' InStrRev is 1-based and returns 0 when there is no period. The value is held in a String and
      ' converted back to a number in the Substring arithmetic.
      iPeriodPosition = InStrRev(FullPathAndName, ".")
      s = FullPathAndName
      iPathChar = -1
      ' Same backslash scan as ExtractFileName; the summary above shows how the two positions
      ' combine.
      For i = s.Length - 1 To 0 Step -1
        If s.Chars(i) = "\" Then
          iPathChar = i
          Exit For
        End If
      Next

      s = FullPathAndName.Substring(iPathChar + 1, iPeriodPosition - 1 - (iPathChar + 1))

    Catch ex As Exception
      s = ""
    Finally
    End Try

    Return s
  End Function
  ''' <summary>
  ''' Maps a licence code to display text by exact match. TRIAL_VERSION reads "Trial" here, while
  ''' the enum names that code InvalidSerialNumber.
  ''' </summary>
  Public Function GetClientCapabilityString(ByVal Capability As Int16) As String
    Select Case Capability
      Case ENT_VERSION
        Return "Enterprise"
      Case PRO_VERSION
        Return "Professional"
      Case PERS_VERSION
        Return "Personal"
      Case HOME_VERSION
        Return "Home"
      Case TRIAL_VERSION
        Return "Trial"
      Case EXPIRED_VERSION
        Return "Expired"
      Case INVALID_VERSION
        Return "Invalid"
      ' Any code not listed, such as 0 for an unset ClientCapability, reads the same as
      ' INVALID_VERSION.
      Case Else
        Return "Invalid"
    End Select
  End Function

  ''' <summary>
  ''' Probes whether an HTTP address can be reached by sending a GET and checking for a response
  ''' stream. Any failure, including a bad address, a timeout or an error status, is caught.
  ''' </summary>
  Public Sub IsWebConnection()
    Dim uriQ As Uri
    Dim r_Quest As HttpWebRequest
    Dim s_Stream As IO.Stream
    Dim r_Resp As HttpWebResponse

    Dim bToReturn As Boolean
    bToReturn = False

    Try
      ' The address comes from the app setting named here; If returns the built-in address only
      ' when the setting is missing. A setting present but empty makes the Uri constructor throw,
      ' which the Catch absorbs.
      uriQ = New Uri(If(System.Configuration.ConfigurationSettings.AppSettings("SoltaRix.Globals.WebCheck"), "http://www.vendor.example/sitename.html"))
      r_Quest = CType(HttpWebRequest.Create(uriQ), HttpWebRequest)
      r_Quest.AllowAutoRedirect = True
      r_Quest.MaximumAutomaticRedirections = 10
      r_Quest.Method = "GET"
      ' The request is sent as HTTP/1.0 and follows up to ten redirects.
      r_Quest.ProtocolVersion = New Version(1, 0)
      ' TotalMilliseconds gives 30000 for thirty seconds, converted to the Integer that Timeout
      ' takes.
      r_Quest.Timeout = New TimeSpan(0, 0, 30).TotalMilliseconds
      r_Quest.UserAgent = "Mozilla/3.0 (compatible; My Browser/1.0)"
      ' GetResponse throws a WebException for error statuses as well as for network failures, so
      ' only a successful response reaches the next line.
      r_Resp = CType(r_Quest.GetResponse(), HttpWebResponse)

      ' After redirects, ResponseUri holds the final address that answered rather than the one
      ' requested.
      uriQ = r_Resp.ResponseUri
      s_Stream = r_Resp.GetResponseStream()

      If s_Stream Is Nothing = False Then
        bToReturn = True
      End If
    Catch ex As Exception
      bToReturn = False
    Finally
      ' Closing the response releases its connection; the Nothing test covers the case where
      ' GetResponse threw before assigning it.
      If Not r_Resp Is Nothing Then
        r_Resp.Close()
      End If
      r_Resp = Nothing
      r_Quest = Nothing
    End Try

  End Sub

#End Region

  Public corlib As VISEditor.PrideTec.CRCorLibMethods

  Public WasPropertiesUp As Boolean

  Public MetaDataPath As String


  ''' <summary>
  ''' Last folders used for the local EDI files, kept in memory for the rest of the session.
  ''' </summary>
  Public LastUsed_LocalEDIFilePath As String
  Public LastUsed_LocalEDITextFilePath As String


End Module
