Public Class TeradataImportTasksBuilder

    ''' <summary>
    ''' True only after OK; Load resets it, and Cancel, Escape or the title-bar close leave it
    ''' False.
    ''' </summary>
    Private m_Status As Boolean
    Private m_ImportTasks As String

    ' ##########################################################################################
    ' Event:        TeradataImportTasksBuilder_Load
    ' Inputs:       ByVal sender As System.Object, ByVal e As System.EventArgs
    ' Outputs:      
    ' Returns:      
    ' 
    ' Description:  Default the status to false
    ' ##########################################################################################
    Private Sub TeradataImportTasksBuilder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Status = False
    End Sub

    ' ##########################################################################################
    ' Property:     Status
    ' Inputs:       
    ' Outputs:      
    ' Returns:      
    ' 
    ' Description:  Returns if the OK or Cancel button was clicked
    ' ##########################################################################################
    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    ' ##########################################################################################
    ' Property:     ImportTasks
    ' Inputs:       
    ' Outputs:      
    ' Returns:      
    ' 
    ' Description:  Get or set the Teradata Import Tasks
    ' ##########################################################################################
    Public Property ImportTasks() As String
        Get
            ' Text-box edits reach this value only through OK; after Cancel it still holds what
            ' the caller last set.
            Return m_ImportTasks
        End Get
        Set(ByVal Value As String)
            m_ImportTasks = Value
            Me.txtImportTasks.Text = Value
        End Set
    End Property

    ' ##########################################################################################
    ' Event:        btnOK_Click
    ' Inputs:       ByVal sender As System.Object, ByVal e As System.EventArgs
    ' Outputs:      
    ' Returns:      
    ' 
    ' Description:  Close dialog and set status
    ' ##########################################################################################
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Only blank lines are removed here; the five-entry and no-repeat rules are applied by
        ' Add, not to typed text.
        m_ImportTasks = CleanImportTasks(txtImportTasks.Text)
        m_Status = True
        Me.Close()
    End Sub

    ' ##########################################################################################
    ' Event:        btnCancel_Click
    ' Inputs:       ByVal sender As System.Object, ByVal e As System.EventArgs
    ' Outputs:      
    ' Returns:      
    ' 
    ' Description:  Close dialog and set status
    ' ##########################################################################################
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

    ' ##########################################################################################
    ' Event:        btnAddImportTask_Click
    ' Inputs:       ByVal sender As System.Object, ByVal e As System.EventArgs
    ' Outputs:      
    ' Returns:      
    ' 
    ' Description:  Add the selected dropdown value into the TextBox
    ' ##########################################################################################
    Private Sub btnAddImportTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddImportTask.Click
        Dim ImportTasks As String

        ImportTasks = CleanImportTasks(txtImportTasks.Text)

        ' Index 0 is the empty item, and typed text not in the list gives -1, so neither is added.
        If cboImportTasks.SelectedIndex > 0 Then
            ' A line break is added only when entries exist, so the first task starts on line one.
            If Not ImportTasks.Trim.Equals("") Then
                ImportTasks = ImportTasks & vbCrLf
            End If
            If Not DoesImportTaskExist(cboImportTasks.Items(cboImportTasks.SelectedIndex), ImportTasks) Then
                ' Five existing lines block the item; four let it in as the fifth.
                If Not GreaterThanFiveEntries(ImportTasks) Then
                    ImportTasks = ImportTasks + cboImportTasks.Items(cboImportTasks.SelectedIndex)
                End If
            End If
        End If
        ' The box is rewritten even when nothing is added, so stray blank lines vanish on every
        ' Add.
        txtImportTasks.Text = CleanImportTasks(ImportTasks)
    End Sub

    ' ##########################################################################################
    ' Function:     DoesImportTaskExist
    ' Inputs:       ByVal t As String, ByVal all As String
    ' Outputs:      
    ' Returns:      True if already exists, else False
    ' 
    ' Description:  Check if Import Task already exists before adding
    ' ##########################################################################################
    Private Function DoesImportTaskExist(ByVal t As String, ByVal all As String) As Boolean
        Dim TempStr As String = ""
        Dim TempString As String
        Dim bFound As Boolean
        Dim i As Integer
        Dim Items() As String
        Dim splitters(1) As String
        splitters(0) = vbCrLf
        splitters(1) = vbLf
        Dim splitterchar() As String = splitters

        TempString = ""
        bFound = False

        ' A blank item or an empty list cannot match, so both return False.
        If t Is Nothing Then
            Return False
        End If
        If t.Trim.Equals("") Then
            Return False
        End If

        If all Is Nothing Then
            Return False
        End If
        If all.Trim.Equals("") Then
            Return False
        End If

        ' Lines break at CRLF or bare LF; RemoveEmptyEntries drops the empty piece left by the
        ' trailing CRLF from Add.
        Items = all.Split(splitterchar, StringSplitOptions.RemoveEmptyEntries)

        For i = 0 To Items.GetUpperBound(0)
            TempString = Items(i)
            ' Match ignores case and outer spaces: ' mark duplicate insert rows' equals 'MARK
            ' DUPLICATE INSERT ROWS'.
            If t.ToUpper.Trim.Equals(TempString.ToUpper.Trim) Then
                bFound = True
                Exit For
            End If
        Next

        Return bFound
    End Function

    ' ##########################################################################################
    ' Function:     GreaterThanFiveEntries
    ' Inputs:       ByVal t As String
    ' Outputs:      
    ' Returns:      True if five or more, else False
    ' 
    ' Description:  Check if Import Tasks has less than 5 entries
    ' ##########################################################################################
    Private Function GreaterThanFiveEntries(ByVal t As String) As Boolean
        Dim TempStr As String = ""
        Dim iCount As Integer
        Dim TempString As String
        Dim Items() As String
        Dim splitters(1) As String
        splitters(0) = vbCrLf
        splitters(1) = vbLf
        Dim splitterchar() As String = splitters

        TempString = ""
        iCount = 0

        If t Is Nothing Then
            Return False
        End If
        If t.Trim.Equals("") Then
            Return False
        End If

        ' The trailing CRLF from Add leaves an empty piece that is dropped, so it is not counted;
        ' a line of only spaces would be.
        Items = t.Split(splitterchar, StringSplitOptions.RemoveEmptyEntries)
        iCount = Items.GetUpperBound(0) + 1

        ' True at five or more, not only above five: 4 lines gives False and lets a fifth in; 5
        ' gives True.
        If iCount < 5 Then
            Return False
        Else
            Return True
        End If
    End Function

    ' ##########################################################################################
    ' Function:     CleanImportTasks
    ' Inputs:       ByVal ImportTasks As String
    ' Outputs:      
    ' Returns:      Converted String
    ' 
    ' Description:  Take out empty lines
    ' ##########################################################################################
    Private Function CleanImportTasks(ByVal ImportTasks As String) As String
        Dim TempStr As String = ""
        Dim TempString As String
        Dim bFirstEntry As Boolean
        Dim i As Integer
        Dim Items() As String
        Dim Delimeter As String = vbCrLf
        Dim Separator As String
        Dim splitters(1) As String
        splitters(0) = vbCrLf
        splitters(1) = vbLf
        Dim splitterchar() As String = splitters

        TempString = ""
        bFirstEntry = True
        Separator = ""

        If ImportTasks Is Nothing Then
            ImportTasks = ""
        End If
        If ImportTasks.Trim.Equals("") Then
            Return TempStr
        End If

        ' Lines of only spaces are dropped, but kept lines are not trimmed.
        Items = ImportTasks.Split(splitterchar, StringSplitOptions.RemoveEmptyEntries)

        For i = 0 To Items.GetUpperBound(0)
            TempString = Items(i)
            If TempString Is Nothing Then
            ElseIf TempString.Trim.Equals("") Then
            Else
                ' CRLF goes between kept lines only, never first or last: A, LF, spaces, CRLF, B
                ' becomes A CRLF B.
                If bFirstEntry Then
                    bFirstEntry = False
                    Separator = ""
                Else
                    Separator = Delimeter
                End If
                TempStr = TempStr + Separator + TempString
            End If
        Next


        Return TempStr
    End Function
End Class
