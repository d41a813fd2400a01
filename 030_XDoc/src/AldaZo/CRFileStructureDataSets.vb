' Builds a DataSet holding a single table that lists the fields of a CRFileStructure, one row per
' field, with its alias, actual name, key flag, type, size, decimals, comment and tag. MakeDataSet
' must run first, because it creates the table that LoadDataTableFromFileStructure clears and
' refills. The ShowAction flag given at construction decides whether the AGGREGATE and SHOULDWRITE
' columns exist, and both methods check it so that rows always match the schema.
Namespace AldaZo
    Public Class CRFileStructureDataSets

        ''' <summary>
        ''' Both stay Nothing until MakeDataSet runs, so the two read-only properties return Nothing
        ''' before that call.
        ''' </summary>
        Private myDataSet As DataSet
        Private dtFileStructure As DataTable
        ''' <summary>
        ''' Fixed for the life of the object; it shapes the columns in MakeDataSet and the cells
        ''' filled in LoadDataTableFromFileStructure.
        ''' </summary>
        Private m_ShowAction As Boolean

        Public Sub New(ByVal ShowAction As Boolean)
            m_ShowAction = ShowAction
        End Sub

        Public ReadOnly Property DataSet() As DataSet
            Get
                Return myDataSet
            End Get
        End Property

        Public ReadOnly Property DataTable() As DataTable
            Get
                Return dtFileStructure
            End Get
        End Property

        ''' <summary>
        ''' Each call builds a new DataSet and table rather than reusing the old ones, so references
        ''' a caller took earlier through the properties keep pointing at the previous objects.
        ''' Passing Nothing yields a table with the full schema but no rows.
        ''' </summary>
        Public Sub MakeDataSet(ByVal Fs As CRFs.CRStructure.CRFileStructure)
            myDataSet = Nothing
            myDataSet = New DataSet("dsFileStructure")
            'Create the data table
            If dtFileStructure IsNot Nothing Then dtFileStructure = Nothing
            dtFileStructure = New DataTable("dtFileStructure")
            Dim dcAlias As New DataColumn("ALIAS", GetType(System.String))
            Dim dcAggregate As DataColumn
            ' When the flag is off, dcAggregate and dcWrite stay Nothing, and the same flag keeps
            ' them from being added below.
            If m_ShowAction Then
                dcAggregate = New DataColumn("AGGREGATE", GetType(System.String))
            End If
            Dim dcActualName As New DataColumn("ACTUAL", GetType(System.String))
            Dim dcKey As New DataColumn("KEY", GetType(System.String))
            Dim dcColType As New DataColumn("TYPE", GetType(System.String))
            Dim dcColSize As New DataColumn("SIZE", GetType(System.Int32))
            Dim dcColDec As New DataColumn("DEC", GetType(System.Int32))
            Dim dcWrite As DataColumn
            If m_ShowAction Then
                dcWrite = New DataColumn("SHOULDWRITE", GetType(System.Boolean))
            End If
            Dim dcFixSingleQuote As New DataColumn("FIXSINGLEQUOTE", GetType(System.Boolean))
            Dim dcComments As New DataColumn("COMMENT", GetType(System.String))
            Dim dcTags As New DataColumn("TAG", GetType(System.String))

            dtFileStructure.Columns.Add(dcAlias)
            If m_ShowAction Then
                dtFileStructure.Columns.Add(dcAggregate)
            End If
            dtFileStructure.Columns.Add(dcActualName)
            dtFileStructure.Columns.Add(dcKey)
            dtFileStructure.Columns.Add(dcColType)
            dtFileStructure.Columns.Add(dcColSize)
            dtFileStructure.Columns.Add(dcColDec)
            If m_ShowAction Then
                dtFileStructure.Columns.Add(dcWrite)
            End If
            dtFileStructure.Columns.Add(dcFixSingleQuote)
            dtFileStructure.Columns.Add(dcComments)
            dtFileStructure.Columns.Add(dcTags)

            If Not Fs Is Nothing Then
                LoadDataTableFromFileStructure(Fs)
            End If

            myDataSet.Tables.Add(dtFileStructure)

        End Sub

        ''' <summary>
        ''' Needs the table built by MakeDataSet, since it only fills the columns that already
        ''' exist.
        ''' </summary>
        Public Sub LoadDataTableFromFileStructure(ByRef ptrFs As CRFs.CRStructure.CRFileStructure)

            '	LOAD FILE STRUCTURE INTO DATA SET
            Dim Fsl As CRFs.CRStructure.FileStructure
            Dim tmpAggregate As String
            Dim tmpKey As String
            Dim tmpDataType As String
            Dim newRow As DataRow

            ' Clearing first makes a repeated load replace the rows instead of appending
            ' duplicates.
            dtFileStructure.Clear()
            For Each Fsl In ptrFs
                tmpAggregate = "None"
                tmpAggregate = Fsl.Action
                tmpDataType = "String"
                tmpDataType = Fsl.Datatype
                ' KEY is a string column, so the boolean is stored as the text "Yes" or "No".
                If Fsl.IsKey Then
                    tmpKey = "Yes"
                Else
                    tmpKey = "No"
                End If

                newRow = dtFileStructure.NewRow
                newRow.Item("ALIAS") = Fsl.AliasColumnName
                ' These cells are set only under the same flag that created their columns; naming
                ' a column the table lacks would raise an error.
                If m_ShowAction Then
                    newRow.Item("AGGREGATE") = tmpAggregate
                End If
                newRow.Item("ACTUAL") = Fsl.ActualColumnName
                newRow.Item("KEY") = tmpKey
                newRow.Item("TYPE") = tmpDataType
                ' Str puts a leading space before non-negative numbers, so 10 becomes " 10", and
                ' the Int32 column converts it back to a number on assignment.
                newRow.Item("SIZE") = Str(Fsl.ColumnSize)
                newRow.Item("DEC") = Str(Fsl.ColumnDecs)
                If m_ShowAction Then
                    newRow.Item("SHOULDWRITE") = Fsl.ShouldWrite
                End If
                newRow.Item("COMMENT") = Fsl.Comments
                newRow.Item("TAG") = Fsl.Tag
                newRow.Item("FIXSINGLEQUOTE") = Fsl.FixSingleQuote

                dtFileStructure.Rows.Add(newRow)

            Next

        End Sub

    End Class
End Namespace
