' Models selection criteria (a name, a required flag, a type code, an include/exclude sign, a
' comparison operator and up to two values) and an ordered collection of them. A parameter
' persists itself through ISerializable, where each field is read back on its own so one bad or
' missing entry does not stop the rest from loading. GetParameterValueFormattedForCode turns
' Value1 or Value2 into text that is either bare or wrapped in double quotes, depending on the
' type code. The collection gives each parameter an id from its own counter on Add, and converts
' its contents to and from a DataTable. BuildDataTable writes the enums by name and SaveDataTable
' parses those same names back, so column names and enum spellings have to stay in step on both
' sides.
Imports System.Runtime.Serialization

Namespace AldaZo
    ''' <summary>
    ''' One selection criterion; Id stays 0 until the owning collection assigns one in Add or
    ''' SaveDataTable.
    ''' </summary>
    <Serializable()> _
    Public Class SAPSelectionParameter
        Implements System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Identity within a collection; Add, Clone and SaveDataTable all overwrite it with the
        ''' collection's next sequence number.
        ''' </summary>
        Private m_Id As Integer = 0
        Private m_Name As String = ""
        Private m_IsRequired As Boolean = False
        ''' <summary>
        ''' Free-text type code, matched without regard to case or outer spaces in
        ''' GetParameterValueFormattedForCode; Nothing is turned into "" there.
        ''' </summary>
        Private m_Type As String = ""
        Private m_Sign As SAPSelectionParameterSigns = SAPSelectionParameterSigns.Include
        Private m_Operator As SAPSelectionParameterOperators = SAPSelectionParameterOperators.Equals
        Private m_Value1 As String = ""
        Private m_Value2 As String = ""

        ''' <summary>
        ''' Leaves every field at its declared default; Clone and SaveDataTable build parameters
        ''' this way and then set each property.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Sets every field except Id, which stays 0 until the parameter is added to a collection.
        ''' </summary>
        Public Sub New(ByVal pName As String, ByVal pIsRequired As Boolean, ByVal pType As String, ByVal pSign As SAPSelectionParameterSigns, ByVal pOper As SAPSelectionParameterOperators, ByVal pValue1 As String, ByVal pValue2 As String)
            m_Name = pName
            m_IsRequired = pIsRequired
            m_Type = pType
            m_Sign = pSign
            m_Operator = pOper
            m_Value1 = pValue1
            m_Value2 = pValue2
        End Sub

        ''' <summary>
        ''' The numbers are what serialization stores and reads back as Integer, so renumbering
        ''' members changes the meaning of saved data; the member names are what BuildDataTable
        ''' writes and SaveDataTable parses, so renaming a member sends old table text to the Equals
        ''' default.
        ''' </summary>
        Public Enum SAPSelectionParameterOperators
            Equals = 0
            Between = 1
            GreaterThan = 2
            GreaterThanOrEqualTo = 3
            LessThan = 4
            LessThanOrEqualTo = 5
            MatchesPattern = 6
            NotBetween = 7
            NotEquals = 8
            NotMatchesPattern = 9
        End Enum

        ''' <summary>
        ''' Stored by number when serialized and by name in the DataTable; an unrecognised name read
        ''' from a table becomes Include.
        ''' </summary>
        Public Enum SAPSelectionParameterSigns
            Include = 0
            Exclude = 1
        End Enum

        ''' <summary>
        ''' Chooses Value1 or Value2 in GetParameterValueFormattedForCode; any other number yields
        ''' an empty string there.
        ''' </summary>
        Public Enum WhichValue
            One = 0
            Two = 1
        End Enum

#Region "ISerializable Implementation"
        ''' <summary>
        ''' Each key is read in its own Try so a missing or unconvertible entry falls back to a
        ''' default and the others still load; the fallback for m_IsRequired is True, unlike the
        ''' field's declared default of False.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try : m_Id = CType(info.GetValue("m_Id", GetType(Integer)), Integer) : Catch ex As Exception : m_Id = 0 : End Try
            Try : m_Name = CType(info.GetValue("m_Name", GetType(String)), String) : Catch ex As Exception : m_Name = "" : End Try
            Try : m_IsRequired = CType(info.GetValue("m_IsRequired", GetType(Boolean)), Boolean) : Catch ex As Exception : m_IsRequired = True : End Try
            Try : m_Type = CType(info.GetValue("m_Type", GetType(String)), String) : Catch ex As Exception : m_Type = "" : End Try
            ' The stored value is read as an Integer and cast to the enum, so a number outside the
            ' defined members is kept as is rather than rejected.
            Try : m_Sign = CType(info.GetValue("m_Sign", GetType(Integer)), SAPSelectionParameterSigns) : Catch ex As Exception : m_Sign = SAPSelectionParameterSigns.Include : End Try
            Try : m_Operator = CType(info.GetValue("m_Operator", GetType(Integer)), SAPSelectionParameterOperators) : Catch ex As Exception : m_Operator = SAPSelectionParameterOperators.Equals : End Try
            Try : m_Value1 = CType(info.GetValue("m_Value1", GetType(String)), String) : Catch ex As Exception : m_Value1 = "" : End Try
            Try : m_Value2 = CType(info.GetValue("m_Value2", GetType(String)), String) : Catch ex As Exception : m_Value2 = "" : End Try
        End Sub
        ''' <summary>
        ''' Writes eight entries keyed by the field names; the deserialization constructor reads the
        ''' same keys, so renaming a key on one side silently yields the fallback value on load.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("m_Id", m_Id)
            info.AddValue("m_Name", m_Name)
            info.AddValue("m_IsRequired", m_IsRequired)
            info.AddValue("m_Type", m_Type)
            info.AddValue("m_Sign", m_Sign)
            info.AddValue("m_Operator", m_Operator)
            info.AddValue("m_Value1", m_Value1)
            info.AddValue("m_Value2", m_Value2)
        End Sub
#End Region

        Public Property Id() As Integer
            Get
                Return m_Id
            End Get
            Set(ByVal Value As Integer)
                m_Id = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal Value As String)
                m_Name = Value
            End Set
        End Property

        Public Property IsRequired() As Boolean
            Get
                Return m_IsRequired
            End Get
            Set(ByVal Value As Boolean)
                m_IsRequired = Value
            End Set
        End Property


        Public Property Type() As String
            Get
                Return m_Type
            End Get
            Set(ByVal Value As String)
                m_Type = Value
            End Set
        End Property


        Public Property Sign() As SAPSelectionParameterSigns
            Get
                Return m_Sign
            End Get
            Set(ByVal Value As SAPSelectionParameterSigns)
                m_Sign = Value
            End Set
        End Property

        Public Property [Operator]() As SAPSelectionParameterOperators
            Get
                Return m_Operator
            End Get
            Set(ByVal Value As SAPSelectionParameterOperators)
                m_Operator = Value
            End Set
        End Property


        Public Property Value1() As String
            Get
                Return m_Value1
            End Get
            Set(ByVal Value As String)
                m_Value1 = Value
            End Set
        End Property

        Public Property Value2() As String
            Get
                Return m_Value2
            End Get
            Set(ByVal Value As String)
                m_Value2 = Value
            End Set
        End Property

        ''' <summary>
        ''' Picks Value1 or Value2 by Which and either returns it bare or passes it through wrap,
        ''' depending on the trimmed, upper-cased type code. For example, Type " int " with Value1
        ''' "42" gives 42, while Type "char" with Value1 "ABC" gives "ABC" inside double quotes. A
        ''' Nothing type is replaced with "" in the field itself, which then falls into the quoted
        ''' default branch.
        ''' </summary>
        Public Function GetParameterValueFormattedForCode(ByVal Which As WhichValue) As String
            Dim ConcreteValue As String = ""
            If m_Type Is Nothing Then m_Type = ""
            Select Case m_Type.Trim.ToUpper()
                ' BCD, FLOAT, INT, INT1, INT2, ITAB, NUMC, QUAN, DEC, CURR, I, F and P return the
                ' value unquoted; every other listed code is quoted.
                Case "BCD"
                    If Which = WhichValue.One Then ConcreteValue = Me.Value1
                    If Which = WhichValue.Two Then ConcreteValue = Me.Value2
                Case "BYTE"
                    If Which = WhichValue.One Then ConcreteValue = wrap(Me.Value1)
                    If Which = WhichValue.Two Then ConcreteValue = wrap(Me.Value2)
                Case "CHAR"
                    If Which = WhichValue.One Then ConcreteValue = wrap(Me.Value1)
                    If Which = WhichValue.Two Then ConcreteValue = wrap(Me.Value2)
                Case "DATE"
                    If Which = WhichValue.One Then ConcreteValue = wrap(Me.Value1)
                    If Which = WhichValue.Two Then ConcreteValue = wrap(Me.Value2)
                Case "FLOAT"
                    If Which = WhichValue.One Then ConcreteValue = Me.Value1
                    If Which = WhichValue.Two Then ConcreteValue = Me.Value2
                Case "INT"
                    If Which = WhichValue.One Then ConcreteValue = Me.Value1
                    If Which = WhichValue.Two Then ConcreteValue = Me.Value2
                Case "INT1"
                    If Which = WhichValue.One Then ConcreteValue = Me.Value1
                    If Which = WhichValue.Two Then ConcreteValue = Me.Value2
                Case "INT2"
                    If Which = WhichValue.One Then ConcreteValue = Me.Value1
                    If Which = WhichValue.Two Then ConcreteValue = Me.Value2
                Case "ITAB"
                    If Which = WhichValue.One Then ConcreteValue = Me.Value1
                    If Which = WhichValue.Two Then ConcreteValue = Me.Value2
                Case "NUM"
                    If Which = WhichValue.One Then ConcreteValue = wrap(Me.Value1)
                    If Which = WhichValue.Two Then ConcreteValue = wrap(Me.Value2)
                Case "STRING"
                    If Which = WhichValue.One Then ConcreteValue = wrap(Me.Value1)
                    If Which = WhichValue.Two Then ConcreteValue = wrap(Me.Value2)
                Case "TIME"
                    If Which = WhichValue.One Then ConcreteValue = wrap(Me.Value1)
                    If Which = WhichValue.Two Then ConcreteValue = wrap(Me.Value2)
                Case "XMLDATA"
                    If Which = WhichValue.One Then ConcreteValue = wrap(Me.Value1)
                    If Which = WhichValue.Two Then ConcreteValue = wrap(Me.Value2)
                Case "XSTRING"
                    If Which = WhichValue.One Then ConcreteValue = wrap(Me.Value1)
                    If Which = WhichValue.Two Then ConcreteValue = wrap(Me.Value2)
                Case "NUMC"
                    If Which = WhichValue.One Then ConcreteValue = Me.Value1
                    If Which = WhichValue.Two Then ConcreteValue = Me.Value2
                Case "QUAN"
                    If Which = WhichValue.One Then ConcreteValue = Me.Value1
                    If Which = WhichValue.Two Then ConcreteValue = Me.Value2
                Case "UNIT"
                    If Which = WhichValue.One Then ConcreteValue = wrap(Me.Value1)
                    If Which = WhichValue.Two Then ConcreteValue = wrap(Me.Value2)
                Case "DATS"
                    If Which = WhichValue.One Then ConcreteValue = wrap(Me.Value1)
                    If Which = WhichValue.Two Then ConcreteValue = wrap(Me.Value2)
                Case "DEC"
                    If Which = WhichValue.One Then ConcreteValue = Me.Value1
                    If Which = WhichValue.Two Then ConcreteValue = Me.Value2
                Case "CURR"
                    If Which = WhichValue.One Then ConcreteValue = Me.Value1
                    If Which = WhichValue.Two Then ConcreteValue = Me.Value2
                Case "LANG"
                    If Which = WhichValue.One Then ConcreteValue = wrap(Me.Value1)
                    If Which = WhichValue.Two Then ConcreteValue = wrap(Me.Value2)
                Case "C"
                    If Which = WhichValue.One Then ConcreteValue = wrap(Me.Value1)
                    If Which = WhichValue.Two Then ConcreteValue = wrap(Me.Value2)
                Case "I"
                    If Which = WhichValue.One Then ConcreteValue = Me.Value1
                    If Which = WhichValue.Two Then ConcreteValue = Me.Value2
                Case "F"
                    If Which = WhichValue.One Then ConcreteValue = Me.Value1
                    If Which = WhichValue.Two Then ConcreteValue = Me.Value2
                Case "D"
                    If Which = WhichValue.One Then ConcreteValue = wrap(Me.Value1)
                    If Which = WhichValue.Two Then ConcreteValue = wrap(Me.Value2)
                Case "T"
                    If Which = WhichValue.One Then ConcreteValue = wrap(Me.Value1)
                    If Which = WhichValue.Two Then ConcreteValue = wrap(Me.Value2)
                Case "P"
                    If Which = WhichValue.One Then ConcreteValue = Me.Value1
                    If Which = WhichValue.Two Then ConcreteValue = Me.Value2
                Case "N"
                    If Which = WhichValue.One Then ConcreteValue = wrap(Me.Value1)
                    If Which = WhichValue.Two Then ConcreteValue = wrap(Me.Value2)
                ' Any code not listed, including an empty one, is quoted, so a new unquoted type
                ' must be added as its own Case.
                Case Else
                    If Which = WhichValue.One Then ConcreteValue = wrap(Me.Value1)
                    If Which = WhichValue.Two Then ConcreteValue = wrap(Me.Value2)
            End Select

            Return ConcreteValue
        End Function

        ''' <summary>
        ''' Nothing gives an empty string without quotes; a blank or whitespace-only value gives
        ''' just two quote characters, so "   " becomes a pair of quotes with nothing inside.
        ''' Anything else is placed between quotes unchanged, inner quotes included.
        ''' </summary>
        Private Function wrap(ByVal s As String) As String
            ' Chr(34) is the double-quote character.
            Dim WrapCharacters As String = Chr(34).ToString
            If s Is Nothing Then Return ""
            If s.Trim = "" Then Return WrapCharacters & WrapCharacters
            Return WrapCharacters & s & WrapCharacters
        End Function
    End Class

    ''' <summary>
    ''' Ordered list of parameters with ids drawn from its own counter; lookups by id scan the whole
    ''' list.
    ''' </summary>
    <Serializable()> _
    Public Class SAPSelectionParameterCollection
        Inherits CollectionBase

        ''' <summary>
        ''' Last id handed out; starts at 0 and only grows. Clearing the list, including through
        ''' SaveDataTable, does not reset it, so ids keep rising across reloads.
        ''' </summary>
        Public SelectionParameterSequence As Integer

        ''' <summary>
        ''' Replaces any Id the caller set with the next sequence number, so a fresh collection
        ''' numbers its first three additions 1, 2 and 3; Nothing is not stored and is returned as
        ''' Nothing.
        ''' </summary>
        Public Function Add(ByVal Value As SAPSelectionParameter) As SAPSelectionParameter
            If Not Value Is Nothing Then
                Value.Id = Me.GetUniqueId()
                InnerList.Add(Value)
            End If
            Return Value
        End Function

        ''' <summary>
        ''' Increments the counter before returning it, so the first id is 1 and 0 never comes from
        ''' here.
        ''' </summary>
        Public Function GetUniqueId() As Integer
            SelectionParameterSequence += 1
            Return SelectionParameterSequence
        End Function

        ''' <summary>
        ''' Builds new parameter objects field by field, so changing a clone's parameters leaves
        ''' this collection's untouched.
        ''' </summary>
        Public Function Clone() As SAPSelectionParameterCollection

            Dim oc As New SAPSelectionParameterCollection
            Try
                For Each p As SAPSelectionParameter In InnerList
                    Dim np As New SAPSelectionParameter
                    np.Id = p.Id
                    np.Name = p.Name
                    np.IsRequired = p.IsRequired
                    np.Type = p.Type
                    np.Sign = p.Sign
                    np.Operator = p.Operator
                    np.Value1 = p.Value1
                    np.Value2 = p.Value2
                    ' Add reassigns Id, so the clone's ids run 1 to n in list order rather than
                    ' copying the source ids set just above.
                    oc.Add(np)
                Next
            Catch ex As Exception
                Throw ex
            Finally
                If oc Is Nothing Then
                    oc = New SAPSelectionParameterCollection
                End If
            End Try
            Return oc
        End Function

        ''' <summary>
        ''' Same value as the inherited Count.
        ''' </summary>
        Public Function ObjectCount() As Integer
            Return InnerList.Count
        End Function

        ''' <summary>
        ''' Positional access into the list; an index outside 0 to Count-1 throws from the
        ''' underlying ArrayList.
        ''' </summary>
        Default Public Property Item(ByVal idx As Integer) As SAPSelectionParameter
            Get
                Return CType(InnerList.Item(idx), SAPSelectionParameter)
            End Get
            Set(ByVal Value As SAPSelectionParameter)
                InnerList.Item(idx) = Value
            End Set
        End Property

        ''' <summary>
        ''' Scans the entire list without stopping, so if two parameters share an Id the last one
        ''' wins; returns Nothing when no parameter matches.
        ''' </summary>
        Public Function ItemData(ByVal Id As Integer) As SAPSelectionParameter
            Dim i As Integer = -1
            Dim x As SAPSelectionParameter

            For Each x In InnerList
                If x.Id = Id Then
                    ' InnerList.IndexOf returns the first position holding this object, so the
                    ' same instance stored twice resolves to its earlier slot.
                    i = InnerList.IndexOf(x)
                End If
            Next

            If i <> -1 Then
                x = CType(InnerList.Item(i), SAPSelectionParameter)
            Else
                x = Nothing
            End If

            Return x
        End Function

        Public Function IndexOf(ByVal TheObject As SAPSelectionParameter) As Integer
            Dim i As Integer = InnerList.IndexOf(TheObject)
            Return i
        End Function

        ''' <summary>
        ''' Same full scan as ItemData, returning the position of the last parameter with this Id,
        ''' or -1 if none.
        ''' </summary>
        Public Function IndexOf(ByVal Id As Integer) As Integer
            Dim i As Integer = -1
            Dim x As SAPSelectionParameter

            For Each x In InnerList
                If x.Id = Id Then
                    i = InnerList.IndexOf(x)
                End If
            Next

            Return i
        End Function

        ''' <summary>
        ''' Removes the first occurrence of the object and does nothing if it is absent.
        ''' </summary>
        Public Sub Remove(ByVal TheObject As SAPSelectionParameter)
            InnerList.Remove(TheObject)
        End Sub

        ''' <summary>
        ''' Removes the last parameter whose Id matches and whose Name matches ignoring case (Id 3
        ''' with "matnr" removes Id 3 named "MATNR"); returns False when nothing matches. Both Name
        ''' and every stored Name must be non-Nothing, since ToUpper is called on each.
        ''' </summary>
        Public Function Remove(ByVal Id As Integer, ByVal Name As String) As Boolean
            Dim AllOK As Boolean = True

            Dim i As Integer = -1
            Dim x As SAPSelectionParameter
            For Each x In InnerList
                ' And evaluates both sides, so the Name comparison runs even for items whose Id
                ' does not match.
                If x.Id = Id And x.Name.ToUpper = Name.ToUpper Then
                    i = InnerList.IndexOf(x)
                End If
            Next

            If i <> -1 Then
                x = CType(InnerList.Item(i), SAPSelectionParameter)
            Else
                x = Nothing
            End If
            If Not x Is Nothing Then
                InnerList.Remove(x)
            Else
                AllOK = False
            End If

            Return AllOK
        End Function

        ''' <summary>
        ''' An out-of-range Index throws; the removal goes through the object, so if the same
        ''' instance sits at an earlier position that earlier copy is the one removed.
        ''' </summary>
        Public Sub Remove(ByVal Index As Integer)
            Dim x As SAPSelectionParameter = CType(InnerList.Item(Index), SAPSelectionParameter)
            If Not x Is Nothing Then
                InnerList.Remove(x)
            End If
        End Sub

        ''' <summary>
        ''' One row per parameter in list order with seven columns; Id is not included, so ids are
        ''' not carried through the table and SaveDataTable hands out new ones.
        ''' </summary>
        Public Function BuildDataTable() As DataTable
            Dim dt As New DataTable("SAPSelectionParameters")
            Dim row As DataRow
            Dim col As DataColumn

            col = New DataColumn("NAME", GetType(System.String))
            dt.Columns.Add(col)

            col = New DataColumn("ISREQUIRED", GetType(System.Boolean))
            dt.Columns.Add(col)

            col = New DataColumn("TYPE", GetType(System.String))
            dt.Columns.Add(col)

            col = New DataColumn("SIGN", GetType(System.String))
            dt.Columns.Add(col)

            col = New DataColumn("OPERATOR", GetType(System.String))
            dt.Columns.Add(col)

            col = New DataColumn("VALUE1", GetType(System.String))
            dt.Columns.Add(col)

            col = New DataColumn("VALUE2", GetType(System.String))
            dt.Columns.Add(col)

            Dim p As SAPSelectionParameter
            For Each p In InnerList
                row = dt.NewRow
                row("NAME") = p.Name
                row("ISREQUIRED") = p.IsRequired
                row("TYPE") = p.Type
                ' Enums are written by member name (such as "Include" or "GreaterThan"), which is
                ' exactly the text SaveDataTable matches on.
                row("SIGN") = p.Sign.ToString
                row("OPERATOR") = p.Operator.ToString
                row("VALUE1") = p.Value1
                row("VALUE2") = p.Value2
                dt.Rows.Add(row)
            Next

            Return dt
        End Function

        ''' <summary>
        ''' Replaces the whole list with parameters built from the table's rows; a Nothing table
        ''' leaves the list untouched. The table must have all seven columns from BuildDataTable: a
        ''' missing column throws after the list has already been cleared, leaving it empty or
        ''' partly filled.
        ''' </summary>
        Public Sub SaveDataTable(ByVal dt As DataTable)
            If dt Is Nothing Then Return

            Me.InnerList.Clear()

            Dim row As DataRow
            For Each row In dt.Rows
                Dim p As New SAPSelectionParameter

                ' Rows whose NAME is null or blank are skipped entirely and get no id.
                If Not IsDBNull(row("NAME")) AndAlso row("NAME").ToString.Trim <> "" Then
                    ' Takes the next id from the counter, which continues from earlier adds and is
                    ' not reset by the Clear above.
                    p.Id = Me.GetUniqueId()

                    p.Name = CType(row("NAME"), String)

                    If Not IsDBNull(row("ISREQUIRED")) Then
                        p.IsRequired = CType(row("ISREQUIRED"), Boolean)
                    Else
                        p.IsRequired = False
                    End If

                    If Not IsDBNull(row("TYPE")) Then
                        p.Type = CType(row("TYPE"), String)
                    Else
                        ' A null TYPE defaults to "CHAR", which the formatter quotes.
                        p.Type = "CHAR"
                    End If

                    If Not IsDBNull(row("SIGN")) Then
                        ' The name comparison is case-sensitive, so "include" or any other text
                        ' falls back to Include.
                        Select Case row("SIGN").ToString
                            Case "Include" : p.Sign = SAPSelectionParameter.SAPSelectionParameterSigns.Include
                            Case "Exclude" : p.Sign = SAPSelectionParameter.SAPSelectionParameterSigns.Exclude
                            Case Else : p.Sign = SAPSelectionParameter.SAPSelectionParameterSigns.Include
                        End Select
                    Else
                        p.Sign = SAPSelectionParameter.SAPSelectionParameterSigns.Include
                    End If

                    If Not IsDBNull(row("OPERATOR")) Then
                        ' Matched case-sensitively against the operator member names; anything
                        ' unrecognised becomes Equals.
                        Select Case row("OPERATOR").ToString
                            Case "Equals" : p.Operator = SAPSelectionParameter.SAPSelectionParameterOperators.Equals
                            Case "Between" : p.Operator = SAPSelectionParameter.SAPSelectionParameterOperators.Between
                            Case "GreaterThan" : p.Operator = SAPSelectionParameter.SAPSelectionParameterOperators.GreaterThan
                            Case "GreaterThanOrEqualTo" : p.Operator = SAPSelectionParameter.SAPSelectionParameterOperators.GreaterThanOrEqualTo
                            Case "LessThan" : p.Operator = SAPSelectionParameter.SAPSelectionParameterOperators.LessThan
                            Case "LessThanOrEqualTo" : p.Operator = SAPSelectionParameter.SAPSelectionParameterOperators.LessThanOrEqualTo
                            Case "MatchesPattern" : p.Operator = SAPSelectionParameter.SAPSelectionParameterOperators.MatchesPattern
                            Case "NotBetween" : p.Operator = SAPSelectionParameter.SAPSelectionParameterOperators.NotBetween
                            Case "NotEquals" : p.Operator = SAPSelectionParameter.SAPSelectionParameterOperators.NotEquals
                            Case "NotMatchesPattern" : p.Operator = SAPSelectionParameter.SAPSelectionParameterOperators.NotMatchesPattern
                            Case Else : p.Operator = SAPSelectionParameter.SAPSelectionParameterOperators.Equals
                        End Select
                    Else
                        p.Operator = SAPSelectionParameter.SAPSelectionParameterOperators.Equals
                    End If

                    ' Null values become empty strings, so Value1 and Value2 are never Nothing
                    ' after loading from a table.
                    If Not IsDBNull(row("VALUE1")) Then
                        p.Value1 = CType(row("VALUE1"), String)
                    Else
                        p.Value1 = ""
                    End If

                    If Not IsDBNull(row("VALUE2")) Then
                        p.Value2 = CType(row("VALUE2"), String)
                    Else
                        p.Value2 = ""
                    End If

                    Me.InnerList.Add(p)
                End If
            Next
        End Sub
    End Class

End Namespace
