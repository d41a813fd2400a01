Namespace AldaZo
Partial Public Class FileStructureForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the column layout grid on the object's ColumnLayout and docks it into MainPanel;
    ''' every list bar action works on that grid. Database objects get the action (aggregate)
    ''' column; text, EDI, hash and memory table objects do not. An EDI object's layout comes
    ''' from its wizard, so its grid is read-only and the items that change the layout are dimmed.
    ''' </summary>
    Private Sub FileStructureForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim icon As CRObjectIcon = CType(ptrCRObjectIcon, CRObjectIcon)
        Dim ShowAction As Boolean
        Dim IsEDI As Boolean = TypeOf icon Is EDICRObjectIcon

        HelpPath = AppDomain.CurrentDomain.BaseDirectory
        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then HelpPath &= "\"
        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

        m_Return = False
        LeavingViaButtons = False

        ShowAction = Not (TypeOf icon Is TextCRObjectIcon Or IsEDI Or TypeOf icon Is HashCRObjectIcon Or TypeOf icon Is MemoryTableCRObjectIcon)
        m_FsGrid = New FsGrid(Me, If(icon.ColumnLayout, New CRFileStructure), ShowAction)
        MainPanel.Controls.Add(m_FsGrid)
        m_FsGrid.Dock = DockStyle.Fill
        m_FsGrid.BringToFront()
        m_FsGrid.Visible = True

        lblObjectName.Text = ": " & icon.Name
        Me.Text = "Column Layout - [" & icon.Name & "]"

        If IsEDI Then
            lblNonEditableNote.Visible = True
            m_FsGrid.Editable = False
            For Each grp As Infragistics.Win.UltraWinListBar.Group In ListBar.Groups
                For Each itm As Infragistics.Win.UltraWinListBar.Item In grp.Items
                    Select Case itm.Key
                        Case "DBWizard", "TextWizard", "LoadFromObject", "ReSyncFromDatabase", "LoadFromRepository", _
                             "ReOrder", "ClearAllTrashCan", "ColumnWrapper", "ToUpper", "ToLower", "RefactorAll"
                            itm.Appearance.AlphaLevel = ISDISABLED
                    End Select
                Next
            Next
        End If

        Try
            Properties.SelectedObject = icon
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
