' Drives a multi-page wizard that copies data from a source object to a destination object. Each
' side is either a text file or a database, chosen by the tag of the item picked in two combos.
' Load fills the combos and locks any side being edited. Leaving the from/to page stores both
' tags, creates or reuses the objects on FastCopyObject and builds the two field grids. Every
' later page handler reads the combo tags again to choose the next page. Finishing the last page
' saves and sets Status, which starts False at load.
Imports Infragistics
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinEditors
Imports PelreTo.PririRia
Imports PelreTo.modPelreTo
Imports CRFs.CRStructure
Imports LanraTor.LanraTor
Imports VIS.Gui.Wizard

Namespace AldaZo
    Partial Public Class FastCopyWizard
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Gives each of the seven fixed combo items its image, then picks the starting selection
        ''' for each side. Items 0 to 6 of both combos and images 0 to 6 of ImageList1 must exist,
        ''' or the indexed lookups throw before the rest of Load runs.
        ''' </summary>
        Private Sub FastCopyWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

            lvSourceObjectsCombo.Items(0).Appearance.Image = ImageList1.Images(0)

            lvSourceObjectsCombo.Items(1).Appearance.Image = ImageList1.Images(1)

            lvSourceObjectsCombo.Items(2).Appearance.Image = ImageList1.Images(2)

            lvSourceObjectsCombo.Items(3).Appearance.Image = ImageList1.Images(3)

            lvSourceObjectsCombo.Items(4).Appearance.Image = ImageList1.Images(4)

            lvSourceObjectsCombo.Items(5).Appearance.Image = ImageList1.Images(5)

            lvSourceObjectsCombo.Items(6).Appearance.Image = ImageList1.Images(6)

            lvDestinationObjectsCombo.Items(0).Appearance.Image = ImageList1.Images(0)

            lvDestinationObjectsCombo.Items(1).Appearance.Image = ImageList1.Images(1)

            lvDestinationObjectsCombo.Items(2).Appearance.Image = ImageList1.Images(2)

            lvDestinationObjectsCombo.Items(3).Appearance.Image = ImageList1.Images(3)

            lvDestinationObjectsCombo.Items(4).Appearance.Image = ImageList1.Images(4)

            lvDestinationObjectsCombo.Items(5).Appearance.Image = ImageList1.Images(5)

            lvDestinationObjectsCombo.Items(6).Appearance.Image = ImageList1.Images(6)

            ' A new object starts on the first item. An edited object shows the item whose Tag
            ' equals the stored selection.
            If Me.SourceEditType = EditTypes.NewObject Then
                If lvSourceObjectsCombo.Items.Count > 0 Then
                    lvSourceObjectsCombo.SelectedIndex = 0
                End If
            Else
                Dim myvlItem As ValueListItem
                Dim mybFoundIt As Boolean = False
                ' The search compares each item's Tag with SelectedSource and stops at the first
                ' match. If nothing matches, the flag stays False and the combo keeps its current
                ' selection.
                For Each myvlItem In lvSourceObjectsCombo.Items
                    If myvlItem.Tag = Me.SelectedSource Then
                        mybFoundIt = True
                        Exit For
                    End If
                Next
                If mybFoundIt = True Then
                    lvSourceObjectsCombo.SelectedItem = myvlItem
                End If
                ' The combo is disabled in both the found and not-found cases, so the kind of an
                ' object being edited cannot be changed from this page.
                lvSourceObjectsCombo.Enabled = False
            End If

            ' The destination side follows the same rule as the source side, using SelectedDest
            ' and the destination combo.
            If Me.DestinationEditType = EditTypes.NewObject Then
                If lvDestinationObjectsCombo.Items.Count > 0 Then
                    lvDestinationObjectsCombo.SelectedIndex = 0
                End If
            Else
                Dim myvlItem As ValueListItem
                Dim mybFoundIt As Boolean = False
                For Each myvlItem In lvDestinationObjectsCombo.Items
                    If myvlItem.Tag = Me.SelectedDest Then
                        mybFoundIt = True
                        Exit For
                    End If
                Next
                If mybFoundIt = True Then
                    lvDestinationObjectsCombo.SelectedItem = myvlItem
                End If
                lvDestinationObjectsCombo.Enabled = False
            End If

            ' Status stays False unless the wizard is finished through the final page, so closing
            ' the form any other way reports it as not completed.
            Me.Status = False

        End Sub
#Region "Wizard Pages"
        ''' <summary>
        ''' The Save call comes first. If it throws, the exception leaves this handler before Status
        ''' is set, and Status stays False.
        ''' </summary>
        Private Sub wpFinalOptions_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpFinalOptions.CloseFromNext

            Me.Save()

            Me.Status = True

        End Sub
        ''' <summary>
        ''' Leaving the from/to page commits the two combo tags to SelectedSource and SelectedDest.
        ''' These are the values that CreateNewDataObject and the repository save methods use later.
        ''' The handler also picks the first configuration page: a source tagged "TEXT" in any
        ''' letter case goes to the text page, and any other tag goes to the database page.
        ''' </summary>
        Private Sub wpSelectFromTo_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpSelectFromTo.CloseFromNext

            Me.SelectedSource = lvSourceObjectsCombo.SelectedItem.Tag
            Me.SelectedDest = lvDestinationObjectsCombo.SelectedItem.Tag

            ' The tag test upper-cases the tag, so "Text" and "text" also follow the text path.
            If lvSourceObjectsCombo.SelectedItem.Tag.ToUpper = "TEXT" Then
                e.Page = wpConfigSourceText
            Else
                e.Page = wpConfigSourceDb
            End If

            'create new objecticons if this is the first time through the wizard
            'we dont want to create new objects everytime the user get to this page!

            'Create the new FastCopy Object or reference the one being edited
            If Me.FastCopyObject.SourceObject Is Nothing Then
                ' An object is created here only when FastCopyObject has none yet. For an edited
                ' object the existing one is kept.
                Me.FastCopyObject.SourceObject = CreateNewDataObject(SelectedSource)
            End If
            If Me.FastCopyObject.DestinationObject Is Nothing Then
                Me.FastCopyObject.DestinationObject = CreateNewDataObject(SelectedDest)
            End If

            ' In NewObject mode these lines replace the object on every pass through this page,
            ' even when one already exists. A user who goes Back and picks another kind therefore
            ' gets an object of the newly chosen kind.
            If Me.SourceEditType = EditTypes.NewObject Then
                Me.FastCopyObject.SourceObject = CreateNewDataObject(SelectedSource)
            End If

            If Me.DestinationEditType = EditTypes.NewObject Then
                Me.FastCopyObject.DestinationObject = CreateNewDataObject(SelectedDest)
            End If


            'create the fieldselectors
            CreateSourceFsGrid()
            ' Both grid calls run on every pass. They run after the objects are set, so the grids
            ' are built for the objects now on FastCopyObject.
            CreateDestinationFsGrid()

            'load screen field values
            If Me.SourceEditType = EditTypes.EditObject Then
                ' Screen fields are loaded from the stored objects only for sides in EditObject
                ' mode. For a new object the fields are left as they are.
                LoadSourceScreenFields(FastCopyObject.SourceObject)
            End If

            If Me.DestinationEditType = EditTypes.EditObject Then
                LoadDestinationScreenFields(FastCopyObject.DestinationObject)
            End If

        End Sub
        ''' <summary>
        ''' The database source configuration page always leads to the column layout page.
        ''' </summary>
        Private Sub wpConfigSourceDb_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpConfigSourceDb.CloseFromNext
            e.Page = wpColumnLayout
        End Sub
        Private Sub wpConfigSourceDb_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpConfigSourceDb.CloseFromBack
            e.Page = wpSelectFromTo
        End Sub
        ''' <summary>
        ''' Going Back from the column layout returns to whichever source configuration page the
        ''' source tag selects. This mirrors the forward choice made when leaving the from/to page.
        ''' </summary>
        Private Sub wpColumnLayout_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpColumnLayout.CloseFromBack

            If lvSourceObjectsCombo.SelectedItem.Tag.ToUpper = "TEXT" Then
                e.Page = wpConfigSourceText
            Else
                e.Page = wpConfigSourceDb
            End If

        End Sub
        Private Sub wpSourceDBQuery_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpSourceDBQuery.CloseFromBack
            e.Page = wpColumnLayout
        End Sub
        Private Sub wpSourceDBQuery_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpSourceDBQuery.CloseFromNext
            e.Page = wpSourcePreSQL
        End Sub
        Private Sub wpConfigSourceText_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpConfigSourceText.CloseFromBack
            e.Page = wpSelectFromTo
        End Sub
        ''' <summary>
        ''' The forward choice depends on both tags. A database source goes next to the query page,
        ''' and a text source skips the query and pre-SQL pages and goes straight to the destination
        ''' configuration. Example: source "TEXT" with destination "DB" goes from the column layout
        ''' directly to the database destination page.
        ''' </summary>
        Private Sub wpColumnLayout_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpColumnLayout.CloseFromNext

            If lvSourceObjectsCombo.SelectedItem.Tag.ToUpper = "TEXT" Then
                If lvDestinationObjectsCombo.SelectedItem.Tag.ToUpper = "TEXT" Then
                    e.Page = wpConfigDestText
                Else
                    e.Page = wpConfigDestDb
                End If
            Else
                e.Page = wpSourceDBQuery
            End If

        End Sub
        ''' <summary>
        ''' The reverse path depends on the source kind. A text source goes back to the column
        ''' layout, because it skipped the query and pre-SQL pages. A database source goes back to
        ''' the pre-SQL page.
        ''' </summary>
        Private Sub wpConfigDestDb_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpConfigDestDb.CloseFromBack

            If lvSourceObjectsCombo.SelectedItem.Tag.ToUpper = "TEXT" Then
                e.Page = wpColumnLayout
            Else
                e.Page = wpSourcePreSQL
            End If

        End Sub
        ''' <summary>
        ''' A text source never reaches the pre-SQL page by the forward handlers in this class. Even
        ''' so, Back still checks the tag and returns to the column layout in that case.
        ''' </summary>
        Private Sub wpSourcePreSQL_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpSourcePreSQL.CloseFromBack
            If lvSourceObjectsCombo.SelectedItem.Tag.ToUpper = "TEXT" Then
                e.Page = wpColumnLayout
            Else
                e.Page = wpSourceDBQuery
            End If
        End Sub
        ''' <summary>
        ''' After the source pre-SQL page the path splits on the destination kind only, since the
        ''' source is already known to be a database here.
        ''' </summary>
        Private Sub wpSourcePreSQL_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpSourcePreSQL.CloseFromNext
            If lvDestinationObjectsCombo.SelectedItem.Tag.ToUpper = "TEXT" Then
                e.Page = wpConfigDestText
            Else
                e.Page = wpConfigDestDb
            End If
        End Sub
        ''' <summary>
        ''' This uses the same reverse rule as the database destination page, so both destination
        ''' configuration pages return to the same source-side page.
        ''' </summary>
        Private Sub wpConfigDestText_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpConfigDestText.CloseFromBack
            If lvSourceObjectsCombo.SelectedItem.Tag.ToUpper = "TEXT" Then
                e.Page = wpColumnLayout
            Else
                e.Page = wpSourcePreSQL
            End If
        End Sub
        ''' <summary>
        ''' Both destination configuration pages lead forward to the destination column layout.
        ''' </summary>
        Private Sub wpConfigDestText_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpConfigDestText.CloseFromNext
            e.Page = wpDestColumnLayout
        End Sub
        Private Sub wpConfigDestDb_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpConfigDestDb.CloseFromNext
            e.Page = wpDestColumnLayout
        End Sub
        ''' <summary>
        ''' Back from create-table always returns to the destination column layout, which is the
        ''' only page in this class that goes forward to it.
        ''' </summary>
        Private Sub wpCreateTable_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpCreateTable.CloseFromBack
            e.Page = wpDestColumnLayout
        End Sub
        Private Sub wpDestColumnLayout_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpDestColumnLayout.CloseFromBack

            If lvDestinationObjectsCombo.SelectedItem.Tag.ToUpper = "TEXT" Then
                e.Page = wpConfigDestText
            Else
                e.Page = wpConfigDestDb
            End If

        End Sub
        ''' <summary>
        ''' A text destination finishes right after its column layout. A database destination goes
        ''' on to the create-table page. Example: destination "Text" goes straight to the final
        ''' options page, and a database destination reaches the final options page only through the
        ''' post-SQL page.
        ''' </summary>
        Private Sub wpDestColumnLayout_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpDestColumnLayout.CloseFromNext

            If lvDestinationObjectsCombo.SelectedItem.Tag.ToUpper = "TEXT" Then
                e.Page = wpFinalOptions
            Else
                e.Page = wpCreateTable
            End If

        End Sub
        ''' <summary>
        ''' The post-SQL page steps back to create-table, so for database destinations the pages
        ''' between the column layout and the final page run in the order create-table, then
        ''' post-SQL.
        ''' </summary>
        Private Sub wpDestPostSQL_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpDestPostSQL.CloseFromBack
            e.Page = wpCreateTable
        End Sub
        ''' <summary>
        ''' The reverse step from the final page mirrors the forward split. A text destination
        ''' returns to its column layout, and a database destination returns to the post-SQL page.
        ''' </summary>
        Private Sub wpFinalOptions_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpFinalOptions.CloseFromBack
            If lvDestinationObjectsCombo.SelectedItem.Tag.ToUpper = "TEXT" Then
                e.Page = wpDestColumnLayout
            Else
                e.Page = wpDestPostSQL
            End If
        End Sub
#End Region
        ''' <summary>
        ''' The source import button passes the current source object, so it only works after the
        ''' from/to page has created that object.
        ''' </summary>
        Private Sub btnLoadFromDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadFromDB.Click
            Me.ImportFromDB(Me.FastCopyObject.SourceObject, "Source")
        End Sub
        Private Sub btndImportFromDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndImportFromDB.Click
            Me.ImportFromDB(Me.FastCopyObject.DestinationObject, "Destination")
        End Sub

        ''' <summary>
        ''' Imports a table layout from a database into the source or destination grid, chosen by
        ''' SourceOrDest being exactly "Source" or "Destination". It finds the application domain of
        ''' the object's XDocument and opens the import schema wizard prefilled with that side's
        ''' connection fields. It then sends an import request over FastCopyObject.Connection and
        ''' puts the returned file structure into the grid.
        ''' </summary>
        Private Sub ImportFromDB(ByVal ptrCRObjectIcon As Object, ByVal SourceOrDest As String)
            'Init variables
            Dim myCRJobWorld As CRJobWorld
            Dim mynCRApplicationDomain As CRApplicationDomain
            Dim mybRemoveDuplicateSpaces As Boolean = False
            Dim mySendAndWaitForm As CRSendAndWaitForm = Nothing
            Dim mySimpleMessage As CRSimpleMessage
            Dim mystrFieldName As String
            Dim mysiFileStructure As CRFs.CRStructure.CRFileStructure
            Dim mysiImportSchemaWizard As ImportSchemaWizard
            Dim mycrxProcessCommand As CRProcessCommand
            Dim mycrxImportTableMetaDataList As PelreTo.PririRia.CRImportTableMetaDataList
            Dim myintLoop As Integer
            Dim mystrConnect As String
            Dim myblnAmIStatusTrue As Boolean
            Dim mystrTableList As ArrayList

            ' This block searches the XDocument's CurrentAppDomains for the entry whose name
            ' equals XDocument.AppDomain and builds a CRJobWorld from the document file name, the
            ' domain name and that entry's file path. Any exception here sets the job world to
            ' Nothing, and the import wizard is still opened with it.
            Try
                If Not CType(ptrCRObjectIcon, CRObjectIcon).XDocument Is Nothing Then
                    mynCRApplicationDomain = Nothing
                    If Not CType(ptrCRObjectIcon, CRObjectIcon).XDocument.CurrentAppDomains Is Nothing Then
                        For myintLoop = 0 To CType(ptrCRObjectIcon, CRObjectIcon).XDocument.CurrentAppDomains.GetUpperBound(0)
                            If CType(ptrCRObjectIcon, CRObjectIcon).XDocument.CurrentAppDomains(myintLoop).m_ApplicationDomainName = CType(ptrCRObjectIcon, CRObjectIcon).XDocument.AppDomain Then
                                mynCRApplicationDomain = CType(ptrCRObjectIcon, CRObjectIcon).XDocument.CurrentAppDomains(myintLoop)
                                Exit For
                            End If
                        Next
                    End If
                    If Not mynCRApplicationDomain Is Nothing Then
                        myCRJobWorld = New CRJobWorld(CType(ptrCRObjectIcon, CRObjectIcon).XDocument.Filename, CType(ptrCRObjectIcon, CRObjectIcon).XDocument.AppDomain, mynCRApplicationDomain.m_FilePath)
                    End If
                End If
            Catch ex As Exception
                myCRJobWorld = Nothing
            End Try

            Try
                ' The icon is cast again here. If the passed object is not a CRObjectIcon, the
                ' cast throws and the outer Catch shows the message.
                mysiImportSchemaWizard = New ImportSchemaWizard(CType(ptrCRObjectIcon, CRObjectIcon), myCRJobWorld)
                'Populate any prefilled field value with the screen entries
                If SourceOrDest = "Source" Then
                    mysiImportSchemaWizard.cboDSNList.Text = Me.cboDSNList.Text
                    mysiImportSchemaWizard.txtUserName.Text = Me.txtUserName.Text
                    mysiImportSchemaWizard.txtPassword.Text = Me.txtPassword.Text
                    mysiImportSchemaWizard.txtCatalog.Text = Me.txtCatalog.Text
                    mysiImportSchemaWizard.txtOtherConnectStringParams.Text = Me.txtOtherConnectStringParams.Text
                    mysiImportSchemaWizard.txtServer.Text = Me.txtServer.Text
                End If
                If SourceOrDest = "Destination" Then
                    mysiImportSchemaWizard.cboDSNList.Text = Me.cbodDSNList.Text
                    mysiImportSchemaWizard.txtUserName.Text = Me.txtdUserName.Text
                    mysiImportSchemaWizard.txtPassword.Text = Me.txtdPassword.Text
                    mysiImportSchemaWizard.txtCatalog.Text = Me.txtdCatalog.Text
                    mysiImportSchemaWizard.txtOtherConnectStringParams.Text = Me.txtdOtherConnectStringParams.Text
                    mysiImportSchemaWizard.txtServer.Text = Me.txtdServer.Text
                End If

                ' Status False means the import wizard was not completed. The method then returns
                ' early, and the Finally block still runs.
                mysiImportSchemaWizard.ShowDialog()
                myblnAmIStatusTrue = mysiImportSchemaWizard.Status

                If myblnAmIStatusTrue = False Then
                    mysiImportSchemaWizard = Nothing
                    Exit Sub
                End If

                If myblnAmIStatusTrue = True Then
                    'This is all vestigual code from XDocMain. 
                    mystrTableList = mysiImportSchemaWizard.TableList
                    mystrConnect = mysiImportSchemaWizard.ConnectionString
                    ' The request object is filled entirely from the import wizard's results: the
                    ' connection string, the data type, the chosen tables and the naming option.
                    ' Whether aliases are cleaned up is also taken from the wizard and kept for
                    ' later use.
                    mycrxImportTableMetaDataList = New PelreTo.PririRia.CRImportTableMetaDataList
                    mycrxImportTableMetaDataList.ConnString = mystrConnect
                    mycrxImportTableMetaDataList.DataType = mysiImportSchemaWizard.DataType
                    mycrxImportTableMetaDataList.TableList = mystrTableList
                    mycrxImportTableMetaDataList.SaveToPath = ""
                    mycrxImportTableMetaDataList.UseFullCanonicalNaming = mysiImportSchemaWizard.UseFullyDefinedNaming
                    mycrxImportTableMetaDataList.AppDomainName = ""
                    mybRemoveDuplicateSpaces = mysiImportSchemaWizard.CleanUpAliases
                    If Not mysiImportSchemaWizard.TableList Is Nothing Then
                        If mysiImportSchemaWizard.TableList.Count > 0 Then
                            mystrFieldName = CStr(mysiImportSchemaWizard.TableList.Item(0))
                        End If
                    End If

                    ' The send-and-wait form uses the same connection and wait time as the copy
                    ' object. It sends the command when it is shown and waits for a reply of the
                    ' given return command type.
                    mySendAndWaitForm = New CRSendAndWaitForm(Me.FastCopyObject.Connection, Me.FastCopyObject.WaitTime)

                    mycrxProcessCommand = New CRProcessCommand("ADMIN_IMPORTDBTABLE", CRProcessCommand.CRCommandState.None)
                    mycrxProcessCommand.ObjectToProcess = mycrxImportTableMetaDataList
                    mySendAndWaitForm.SendObject = mycrxProcessCommand
                    mySendAndWaitForm.SendOnShowDialog = True
                    mySendAndWaitForm.ExpectedReturnCommand = "PROCESSIMPORTDBTABLE"
                    mySendAndWaitForm.ShowDialog()

                    ' The reply is used only when every check passes. The form must not have timed
                    ' out, and it must have returned a CRProcessCommand whose payload is a
                    ' CRSimpleMessage. In every other case the grid is left unchanged.
                    If mySendAndWaitForm.TimedOutFlag = False AndAlso _
                        mySendAndWaitForm.ReturnObject IsNot Nothing AndAlso _
                        Not mySendAndWaitForm.ReturnObject Is Nothing AndAlso _
                        TypeOf (mySendAndWaitForm.ReturnObject) Is CRProcessCommand = True AndAlso _
                        TypeOf (DirectCast(mySendAndWaitForm.ReturnObject, CRProcessCommand).ObjectToProcess) Is CRSimpleMessage = True Then

                        mySimpleMessage = Nothing
                        mySimpleMessage = CType(DirectCast(mySendAndWaitForm.ReturnObject, CRProcessCommand).ObjectToProcess, CRSimpleMessage)

                        'Check the return values from XDServer to see if any error occurred
                        If mySimpleMessage.Message = "OK" Then
                            If mySimpleMessage.Obj IsNot Nothing Then
                                mysiFileStructure = DirectCast(mySimpleMessage.Obj, CRFs.CRStructure.CRFileStructure)

                                'This line will cleanup the aliases that have more than one space in between names
                                'Cleaning up the aliases is based on the setting from ImportSchemaWizard.
                                If mybRemoveDuplicateSpaces Then
                                    If Not mysiFileStructure Is Nothing Then
                                        mysiFileStructure.CleanUpAliases()
                                    End If
                                End If

                                ' The import replaces the whole layout of the chosen grid, unlike
                                ' the repository loads, which append fields.
                                If SourceOrDest = "Source" Then
                                    Me.SourceFsGrid.FileStructure = mysiFileStructure
                                End If
                                If SourceOrDest = "Destination" Then
                                    Me.DestFsGrid.FileStructure = mysiFileStructure
                                End If

                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                ' Any failure in the import wizard, the send or the casts is shown as a message
                ' box. The Finally block then still tears down the send form.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
                Exit Sub
            Finally
                ' The send form is reset, unhooked from its events and disposed on every exit path
                ' once it has been created. Errors during this teardown are ignored so they cannot
                ' hide the original outcome.
                If mySendAndWaitForm IsNot Nothing Then
                    Try
                        mySendAndWaitForm.Reset(Me.FastCopyObject.Connection, Me.FastCopyObject.WaitTime)
                        mySendAndWaitForm.UnHookEvents()
                        mySendAndWaitForm.Dispose()
                    Catch ex As Exception
                    Finally
                        mySendAndWaitForm = Nothing
                    End Try
                End If
                mysiImportSchemaWizard = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Adds fields from the metadata repository to the source grid. First the user picks a
        ''' repository item in FSMetaData, then picks fields from it in FieldSelector. The chosen
        ''' fields are appended to the grid's existing structure rather than replacing it. Any
        ''' exception ends the method silently.
        ''' </summary>
        Private Sub LoadSourceFromRepository()
            Dim mysiFSMetaData As New FSMetaData(Me.FastCopyObject.Connection, Me.FastCopyObject.WaitTime, Me.FastCopyObject.XDocument.CurrentRoles, True)
            Dim mysiFileStructure As CRFs.CRStructure.CRFileStructure
            Dim myFieldSelector As FieldSelector
            Dim fs As FileStructure
            Dim mybAliasHasSpace As Boolean = False
            Try
                mysiFSMetaData.ShowDialog()
                If mysiFSMetaData.SomethingSelected = True Then
                    myFieldSelector = New FieldSelector(mysiFSMetaData.SelectedItem, mysiFSMetaData.SelectedItemPath, mysiFSMetaData.SelectedItemFullPath, Me.FastCopyObject.Connection, Me.FastCopyObject.WaitTime)
                    myFieldSelector.ShowDialog()
                    If myFieldSelector.Status = True Then
                        'if nothing is selected, then do nothing...
                        If myFieldSelector.SelectedFileStructure.Count = 0 Then
                            Exit Sub
                        End If
                        'validation first...
                        Me.SourceFsGrid.Validation(False)
                        mysiFileStructure = Me.SourceFsGrid.FileStructure
                        For Each fs In myFieldSelector.SelectedFileStructure
                            ' An alias is changed only when it has a space after trimming, but the
                            ' replace works on the untrimmed text. Example: "Cust Id " becomes
                            ' "Cust_Id_". A lone trailing space, as in "Name ", is left as it is.
                            If InStr(fs.AliasColumnName.Trim, " ") > 0 Then
                                ' The selector's own field objects are changed here before they
                                ' are added to the grid.
                                fs.AliasColumnName = fs.AliasColumnName.Replace(" ", "_")
                                mybAliasHasSpace = True
                            End If
                            mysiFileStructure.Add(fs)
                        Next
                        ' The structure is assigned back to the grid after the loop so the grid
                        ' receives the appended fields.
                        Me.SourceFsGrid.FileStructure = mysiFileStructure
                        fs = Nothing
                        ' The user is told once, after all fields are added, if any alias was
                        ' rewritten.
                        If mybAliasHasSpace Then
                            MsgBox("Spaces in Alias column name have been converted to underscores", MsgBoxStyle.Information, "Information")
                        End If
                    End If
                    myFieldSelector = Nothing
                End If
            Catch ex As Exception
                Exit Sub
            End Try
        End Sub

        ''' <summary>
        ''' Does the same work as the source repository load, but for the destination grid. It
        ''' appends the picked fields, applies the same alias space rule and also ignores exceptions
        ''' silently.
        ''' </summary>
        Private Sub LoadDestinationFromRepository()
            Dim mysiFSMetaData As New FSMetaData(Me.FastCopyObject.Connection, Me.FastCopyObject.WaitTime, Me.FastCopyObject.XDocument.CurrentRoles, True)
            Dim mysiFileStructure As CRFs.CRStructure.CRFileStructure
            Dim myFieldSelector As FieldSelector
            Dim fs As FileStructure
            Dim mybAliasHasSpace As Boolean = False
            Try
                mysiFSMetaData.ShowDialog()
                If mysiFSMetaData.SomethingSelected = True Then
                    myFieldSelector = New FieldSelector(mysiFSMetaData.SelectedItem, mysiFSMetaData.SelectedItemPath, mysiFSMetaData.SelectedItemFullPath, Me.FastCopyObject.Connection, Me.FastCopyObject.WaitTime)
                    myFieldSelector.ShowDialog()
                    If myFieldSelector.Status = True Then
                        'if nothing is selected, then do nothing...
                        If myFieldSelector.SelectedFileStructure.Count = 0 Then
                            Exit Sub
                        End If
                        'validation first...
                        Me.DestFsGrid.Validation(False)
                        mysiFileStructure = Me.DestFsGrid.FileStructure
                        For Each fs In myFieldSelector.SelectedFileStructure
                            If InStr(fs.AliasColumnName.Trim, " ") > 0 Then
                                fs.AliasColumnName = fs.AliasColumnName.Replace(" ", "_")
                                mybAliasHasSpace = True
                            End If
                            mysiFileStructure.Add(fs)
                        Next
                        Me.DestFsGrid.FileStructure = mysiFileStructure
                        fs = Nothing
                        If mybAliasHasSpace Then
                            MsgBox("Spaces in Alias column name have been converted to underscores", MsgBoxStyle.Information, "Information")
                        End If
                    End If
                    myFieldSelector = Nothing
                End If
            Catch ex As Exception
                Exit Sub
            End Try
        End Sub

        ''' <summary>
        ''' Saves the source grid's file structure to the repository through the SaveUDFMetadata
        ''' dialog. The dialog receives SelectedSource, which is set only when leaving the from/to
        ''' page. Errors are shown to the user.
        ''' </summary>
        Private Sub SaveSourceMetaDataToRepository()
            Dim mystrSelectedItem As String
            Dim mysiSaveUDFMetadata As SaveUDFMetadata
            Try
                mystrSelectedItem = Me.SelectedSource
                mysiSaveUDFMetadata = New SaveUDFMetadata(Me.SourceFsGrid.FileStructure, "", mystrSelectedItem, Me.FastCopyObject.Connection, Me.FastCopyObject.WaitTime)
                mysiSaveUDFMetadata.ShowDialog()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
                Exit Sub
            End Try
        End Sub

        ''' <summary>
        ''' This is the destination counterpart. It passes the destination grid's structure and
        ''' SelectedDest.
        ''' </summary>
        Private Sub SaveDestinationMetaDataToRepository()
            Dim mystrSelectedItem As String
            Dim mysiSaveUDFMetadata As SaveUDFMetadata
            Try
                mystrSelectedItem = Me.SelectedDest
                mysiSaveUDFMetadata = New SaveUDFMetadata(Me.DestFsGrid.FileStructure, "", mystrSelectedItem, Me.FastCopyObject.Connection, Me.FastCopyObject.WaitTime)
                mysiSaveUDFMetadata.ShowDialog()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
                Exit Sub
            End Try
        End Sub
        Private Sub btnLoadFromRepository_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadFromRepository.Click
            Me.LoadSourceFromRepository()
        End Sub
        Private Sub btnSaveToRepository_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveToRepository.Click
            Me.SaveSourceMetaDataToRepository()
        End Sub
        Private Sub btndLoadFromRepository_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndLoadFromRepository.Click
            Me.LoadDestinationFromRepository()
        End Sub
        Private Sub btndSaveToRepository_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndSaveToRepository.Click
            Me.SaveDestinationMetaDataToRepository()
        End Sub
        ''' <summary>
        ''' Lets the user reorder the source columns in the ColumnOrder dialog. The grid is updated
        ''' only when the dialog returns Status True. Nothing happens when the grid has no structure
        ''' yet. The dialog is disposed on every path.
        ''' </summary>
        Private Sub btnFieldOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFieldOrder.Click
            Dim dfColumnOrder As ColumnOrder = Nothing
            Try
                Dim siholdFileStructure As CRFs.CRStructure.CRFileStructure = Me.SourceFsGrid.FileStructure
                If Not siholdFileStructure Is Nothing Then
                    dfColumnOrder = New ColumnOrder(siholdFileStructure)
                    dfColumnOrder.ShowDialog()
                    If dfColumnOrder.Status = True Then
                        Me.SourceFsGrid.FileStructure = dfColumnOrder.ReturnFileStructure
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
            Finally
                If Not dfColumnOrder Is Nothing Then
                    dfColumnOrder.Dispose()
                    dfColumnOrder = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' This is the same reorder flow for the destination grid.
        ''' </summary>
        Private Sub btndColumnOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndColumnOrder.Click
            Dim dfColumnOrder As ColumnOrder = Nothing
            Try
                Dim siholdFileStructure As CRFs.CRStructure.CRFileStructure = Me.DestFsGrid.FileStructure
                If Not siholdFileStructure Is Nothing Then
                    dfColumnOrder = New ColumnOrder(siholdFileStructure)
                    dfColumnOrder.ShowDialog()
                    If dfColumnOrder.Status = True Then
                        Me.DestFsGrid.FileStructure = dfColumnOrder.ReturnFileStructure
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
            Finally
                If Not dfColumnOrder Is Nothing Then
                    dfColumnOrder.Dispose()
                    dfColumnOrder = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' After a Yes confirmation, the source grid's structure is emptied in place and assigned
        ''' back to the grid. A new row is then added, so the grid shows one row ready for input
        ''' rather than none.
        ''' </summary>
        Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
            Dim mysiFileStructure As CRFs.CRStructure.CRFileStructure

            If MsgBox("Clear all of the ColumnLayout rows?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Question") = MsgBoxResult.No Then
                Exit Sub
            End If

            mysiFileStructure = Me.SourceFsGrid.FileStructure
            mysiFileStructure.Clear()
            Me.SourceFsGrid.FileStructure = mysiFileStructure
            Me.SourceFsGrid.AddNewRow()

        End Sub

        ''' <summary>
        ''' This is the destination counterpart of the clear button. It empties DestFsGrid and
        ''' leaves one new row to type into.
        ''' </summary>
        Private Sub btndClearFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndClearFields.Click
            Dim mysiFileStructure As CRFs.CRStructure.CRFileStructure

            If MsgBox("Clear all of the ColumnLayout rows?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Question") = MsgBoxResult.No Then
                Exit Sub
            End If

            mysiFileStructure = Me.DestFsGrid.FileStructure
            mysiFileStructure.Clear()
            Me.DestFsGrid.FileStructure = mysiFileStructure
            Me.DestFsGrid.AddNewRow()

        End Sub
    End Class
End Namespace
