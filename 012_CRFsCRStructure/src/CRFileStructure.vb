' Holds column layouts and normalizes their column names. CRFileStructure is an ordered list of
' FileStructure entries, each with an alias, an actual column name, type and size data, and
' read/write flags. Its Add overloads fill in defaults, and its lookups scan the list by alias.
' CleanUpAliases turns aliases into usable VB identifiers, and InsertColumnLayoutBrackets wraps
' the actual names in delimiters. CRFileStructureItem pairs a layout with a join key and
' serializes both by name, and CRFileStructureItems stores those pairs, finds them by join key and
' reports Add and update failures through LastError.
Imports System
Imports System.Collections
Imports Microsoft.VisualBasic
Imports System.Runtime.Serialization


''' <summary>
''' Ordered list of FileStructure entries kept in the inherited InnerList, with every lookup a
''' linear scan. By-alias members compare AliasColumnName, while the bracket and case helpers
''' rewrite ActualColumnName. The Serializable mark matters because CRFileStructureItem writes its
''' CRFs field into the serialization stream.
''' </summary>
<Serializable()> _
Public Class CRFileStructure
    Inherits CollectionBase

    ''' <summary>
    ''' Appends the given entry as is, with no check for Nothing or for an alias already present,
    ''' and returns the same reference so the caller can keep setting its properties.
    ''' </summary>
    Public Function Add(ByVal Value As FileStructure) As FileStructure

        InnerList.Add(Value)
        Return Value

    End Function
    ''' <summary>
    ''' Builds a new entry with Action "None", ShouldRead and ShouldWrite True and AsExpression
    ''' False; Tag, FixSingleQuote, Code and Ordinal keep whatever a new FileStructure starts with.
    ''' The alias argument comes before the actual name.
    ''' </summary>
    Public Function Add(ByVal AliasColumnName As String, ByVal ActualColumnName As String, ByVal IsKey As Boolean, ByVal Datatype As String, ByVal ColumnSize As Integer, ByVal ColumnDecs As Integer, ByVal Comments As String) As FileStructure

        Dim oFs As FileStructure
        oFs = New FileStructure
        oFs.ActualColumnName = ActualColumnName
        oFs.AliasColumnName = AliasColumnName
        oFs.IsKey = IsKey
        oFs.ColumnDecs = ColumnDecs
        oFs.ColumnSize = ColumnSize
        oFs.Comments = Comments
        oFs.Datatype = Datatype
        oFs.Action = "None"
        oFs.ShouldRead = True
        oFs.ShouldWrite = True
        oFs.AsExpression = False
        InnerList.Add(oFs)
        Return oFs

    End Function
    ''' <summary>
    ''' Same as the seven-argument form except that Action comes from the caller instead of being
    ''' "None".
    ''' </summary>
    Public Function Add(ByVal AliasColumnName As String, ByVal ActualColumnName As String, ByVal IsKey As Boolean, ByVal Datatype As String, ByVal ColumnSize As Integer, ByVal ColumnDecs As Integer, ByVal Comments As String, ByVal Action As String) As FileStructure

        Dim oFs As FileStructure
        oFs = New FileStructure
        oFs.ActualColumnName = ActualColumnName
        oFs.AliasColumnName = AliasColumnName
        oFs.IsKey = IsKey
        oFs.ColumnDecs = ColumnDecs
        oFs.ColumnSize = ColumnSize
        oFs.Comments = Comments
        oFs.Datatype = Datatype
        oFs.Action = Action
        oFs.ShouldRead = True
        oFs.ShouldWrite = True
        oFs.AsExpression = False
        InnerList.Add(oFs)
        Return oFs

    End Function
    ''' <summary>
    ''' Takes ShouldRead and ShouldWrite from the caller; AsExpression is still forced to False.
    ''' </summary>
    Public Function Add(ByVal AliasColumnName As String, ByVal ActualColumnName As String, ByVal IsKey As Boolean, ByVal Datatype As String, ByVal ColumnSize As Integer, ByVal ColumnDecs As Integer, ByVal Comments As String, ByVal Action As String, ByVal ShouldRead As Boolean, ByVal ShouldWrite As Boolean) As FileStructure

        Dim oFs As FileStructure
        oFs = New FileStructure
        oFs.ActualColumnName = ActualColumnName
        oFs.AliasColumnName = AliasColumnName
        oFs.IsKey = IsKey
        oFs.ColumnDecs = ColumnDecs
        oFs.ColumnSize = ColumnSize
        oFs.Comments = Comments
        oFs.Datatype = Datatype
        oFs.Action = Action
        oFs.ShouldRead = ShouldRead
        oFs.ShouldWrite = ShouldWrite
        oFs.AsExpression = False
        InnerList.Add(oFs)
        Return oFs

    End Function
    ''' <summary>
    ''' The only Add that sets Tag and FixSingleQuote, and AsExpression stays False. An
    ''' eleven-argument call ending in a Boolean binds to the AsExpression overload below, not to
    ''' this one.
    ''' </summary>
    Public Function Add(ByVal AliasColumnName As String, ByVal ActualColumnName As String, ByVal IsKey As Boolean, ByVal Datatype As String, ByVal ColumnSize As Integer, ByVal ColumnDecs As Integer, ByVal Comments As String, ByVal Action As String, ByVal ShouldRead As Boolean, ByVal ShouldWrite As Boolean, ByVal Tag As String, ByVal FixSingleQuote As Boolean) As FileStructure

        Dim oFs As FileStructure
        oFs = New FileStructure
        oFs.ActualColumnName = ActualColumnName
        oFs.AliasColumnName = AliasColumnName
        oFs.IsKey = IsKey
        oFs.ColumnDecs = ColumnDecs
        oFs.ColumnSize = ColumnSize
        oFs.Comments = Comments
        oFs.Datatype = Datatype
        oFs.Action = Action
        oFs.ShouldRead = ShouldRead
        oFs.ShouldWrite = ShouldWrite
        oFs.AsExpression = False
        oFs.Tag = Tag
        oFs.FixSingleQuote = FixSingleQuote
        InnerList.Add(oFs)
        Return oFs

    End Function

    ''' <summary>
    ''' The only Add that lets AsExpression be True; Tag and FixSingleQuote are not set here.
    ''' </summary>
    Public Function Add(ByVal AliasColumnName As String, ByVal ActualColumnName As String, ByVal IsKey As Boolean, ByVal Datatype As String, ByVal ColumnSize As Integer, ByVal ColumnDecs As Integer, ByVal Comments As String, ByVal Action As String, ByVal ShouldRead As Boolean, ByVal ShouldWrite As Boolean, ByVal AsExpression As Boolean) As FileStructure

        Dim oFs As FileStructure
        oFs = New FileStructure
        oFs.ActualColumnName = ActualColumnName
        oFs.AliasColumnName = AliasColumnName
        oFs.IsKey = IsKey
        oFs.ColumnDecs = ColumnDecs
        oFs.ColumnSize = ColumnSize
        oFs.Comments = Comments
        oFs.Datatype = Datatype
        oFs.Action = Action
        oFs.ShouldRead = ShouldRead
        oFs.ShouldWrite = ShouldWrite
        oFs.AsExpression = AsExpression
        InnerList.Add(oFs)
        Return oFs

    End Function

    ''' <summary>
    ''' Copies each entry field by field into a fresh FileStructure and adds it through Add, so the
    ''' clone keeps the source order. Setting a property on a cloned column leaves the source column
    ''' untouched. Any FileStructure field not listed in this loop is not carried over to the clone.
    ''' </summary>
    Public Function Clone() As CRFileStructure

        Try
            Clone = New CRFileStructure
            For Each oItem As FileStructure In InnerList

                Dim oFsClone As FileStructure
                oFsClone = New FileStructure

                oFsClone.Action = oItem.Action
                oFsClone.ActualColumnName = oItem.ActualColumnName
                oFsClone.AliasColumnName = oItem.AliasColumnName
                oFsClone.AsExpression = oItem.AsExpression
                oFsClone.Code = oItem.Code
                oFsClone.ColumnDecs = oItem.ColumnDecs
                oFsClone.ColumnSize = oItem.ColumnSize
                oFsClone.Comments = oItem.Comments
                oFsClone.Datatype = oItem.Datatype
                oFsClone.IsKey = oItem.IsKey
                oFsClone.ShouldRead = oItem.ShouldRead
                oFsClone.ShouldWrite = oItem.ShouldWrite
                oFsClone.Tag = oItem.Tag
                oFsClone.FixSingleQuote = oItem.FixSingleQuote
                oFsClone.Ordinal = oItem.Ordinal
                Clone.Add(oFsClone)

            Next
        Catch ex As Exception
            Throw ex
        Finally
            If Clone Is Nothing Then
                Clone = New CRFileStructure
            End If
        End Try

    End Function
    ''' <summary>
    ''' Gives the same value as the inherited Count.
    ''' </summary>
    Public Function StructureItemCount() As Integer

        StructureItemCount = InnerList.Count

    End Function
    ''' <summary>
    ''' Positional access; an index outside 0..Count-1 throws from the underlying list. The setter
    ''' replaces the entry in place without looking at its alias.
    ''' </summary>
    Default Public Property Item(ByVal idx As Integer) As FileStructure
        Get
            Return InnerList.Item(idx)
        End Get
        Set(ByVal Value As FileStructure)
            InnerList(idx) = Value
        End Set
    End Property
    ''' <summary>
    ''' Finds an entry by alias. lIdx is overwritten on every hit, so with duplicate aliases the
    ''' later duplicate is returned: for aliases A, B, A, looking up "A" gives the third entry. No
    ''' match returns Nothing.
    ''' </summary>
    Public Function ItemData(ByVal Index As String) As FileStructure


        Dim label As FileStructure
        Dim lIdx As Integer = -1
        For Each label In InnerList
            If label.AliasColumnName = Index Then
                lIdx = InnerList.IndexOf(label)
            End If
        Next
        If lIdx <> -1 Then
            label = CType(InnerList(lIdx), FileStructure)
        Else
            label = Nothing
        End If
        Return label

    End Function
    ''' <summary>
    ''' Position of this entry by the list's own equality test, or -1 when it is absent.
    ''' </summary>
    Public Function IndexOf(ByVal str As FileStructure) As Integer

        Return InnerList.IndexOf(str)

    End Function
    ''' <summary>
    ''' Same last-match scan as ItemData by alias, but returns the position, or -1 when no alias
    ''' matches.
    ''' </summary>
    Public Function IndexOf(ByVal AliasColumn As String) As Integer

        Dim lIdx As Integer = -1
        For Each label As FileStructure In InnerList
            If label.AliasColumnName = AliasColumn Then
                lIdx = InnerList.IndexOf(label)
            End If
        Next
        Return lIdx

    End Function
    ''' <summary>
    ''' Returns the stored entry equal to the argument. An entry not in the list gives index -1, and
    ''' the read then throws instead of returning Nothing.
    ''' </summary>
    Public Function ItemData(ByVal str As FileStructure) As FileStructure

        Dim lIdx As Integer = InnerList.IndexOf(str)
        Return InnerList.Item(lIdx)

    End Function

    ''' <summary>
    ''' Removes the first occurrence of the given entry; the underlying Remove ignores an entry that
    ''' is not in the list.
    ''' </summary>
    Public Sub Remove(ByVal str As FileStructure)

        InnerList.Remove(str)

    End Sub
    ''' <summary>
    ''' Removes the entry with the last matching alias and returns it. It returns Nothing when no
    ''' alias matches, which lets callers tell whether anything was removed.
    ''' </summary>
    Public Function Remove(ByVal Index As String) As FileStructure


        Dim lIdx As Integer = -1
        Dim label As FileStructure
        For Each la As FileStructure In InnerList
            If la.AliasColumnName = Index Then
                lIdx = InnerList.IndexOf(la)
            End If
        Next
        If lIdx <> -1 Then
            label = CType(InnerList(lIdx), FileStructure)
            If Not label Is Nothing Then
                InnerList.Remove(label)
            End If
        End If
        Return label

    End Function
    ''' <summary>
    ''' Index must be in 0..Count-1 or the read throws. Removal goes by position, so if the same
    ''' column object also sits at an earlier index, only the entry at Index is removed.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)

        Dim label As FileStructure = CType(InnerList(Index), FileStructure)

        If Not label Is Nothing Then
            InnerList.RemoveAt(Index)
        End If

    End Sub
    ''' <summary>
    ''' Rewrites every alias into a usable VB identifier in three ordered steps: suffix reserved
    ''' words, prefix a leading digit, then turn invalid characters into underscores. "Date" becomes
    ''' "Date_". "2nd Qty%" passes the keyword test, then becomes "_2nd Qty%", then "_2nd_Qty%",
    ''' then "_2nd_Qty_".
    ''' </summary>
    Public Sub CleanUpAliases()

        Try
            Dim htWords As Hashtable
            ' The table is rebuilt on each call. Lookups upper-case the alias because the keys are
            ' upper case and a default Hashtable compares keys case-sensitively.
            htWords = BuildKeywordArray()
            Dim i As Integer
            ' A Nothing alias throws at ToUpper, and the outer Catch swallows it. That ends the
            ' pass, so columns after it keep their old aliases.
            For Each oItem As FileStructure In InnerList

                If htWords IsNot Nothing Then
                    If htWords.Item(oItem.AliasColumnName.ToUpper) IsNot Nothing Then
                        oItem.AliasColumnName = oItem.AliasColumnName & "_"
                    End If
                End If
                ' Runs after the keyword step, so a suffixed name such as "1st_" still gets the
                ' leading underscore.
                If IsFirstCharNumeric(oItem.AliasColumnName) Then
                    oItem.AliasColumnName = "_" & oItem.AliasColumnName
                End If
                If Not IsValidVBWord(oItem.AliasColumnName) Then
                    ' Spaces are replaced in one call first, and the character scan below runs
                    ' only if something else is still invalid.
                    oItem.AliasColumnName = oItem.AliasColumnName.Replace(" ", "_")
                    If Not IsValidVBWord(oItem.AliasColumnName) Then
                        ' Each bad character becomes exactly one underscore, so the length never
                        ' changes and the bound fixed at loop start stays valid. Replace also
                        ' clears every copy of that character in one step.
                        For i = 0 To oItem.AliasColumnName.Length - 1
                            Try
                                If Not IsValidVBWord(oItem.AliasColumnName.Chars(i)) Then
                                    oItem.AliasColumnName = oItem.AliasColumnName.Replace(oItem.AliasColumnName.Chars(i), "_")
                                End If
                            Catch ex As Exception

                            End Try
                        Next
                    End If
                End If

            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Wraps each ActualColumnName in sFront and sBack, treating dots as separators so each part of
    ''' a qualified name is wrapped on its own; with "[" and "]", "dbo.Orders.Qty" becomes
    ''' "[dbo].[Orders].[Qty]". A part that already has one side gets only the missing side, so a
    ''' second call adds nothing. Aliases are not touched.
    ''' </summary>
    Public Sub InsertColumnLayoutBrackets(ByVal sFront As String, ByVal sBack As String)

        Try
            Dim sColName As String
            Dim mySepChar As Char
            mySepChar = CType(".", Char)
            Dim jdx As Integer
            Dim sPart As String
            Dim sParts As String()
            Dim upBound As Integer
            ' An exception, such as a Nothing ActualColumnName reaching Trim, ends the whole pass
            ' through the outer Catch. Columns already handled keep their new names.
            For Each oItem As FileStructure In InnerList
                sColName = oItem.ActualColumnName
                If InStr(sColName, ".") > 0 Then

                    sParts = sColName.Split(mySepChar)
                    For jdx = 0 To sParts.GetUpperBound(0)
                        sPart = sParts(jdx)
                        ' Blank parts, as between the dots of "a..b", are stored back unchanged,
                        ' so the rebuilt name keeps the same number of dots.
                        If sPart.Trim <> "" Then
                            If sPart.StartsWith(sFront) = False Then
                                sPart = sFront.Trim & sPart
                            End If
                            If sPart.EndsWith(sBack) = False Then
                                sPart = sPart & sBack.Trim
                            End If
                        End If
                        sParts(jdx) = sPart
                    Next
                    Try
                        upBound = sParts.GetUpperBound(0)
                        sColName = ""
                        ' Rejoins the parts with a dot between each pair and none after the last.
                        For jdx = 0 To sParts.GetUpperBound(0)
                            sColName = sColName & sParts(jdx)
                            If jdx < upBound Then
                                sColName = sColName & "."
                            End If
                        Next
                    Catch ex As Exception

                    End Try

                Else
                    ' An empty or all-blank name stays as it is rather than becoming a bare pair
                    ' of delimiters.
                    If sColName.Trim <> "" Then
                        If sColName.StartsWith(sFront) = False Then
                            sColName = sFront.Trim & sColName
                        End If
                        If sColName.EndsWith(sBack) = False Then
                            sColName = sColName & sBack.Trim
                        End If
                    End If
                End If

                oItem.ActualColumnName = sColName
            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Upper-cases ActualColumnName, the name in the file or database, of every column. Aliases,
    ''' which mappings and code refer to, stay as they are. A Nothing name is left Nothing.
    ''' </summary>
    Public Sub UpperCaseColumns()

        For Each oItem As FileStructure In InnerList
            If oItem.ActualColumnName IsNot Nothing Then
                oItem.ActualColumnName = oItem.ActualColumnName.ToUpper
            End If
        Next

    End Sub
    ''' <summary>
    ''' Lower-cases ActualColumnName of every column, as UpperCaseColumns does.
    ''' </summary>
    Public Sub LowerCaseColumns()

        For Each oItem As FileStructure In InnerList
            If oItem.ActualColumnName IsNot Nothing Then
                oItem.ActualColumnName = oItem.ActualColumnName.ToLower
            End If
        Next

    End Sub
    ''' <summary>
    ''' Sets FixSingleQuote ("Refactor Single Quote(s)" in the layout grid) on every text column
    ''' (Char, String, Varchar), so the SQL written for them allows for embedded single quotes. Other
    ''' columns keep their setting.
    ''' </summary>
    Public Sub RefactorAllStrings()

        For Each oItem As FileStructure In InnerList
            Select Case oItem.Datatype
                Case "Char", "String", "Varchar"
                    oItem.FixSingleQuote = True
            End Select
        Next

    End Sub
    ''' <summary>
    ''' True when every character is a letter A-Z or a-z, a digit or an underscore. The Like pattern
    ''' matches any text holding at least one other character, and the result is negated. An empty
    ''' string has no such character, so it counts as valid.
    ''' </summary>
    Public Function IsValidVBWord(ByVal stext As String) As Boolean

        Return Not stext Like "*[!a-zA-Z0-9_]*"

    End Function
    ''' <summary>
    ''' Single-character form used by the character scan in CleanUpAliases.
    ''' </summary>
    Public Function IsValidVBWord(ByVal stext As Char) As Boolean

        Return Not CStr(stext) Like "*[!a-zA-Z0-9_]*"

    End Function
    ''' <summary>
    ''' Falls through to the Boolean default, False, for Nothing or empty text.
    ''' </summary>
    Public Function IsFirstCharNumeric(ByVal stext As String) As Boolean
        If stext IsNot Nothing AndAlso stext.Length > 0 Then
            Return IsNumeric(stext.Chars(0))
        End If
    End Function
    ''' <summary>
    ''' Reserved words an alias must not equal: VB keywords, type and conversion names, and SQL
    ''' keywords and functions. Only key presence is tested, and the value 1 is never read. Keys
    ''' must stay upper case to match the upper-cased lookup, and unique, because Hashtable.Add
    ''' throws on a duplicate key.
    ''' </summary>
    Private Function BuildKeywordArray() As Hashtable

        BuildKeywordArray = New Hashtable

        BuildKeywordArray.Add("NEW", 1)
        BuildKeywordArray.Add("DIM", 1)
        BuildKeywordArray.Add("AS", 1)
        BuildKeywordArray.Add("REDIM", 1)
        BuildKeywordArray.Add("PRESERVE", 1)
        BuildKeywordArray.Add("IF", 1)
        BuildKeywordArray.Add("THEN", 1)
        BuildKeywordArray.Add("ELSE", 1)
        BuildKeywordArray.Add("ELSEIF", 1)
        BuildKeywordArray.Add("END", 1)
        BuildKeywordArray.Add("ENDIF", 1)
        BuildKeywordArray.Add("DO", 1)
        BuildKeywordArray.Add("WHILE", 1)
        BuildKeywordArray.Add("UNTIL", 1)
        BuildKeywordArray.Add("LOOP", 1)
        BuildKeywordArray.Add("FOR", 1)
        BuildKeywordArray.Add("NEXT", 1)
        BuildKeywordArray.Add("EACH", 1)
        BuildKeywordArray.Add("TO", 1)
        BuildKeywordArray.Add("ERASE", 1)
        BuildKeywordArray.Add("GOTO", 1)
        BuildKeywordArray.Add("EXIT", 1)
        BuildKeywordArray.Add("STOP", 1)
        BuildKeywordArray.Add("WITH", 1)
        BuildKeywordArray.Add("SELECT", 1)
        BuildKeywordArray.Add("CASE", 1)
        BuildKeywordArray.Add("CALL", 1)
        BuildKeywordArray.Add("ON", 1)
        BuildKeywordArray.Add("ERROR", 1)
        BuildKeywordArray.Add("RESUME", 1)
        BuildKeywordArray.Add("TRY", 1)
        BuildKeywordArray.Add("CATCH", 1)
        BuildKeywordArray.Add("FINALLY", 1)
        BuildKeywordArray.Add("NOTHING", 1)
        BuildKeywordArray.Add("BOOLEAN", 1)
        BuildKeywordArray.Add("BYTE", 1)
        BuildKeywordArray.Add("CHAR", 1)
        BuildKeywordArray.Add("DATE", 1)
        BuildKeywordArray.Add("DECIMAL", 1)
        BuildKeywordArray.Add("DOUBLE", 1)
        BuildKeywordArray.Add("INTEGER", 1)
        BuildKeywordArray.Add("LONG", 1)
        BuildKeywordArray.Add("OBJECT", 1)
        BuildKeywordArray.Add("SHORT", 1)
        BuildKeywordArray.Add("SINGLE", 1)
        BuildKeywordArray.Add("STRING", 1)
        BuildKeywordArray.Add("NOT", 1)
        BuildKeywordArray.Add("AND", 1)
        BuildKeywordArray.Add("OR", 1)
        BuildKeywordArray.Add("XOR", 1)
        BuildKeywordArray.Add("ANDALSO", 1)
        BuildKeywordArray.Add("ORELSE", 1)
        BuildKeywordArray.Add("MOD", 1)
        BuildKeywordArray.Add("LIKE", 1)
        BuildKeywordArray.Add("IS", 1)
        BuildKeywordArray.Add("RETURN", 1)
        BuildKeywordArray.Add("TRUE", 1)
        BuildKeywordArray.Add("FALSE", 1)
        BuildKeywordArray.Add("ME", 1)
        BuildKeywordArray.Add("SUB", 1)
        BuildKeywordArray.Add("FUNCTION", 1)
        BuildKeywordArray.Add("DECLARE", 1)
        BuildKeywordArray.Add("GET", 1)
        BuildKeywordArray.Add("SET", 1)
        BuildKeywordArray.Add("PROPERTY", 1)
        BuildKeywordArray.Add("PRIVATE", 1)
        BuildKeywordArray.Add("PROTECTED", 1)
        BuildKeywordArray.Add("PUBLIC", 1)
        BuildKeywordArray.Add("SHARED", 1)
        BuildKeywordArray.Add("SHADOWS", 1)
        BuildKeywordArray.Add("STATIC", 1)
        BuildKeywordArray.Add("CLASS", 1)
        BuildKeywordArray.Add("DELEGATE", 1)
        BuildKeywordArray.Add("ENUM", 1)
        BuildKeywordArray.Add("MODULE", 1)
        BuildKeywordArray.Add("NAMESPACE", 1)
        BuildKeywordArray.Add("STRUCTURE", 1)
        BuildKeywordArray.Add("ADDHANDLER", 1)
        BuildKeywordArray.Add("REMOVEHANDLER", 1)
        BuildKeywordArray.Add("EVENT", 1)
        BuildKeywordArray.Add("RAISEEVENT", 1)
        BuildKeywordArray.Add("INHERITS", 1)
        BuildKeywordArray.Add("MUSTINHERIT", 1)
        BuildKeywordArray.Add("MUSTOVERRIDE", 1)
        BuildKeywordArray.Add("MYBASE", 1)
        BuildKeywordArray.Add("MYCLASS", 1)
        BuildKeywordArray.Add("NOTINHERITABLE", 1)
        BuildKeywordArray.Add("NOTOVERRIDABLE", 1)
        BuildKeywordArray.Add("OVERLOADS", 1)
        BuildKeywordArray.Add("OVERRIDABLE", 1)
        BuildKeywordArray.Add("OVERRIDES", 1)
        BuildKeywordArray.Add("OPTION", 1)
        BuildKeywordArray.Add("EXPLICIT", 1)
        BuildKeywordArray.Add("STRICT", 1)
        BuildKeywordArray.Add("COMPARE", 1)
        BuildKeywordArray.Add("CBOOL", 1)
        BuildKeywordArray.Add("CBYTE", 1)
        BuildKeywordArray.Add("CCHAR", 1)
        BuildKeywordArray.Add("CDATE", 1)
        BuildKeywordArray.Add("CDBL", 1)
        BuildKeywordArray.Add("CDEC", 1)
        BuildKeywordArray.Add("CINT", 1)
        BuildKeywordArray.Add("CLNG", 1)
        BuildKeywordArray.Add("COBJ", 1)
        BuildKeywordArray.Add("CSHORT", 1)
        BuildKeywordArray.Add("CSNG", 1)
        BuildKeywordArray.Add("CSTR", 1)
        BuildKeywordArray.Add("CTYPE", 1)
        BuildKeywordArray.Add("IMPLEMENTS", 1)
        BuildKeywordArray.Add("SYSTEM", 1)
        BuildKeywordArray.Add("MICROSOFT", 1)
        BuildKeywordArray.Add("DELETE", 1)
        BuildKeywordArray.Add("UPDATE", 1)
        BuildKeywordArray.Add("INSERT", 1)
        BuildKeywordArray.Add("FROM", 1)
        BuildKeywordArray.Add("INTO", 1)
        BuildKeywordArray.Add("NULL", 1)
        BuildKeywordArray.Add("VALUES", 1)
        BuildKeywordArray.Add("ALL", 1)
        BuildKeywordArray.Add("DISTINCT", 1)
        BuildKeywordArray.Add("WHERE", 1)
        BuildKeywordArray.Add("HAVING", 1)
        BuildKeywordArray.Add("IN", 1)
        BuildKeywordArray.Add("BETWEEN", 1)
        BuildKeywordArray.Add("COUNT", 1)
        BuildKeywordArray.Add("MIN", 1)
        BuildKeywordArray.Add("MAX", 1)
        BuildKeywordArray.Add("AVG", 1)
        BuildKeywordArray.Add("GROUP", 1)
        BuildKeywordArray.Add("ORDER", 1)
        BuildKeywordArray.Add("BY", 1)
        BuildKeywordArray.Add("USER", 1)
        BuildKeywordArray.Add("ASC", 1)
        BuildKeywordArray.Add("DESC", 1)
        BuildKeywordArray.Add("INNER", 1)
        BuildKeywordArray.Add("OUTER", 1)
        BuildKeywordArray.Add("JOIN", 1)
        BuildKeywordArray.Add("LEFT", 1)
        BuildKeywordArray.Add("RIGHT", 1)
        BuildKeywordArray.Add("TIMESTAMP", 1)
        BuildKeywordArray.Add("VARCHAR", 1)
        BuildKeywordArray.Add("VARCHAR2", 1)
        BuildKeywordArray.Add("DATETIME", 1)
        BuildKeywordArray.Add("CHAR_LENGTH", 1)
        BuildKeywordArray.Add("CONCAT", 1)
        BuildKeywordArray.Add("DIFFERENCE", 1)
        BuildKeywordArray.Add("LCASE", 1)
        BuildKeywordArray.Add("LEN", 1)
        BuildKeywordArray.Add("LENGTH", 1)
        BuildKeywordArray.Add("LOCATE", 1)
        BuildKeywordArray.Add("LTRIM", 1)
        BuildKeywordArray.Add("RTRIM", 1)
        BuildKeywordArray.Add("TRIM", 1)
        BuildKeywordArray.Add("REPLACE", 1)
        BuildKeywordArray.Add("SUBSTRING", 1)
        BuildKeywordArray.Add("ABS", 1)
        BuildKeywordArray.Add("ACOS", 1)
        BuildKeywordArray.Add("ASIN", 1)
        BuildKeywordArray.Add("ATAN", 1)
        BuildKeywordArray.Add("CEILING", 1)
        BuildKeywordArray.Add("COS", 1)
        BuildKeywordArray.Add("FLOOR", 1)
        BuildKeywordArray.Add("ROUND", 1)
        BuildKeywordArray.Add("SIGN", 1)
        BuildKeywordArray.Add("SQRT", 1)
        BuildKeywordArray.Add("TRUNCATE", 1)
        BuildKeywordArray.Add("CURRENT_DATE", 1)
        BuildKeywordArray.Add("CURRENT_TIME", 1)
        BuildKeywordArray.Add("CURDATE", 1)
        BuildKeywordArray.Add("CURTIME", 1)
        BuildKeywordArray.Add("HOUR", 1)
        BuildKeywordArray.Add("MINUTE", 1)
        BuildKeywordArray.Add("MONTH", 1)
        BuildKeywordArray.Add("DAY", 1)
        BuildKeywordArray.Add("YEAR", 1)
        BuildKeywordArray.Add("QUARTER", 1)
        BuildKeywordArray.Add("DAYOFYEAR", 1)
        BuildKeywordArray.Add("CATALOG", 1)
        BuildKeywordArray.Add("GRANT", 1)
        BuildKeywordArray.Add("SIZE", 1)
        BuildKeywordArray.Add("TABLE", 1)
        BuildKeywordArray.Add("VIEW", 1)
        BuildKeywordArray.Add("KEY", 1)
        BuildKeywordArray.Add("INDEX", 1)
        BuildKeywordArray.Add("PRIMARY", 1)
        BuildKeywordArray.Add("UNION", 1)
        BuildKeywordArray.Add("MERGE", 1)


    End Function

End Class
''' <summary>
''' Pairs one column layout with the join key it is filed under in CRFileStructureItems. It
''' serializes itself through ISerializable under the names "CRFs" and "JoinKey", and the reading
''' constructor must use the same names.
''' </summary>
<Serializable()> _
Public Class CRFileStructureItem
    Implements ISerializable

    ''' <summary>
    ''' Layout for this key. The no-argument constructor gives an empty one, but deserialization can
    ''' leave it Nothing.
    ''' </summary>
    Public CRFs As CRFileStructure
    ''' <summary>
    ''' The key that the by-key lookups in CRFileStructureItems compare against.
    ''' </summary>
    Public JoinKey As String

    Public Sub New()

        Me.CRFs = New CRFileStructure
        JoinKey = ""

    End Sub
    ''' <summary>
    ''' Stores the caller's layout reference rather than a copy, so later edits to that layout show
    ''' through this item.
    ''' </summary>
    Public Sub New(ByVal cCRFs As CRFileStructure, ByVal Key As String)

        Me.CRFs = cCRFs
        JoinKey = Key

    End Sub

    ''' <summary>
    ''' Each value is read in its own Try, so a stream missing one entry still yields an object,
    ''' with that field set to Nothing, instead of failing the whole read.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            CRFs = DirectCast(info.GetValue("CRFs", GetType(CRFileStructure)), CRFileStructure)
        Catch ex As Exception
            CRFs = Nothing
        End Try
        Try
            JoinKey = CStr(info.GetValue("JoinKey", GetType(String)))
        Catch ex As Exception
            JoinKey = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Writes both fields by name. The layout is serialized whole, which requires CRFileStructure
    ''' and every entry in it to be serializable.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

        info.AddValue("CRFs", CRFs)
        info.AddValue("JoinKey", JoinKey)

    End Sub

End Class
''' <summary>
''' Ordered list of CRFileStructureItem found by JoinKey. Add and UpdateStructure report failure
''' through a Boolean and LastError instead of throwing. The lookups return Nothing or -1, or throw
''' for a bad position.
''' </summary>
<Serializable()> _
Public Class CRFileStructureItems

    Inherits CollectionBase

    ''' <summary>
    ''' Message from the last Add or UpdateStructure call, which is "" after a success; other
    ''' members leave it unchanged.
    ''' </summary>
    Private m_LastError As String

    Public Sub New()
        MyBase.New()

    End Sub

    Public ReadOnly Property LastError() As String
        Get
            LastError = m_LastError
        End Get

    End Property
    ''' <summary>
    ''' A duplicate JoinKey is not rejected, so two items may share a key, and the by-key lookups
    ''' then find the later one.
    ''' </summary>
    Public Function Add(ByVal Value As CRFileStructureItem) As Boolean

        Dim lRetval As Boolean = True

        m_LastError = ""
        Try
            InnerList.Add(Value)
        Catch ex As Exception
            m_LastError = ex.Message
            lRetval = False
        Finally

        End Try

        Return lRetval

    End Function
    ''' <summary>
    ''' Wraps the layout and key in a new item and hands it to the other Add, whose result and
    ''' LastError become this call's.
    ''' </summary>
    Public Function Add(ByVal iCRFs As CRFileStructure, ByVal Key As String) As Boolean

        Dim oItem As CRFileStructureItem
        Dim lRetval As Boolean = True
        m_LastError = ""
        Try
            oItem = New CRFileStructureItem(iCRFs, Key)
            If Not oItem Is Nothing Then
                Return Add(oItem)
            Else
                lRetval = False
                m_LastError = "Unable to create new CRFileStructureItem Instance"
            End If
        Catch ex As Exception
            lRetval = False
            m_LastError = ex.Message
        Finally

        End Try

        Return lRetval

    End Function
    Public Function ItemCount() As Integer

        ItemCount = InnerList.Count

    End Function
    Default Public Property Item(ByVal idx As Integer) As CRFileStructureItem
        Get
            Return InnerList.Item(idx)
        End Get
        Set(ByVal Value As CRFileStructureItem)
            InnerList(idx) = Value
        End Set
    End Property
    ''' <summary>
    ''' Same last-match scan on JoinKey, returning Nothing when no key matches.
    ''' </summary>
    Public Function ItemData(ByVal Index As String) As CRFileStructureItem


        Dim oItem As CRFileStructureItem
        Dim lIdx As Integer = -1
        For Each oItem In InnerList
            If oItem.JoinKey = Index Then
                lIdx = InnerList.IndexOf(oItem)
            End If
        Next
        If lIdx <> -1 Then
            oItem = CType(InnerList(lIdx), CRFileStructureItem)
        Else
            oItem = Nothing
        End If
        Return oItem

    End Function
    ''' <summary>
    ''' Positional read; an index outside 0..Count-1 throws.
    ''' </summary>
    Public Function ItemData(ByVal Index As Integer) As CRFileStructureItem

        Dim oItem As CRFileStructureItem = CType(InnerList(Index), CRFileStructureItem)
        ItemData = oItem

    End Function
    ''' <summary>
    ''' Points the item with this JoinKey (the last one if keys repeat) at crFs without copying it.
    ''' Returns False and sets LastError to "JoinKey does not exist" when no item matches.
    ''' </summary>
    Public Function UpdateStructure(ByVal Index As String, ByVal crFs As CRFileStructure) As Boolean

        Dim lIdx As Integer = -1
        Dim oItem As CRFileStructureItem
        m_LastError = ""
        UpdateStructure = True
        For Each oItem In InnerList
            If oItem.JoinKey = Index Then
                lIdx = InnerList.IndexOf(oItem)
            End If
        Next
        If lIdx <> -1 Then
            CType(InnerList(lIdx), CRFileStructureItem).CRFs = crFs
        Else
            UpdateStructure = False
            m_LastError = "JoinKey does not exist"
        End If

    End Function
    Public Function IndexOf(ByVal str As CRFileStructureItem) As Integer

        Return InnerList.IndexOf(str)

    End Function
    ''' <summary>
    ''' Same last-match scan on JoinKey, returning the position or -1.
    ''' </summary>
    Public Function IndexOf(ByVal sJoinKey As String) As Integer

        Dim lIdx As Integer = -1
        For Each label As CRFileStructureItem In InnerList
            If label.JoinKey = sJoinKey Then
                lIdx = InnerList.IndexOf(label)
            End If
        Next
        Return lIdx

    End Function
    ''' <summary>
    ''' Removes the item with the last matching JoinKey. An unknown key does nothing and sets no
    ''' error.
    ''' </summary>
    Public Sub Remove(ByVal Index As String)


        Dim lIdx As Integer = -1
        Dim label As CRFileStructureItem
        For Each la As CRFileStructureItem In InnerList
            If la.JoinKey = Index Then
                lIdx = InnerList.IndexOf(la)
            End If
        Next
        If lIdx <> -1 Then
            label = CType(InnerList(lIdx), CRFileStructureItem)
        Else
            label = Nothing
        End If
        If Not label Is Nothing Then
            InnerList.Remove(label)
        End If

    End Sub
    ''' <summary>
    ''' Out-of-range indexes leave the list unchanged. Negatives and values above Count return
    ''' early, and Count itself throws on the read, which the empty Catch absorbs.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)

        If Index < 0 Then
            Exit Sub
        End If
        If Index > InnerList.Count Then
            Exit Sub
        End If
        Dim label As CRFileStructureItem
        Try
            label = CType(InnerList(Index), CRFileStructureItem)
            If Not label Is Nothing Then
                InnerList.RemoveAt(Index)
            End If

        Catch ex As Exception

        Finally
            If Not label Is Nothing Then
                label = Nothing
            End If
        End Try

    End Sub


End Class
