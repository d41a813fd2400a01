' Keeps an in-memory, XML-serializable catalogue of member records (Method, each with a
' ParameterArray of LanriVia entries) and answers lookups over it. Methods wraps the untyped
' InnerList, and every query walks that list front to back. Queries filter by namespace, class,
' member name, canonical name or short name and return either the matching records or, in the
' TriggerList variants, popup entries made by BuildTriggerListItem and deduplicated through a
' temporary Hashtable. Records carry a VISType tag, and the removal methods prune by that tag or
' by namespace. Several methods catch every exception and return an empty or partial list instead
' of throwing.
Imports System.Xml.Serialization
Imports System.Collections

Namespace PrideTec
    ''' <summary>
    ''' Collection of Method records. Add and Item give typed access over InnerList, so the list
    ''' keeps insertion order and each query returns matches in that order.
    ''' </summary>
    <Serializable(), System.Xml.Serialization.XmlIncludeAttribute(GetType(Method))> _
Public Class Methods
        Inherits System.Collections.CollectionBase
        ''' <summary>
        ''' Thread that AbortRemoveThreads inspects and aborts if it is running.
        ''' </summary>
        Private m_RemoveThread As System.Threading.Thread
        ''' <summary>
        ''' Set to True by AbortRemoveThreads before it tries the abort.
        ''' </summary>
        Private m_AbortThread As Boolean
        Public Sub New()
        End Sub

        ''' <summary>
        ''' No duplicate check is made: the same record added twice is stored twice and shows up
        ''' twice in the non-deduplicated queries.
        ''' </summary>
        Public Sub Add(ByVal Value As Method)
            Me.InnerList.Add(Value)
        End Sub

        ''' <summary>
        ''' Appends the other collection's records in their order. A Nothing argument makes
        ''' ArrayList.AddRange throw ArgumentNullException.
        ''' </summary>
        Public Sub AddRange(ByVal MethodArray As Methods)
            Me.InnerList.AddRange(MethodArray)
        End Sub

        Public Function ItemCount() As Integer
            Return Me.InnerList.Count
        End Function

        ''' <summary>
        ''' An index outside 0 to Count-1 throws ArgumentOutOfRangeException from the ArrayList. The
        ''' getter hands back the stored Object as a Method.
        ''' </summary>
        Default Public Property Item(ByVal Index As Integer) As Method
            Get
                Return Me.InnerList(Index)
            End Get
            Set(ByVal Value As Method)
                Me.InnerList(Index) = Value
            End Set
        End Property
        ''' <summary>
        ''' Returns every record whose class and name both equal the arguments, overloads included.
        ''' Its filter is the same as ByClassMethod's.
        ''' </summary>
        Public Function ItemArray(ByVal asmClass As String, ByVal methodName As String) As ArrayList
            Dim A As New ArrayList
            Dim i As Method
            For Each i In Me.InnerList
                ' Records missing a class or a name are skipped before comparing.
                If Not i.asmClass Is Nothing AndAlso Not i.Name Is Nothing Then
                    If (i.asmClass = asmClass) And (i.Name = methodName) Then
                        A.Add(i)
                    End If
                End If
            Next
            Return A
        End Function

        ''' <summary>
        ''' Returns each distinct namespace once. If an exception occurs mid-scan, the namespaces
        ''' gathered so far are still returned because A is returned after the Try.
        ''' </summary>
        Public Function GetNamespaces() As ArrayList
            Dim A As New ArrayList
            Dim m As Method
            Dim h As Hashtable
            Try


                ' Used as a seen-set: the Hashtable indexer returns Nothing for a key not yet
                ' added.
                h = New Hashtable
                For Each m In Me.InnerList
                    ' A record with Namespace Nothing is skipped. Order is first appearance in
                    ' InnerList.
                    If Not m.Namespace Is Nothing AndAlso h(m.Namespace) Is Nothing Then
                        h.Add(m.Namespace, 1)
                        A.Add(m.Namespace)
                    End If
                Next
            Catch ex As Exception

            Finally
                h = Nothing
            End Try
            Return A
        End Function
        ''' <summary>
        ''' Exact match on class and member name. All overloads of that name are returned.
        ''' </summary>
        Public Function ByClassMethod(ByVal asmClass As String, ByVal methodName As String) As ArrayList
            Dim A As New ArrayList
            Dim i As Method
            For Each i In Me.InnerList
                If Not i.asmClass Is Nothing AndAlso Not i.Name Is Nothing Then
                    If (i.asmClass = asmClass) And (i.Name = methodName) Then
                        A.Add(i)
                    End If
                End If
            Next
            Return A
        End Function
        ''' <summary>
        ''' Like ByClassMethod but keyed on namespace instead of class. Records missing either field
        ''' are skipped.
        ''' </summary>
        Public Function ByNamespaceMethod(ByVal ns As String, ByVal methodName As String) As ArrayList
            Dim A As New ArrayList
            Dim i As Method
            For Each i In Me.InnerList
                If Not i.Namespace Is Nothing AndAlso Not i.Name Is Nothing Then
                    If (i.Namespace = ns) And (i.Name = methodName) Then
                        A.Add(i)
                    End If
                End If
            Next
            Return A
        End Function
        ''' <summary>
        ''' Returns all members of one class within one namespace, so overloads and constructors
        ''' appear as separate records.
        ''' </summary>
        Public Function ByNamespaceClass(ByVal ns As String, ByVal c As String) As ArrayList
            Dim A As New ArrayList
            Dim i As Method
            For Each i In Me.InnerList
                If Not i.Namespace Is Nothing AndAlso Not i.asmClass Is Nothing Then
                    If (i.Namespace = ns) And (i.asmClass = c) Then
                        A.Add(i)
                    End If
                End If
            Next
            Return A
        End Function

        ''' <summary>
        ''' Builds popup entries for a class in a namespace, one per distinct member name. The icon
        ''' comes from the first record met with that name, so three overloads of a name give a
        ''' single entry.
        ''' </summary>
        Public Function ByNamespaceClassTriggerList(ByVal ns As String, ByVal c As String) As ArrayList
            Dim A As New ArrayList
            Dim m As Method
            Dim h As Hashtable
            Try
                h = New Hashtable
                For Each m In Me.InnerList
                    If Not m.Namespace Is Nothing AndAlso Not m.asmClass Is Nothing Then
                        If (m.Namespace = ns) And (m.asmClass = c) Then
                            ' A record whose Name is Nothing is skipped. Only the first
                            ' record per Name is shown, with its icon.
                            If Not m.Name Is Nothing AndAlso h(m.Name) Is Nothing Then
                                h.Add(m.Name, 1)
                                A.Add(BuildTriggerListItem(m.Name, m.TriggerIcon))
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
            Finally
                h = Nothing
            End Try

            Return A
        End Function
        ''' <summary>
        ''' Matches namespace, class and member name together. Only namespace and class are checked
        ''' for Nothing before comparing.
        ''' </summary>
        Public Function ByNamespaceClassMethod(ByVal ns As String, ByVal asmClass As String, ByVal methodName As String) As ArrayList
            Dim A As New ArrayList
            Dim i As Method
            For Each i In Me.InnerList
                If Not i.Namespace Is Nothing AndAlso Not i.asmClass Is Nothing Then
                    If (i.Namespace = ns) And (i.asmClass = asmClass) And (i.Name = methodName) Then
                        A.Add(i)
                    End If
                End If
            Next
            Return A
        End Function
        ''' <summary>
        ''' Returns all records of the class regardless of namespace, so same-named classes in
        ''' different namespaces are merged.
        ''' </summary>
        Public Function ClassArray(ByVal asmClass As String) As ArrayList
            Dim A As New ArrayList
            Dim i As Method
            For Each i In Me.InnerList
                If Not i.asmClass Is Nothing Then
                    If (i.asmClass = asmClass) Then
                        A.Add(i)
                    End If
                End If
            Next
            Return A
        End Function
        ''' <summary>
        ''' Single place where popup entries are made from a display name and an icon number.
        ''' </summary>
        Private Function BuildTriggerListItem(ByVal DisplayName As String, ByVal TriggerIcon As Short) As VISEditor.ValteTia.PopUpTypesList.TriggerListItem
            Return New VISEditor.ValteTia.PopUpTypesList.TriggerListItem(DisplayName, TriggerIcon)
        End Function

        ''' <summary>
        ''' Deduplicates by Name like ByNamespaceClassTriggerList. A record of this class whose Name
        ''' is Nothing makes the Hashtable indexer throw ArgumentNullException, and the Catch ends
        ''' the scan with the entries gathered so far.
        ''' </summary>
        Public Function ClassArrayTriggerList(ByVal asmClass As String) As ArrayList
            Dim A As New ArrayList
            Dim m As Method
            Dim h As Hashtable
            Try
                h = New Hashtable
                For Each m In Me.InnerList
                    If Not m.asmClass Is Nothing Then
                        If (m.asmClass = asmClass) Then
                            If h(m.Name) Is Nothing Then
                                h.Add(m.Name, 1)
                                A.Add(BuildTriggerListItem(m.Name, m.TriggerIcon))
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
            Finally
                h = Nothing
            End Try

            Return A
        End Function

        ''' <summary>
        ''' Same filter as ClassArray, limited to records flagged as constructors.
        ''' </summary>
        Public Function ClassArrayConstructorsOnly(ByVal asmClass As String) As ArrayList
            Dim A As New ArrayList
            Dim i As Method
            For Each i In Me.InnerList
                If Not i.asmClass Is Nothing Then
                    If (i.asmClass = asmClass) AndAlso (i.IsConstructor) Then
                        A.Add(i)
                    End If
                End If
            Next
            Return A
        End Function

        ''' <summary>
        ''' Scans every constructor of the class and keeps overwriting Retval, so the last one wins.
        ''' For example, constructors with ReturnType "A" then "B" give "B"; with none the result is
        ''' "".
        ''' </summary>
        Public Function GetReturnTypeByClass(ByVal asmClass As String) As String
            Dim i As Method
            Dim Retval As String = ""
            For Each i In Me.InnerList
                If Not i.asmClass Is Nothing Then
                    If (i.asmClass = asmClass) AndAlso (i.IsConstructor) Then
                        Retval = i.ReturnType
                    End If
                End If
            Next
            Return Retval
        End Function

        ''' <summary>
        ''' Matches by member name alone among constructors, across all classes. The last match in
        ''' list order wins, and no match gives "".
        ''' </summary>
        Public Function GetReturnTypeByMethod(ByVal Meth As String) As String
            Dim i As Method
            Dim Retval As String = ""
            For Each i In Me.InnerList
                If Not i.Name Is Nothing Then
                    If (i.Name = Meth) AndAlso (i.IsConstructor) Then
                        Retval = i.ReturnType
                    End If
                End If
            Next
            Return Retval
        End Function
        ''' <summary>
        ''' Any member, not only constructors, can match here. The last match wins.
        ''' </summary>
        Public Function GetReturnTypeByClassMethod(ByVal asmClass As String, ByVal Meth As String) As String
            Dim i As Method
            Dim Retval As String = ""
            Try
                ' Keeps only the last dot-separated part, so "System.IO.File" is compared as
                ' "File". An unqualified name is used unchanged.
                If InStr(asmClass, ".") > 0 Then
                    Dim v() As String = asmClass.Split(".")
                    asmClass = v(v.GetUpperBound(0))
                End If
                For Each i In Me.InnerList
                    If Not i.asmClass Is Nothing Then
                        If (i.asmClass = asmClass) And (i.Name = Meth) Then
                            Retval = i.ReturnType
                        End If
                    End If
                Next
            Catch ex As Exception
                Retval = ""
            End Try
            Return Retval
        End Function

        Public Function NamespaceArray(ByVal ns As String) As ArrayList
            Dim A As New ArrayList
            Dim i As Method
            For Each i In Me.InnerList
                If Not i.Namespace Is Nothing Then
                    If (i.Namespace = ns) Then
                        A.Add(i)
                    End If
                End If
            Next
            Return A
        End Function
        ''' <summary>
        ''' Prefix match on CanonicalName. A record whose CanonicalName is Nothing throws
        ''' NullReferenceException, and the Catch then returns an empty list rather than the matches
        ''' found so far.
        ''' </summary>
        Public Function StartsWith(ByVal Code As String) As ArrayList
            Dim A As New ArrayList
            Try
                Dim i As Method
                For Each i In Me.InnerList
                    If i.CanonicalName.StartsWith(Code) Then
                        A.Add(i)
                    End If
                Next
            Catch ex As Exception
                ' Replaced rather than returned, so a failure anywhere yields no results at all.
                A = Nothing
                A = New ArrayList
            Finally

            End Try
            Return A
        End Function
        ''' <summary>
        ''' Builds completion entries for the segment that follows a prefix. Each distinct segment
        ''' appears once, with the icon of the first record that produced it.
        ''' </summary>
        Public Function StartsWithTriggerList(ByVal Code As String) As ArrayList
            Dim mName As String
            Dim sProp As String
            Dim s() As String
            Dim Triggers As New ArrayList
            Dim h As New Hashtable
            Try
                Dim i As Method
                For Each i In Me.InnerList
                    ' The Length test ensures something follows the prefix, so the Substring below
                    ' starts inside or at the end of the string.
                    If Not i.CanonicalName Is Nothing AndAlso i.CanonicalName.StartsWith(Code) AndAlso i.CanonicalName.Length > Code.Length Then
                        mName = i.CanonicalName
                        ' Skips the prefix and the one separator after it. Code "System" with
                        ' CanonicalName "System.IO.File" gives "IO.File", then "IO" below. A name
                        ' equal to Code with nothing after it, or a missing name, is skipped.
                        sProp = mName.Substring(Code.Length + 1)
                        s = sProp.Split(".")
                        If s.Length > 0 Then
                            sProp = s(0)
                            ' A segment longer than two characters that begins with "__" is
                            ' dropped, so "__Init" yields nothing; "__" itself is kept.
                            If sProp.Length > 2 Then
                                If sProp.StartsWith("__") Then sProp = ""

                            End If
                        End If
                        ' An empty or whitespace segment is never offered; for example, a double
                        ' dot right after the prefix gives "".
                        If sProp.Trim.Length > 0 Then
                            If h(sProp) Is Nothing Then
                                h.Add(sProp, 1)
                                Triggers.Add(BuildTriggerListItem(sProp, i.TriggerIcon))
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
                ' As in StartsWith, a failure discards every entry gathered before it.
                Triggers = Nothing
                Triggers = New ArrayList
            Finally
                h.Clear()
                h = Nothing
            End Try
            Return Triggers
        End Function
        ''' <summary>
        ''' Exact match on the full canonical name, returning all records that share it.
        ''' </summary>
        Public Function CanonicalName(ByVal cn As String) As ArrayList
            Dim A As New ArrayList
            Dim i As Method
            For Each i In Me.InnerList
                If Not i.CanonicalName Is Nothing Then
                    If (i.CanonicalName = cn) Then
                        A.Add(i)
                    End If
                End If
            Next
            Return A
        End Function
        ''' <summary>
        ''' One entry per distinct member name among records with this canonical name. A Name of
        ''' Nothing ends the scan through the Catch, as in ClassArrayTriggerList.
        ''' </summary>
        Public Function CanonicalNameTriggerList(ByVal cn As String) As ArrayList
            Dim A As New ArrayList
            Dim m As Method
            Dim h As Hashtable
            Try
                h = New Hashtable
                For Each m In Me.InnerList
                    If Not m.CanonicalName Is Nothing Then
                        If (m.CanonicalName = cn) Then
                            If h(m.Name) Is Nothing Then
                                h.Add(m.Name, 1)
                                A.Add(BuildTriggerListItem(m.Name, m.TriggerIcon))
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
            Finally
                h = Nothing
            End Try

            Return A
        End Function
        ''' <summary>
        ''' Same as CanonicalName, limited to constructor records.
        ''' </summary>
        Public Function CanonicalNameConstructorsOnly(ByVal cn As String) As ArrayList
            Dim A As New ArrayList
            Dim i As Method
            For Each i In Me.InnerList
                If Not i.CanonicalName Is Nothing Then
                    If (i.CanonicalName = cn) AndAlso (i.IsConstructor) Then
                        A.Add(i)
                    End If
                End If
            Next
            Return A
        End Function
        ''' <summary>
        ''' Exact match on ShortName; records without one are skipped.
        ''' </summary>
        Public Function ShortName(ByVal sn As String) As ArrayList
            Dim A As New ArrayList
            Dim i As Method
            For Each i In Me.InnerList
                If Not i.ShortName Is Nothing Then
                    If (i.ShortName = sn) Then
                        A.Add(i)
                    End If
                End If
            Next
            Return A
        End Function
        ''' <summary>
        ''' Deduplicates by member name the same way CanonicalNameTriggerList does, keyed on
        ''' ShortName instead.
        ''' </summary>
        Public Function ShortNameTriggerList(ByVal sn As String) As ArrayList
            Dim A As New ArrayList
            Dim m As Method
            Dim h As Hashtable
            Try
                h = New Hashtable
                For Each m In Me.InnerList
                    If Not m.ShortName Is Nothing Then
                        If (m.ShortName = sn) Then
                            If h(m.Name) Is Nothing Then
                                h.Add(m.Name, 1)
                                A.Add(BuildTriggerListItem(m.Name, m.TriggerIcon))
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
            Finally
                h = Nothing
            End Try

            Return A
        End Function

        ''' <summary>
        ''' ArrayList.IndexOf finds the first equal record by Equals, or -1 when absent.
        ''' </summary>
        Public Function IndexOf(ByVal str As Method) As Integer
            Dim I As Integer
            I = Me.InnerList.IndexOf(str)
            Return I
        End Function

        ''' <summary>
        ''' Removes records with a positive VISType other than VISTYPE_GLOBAL. With tags 0, 10, 20
        ''' and 30 present, RemoveDynamic False removes only the 10 record, and True removes 10 and
        ''' 20. Matches are collected first because removing from InnerList inside its own For Each
        ''' would throw InvalidOperationException.
        ''' </summary>
        Public Sub RemoveCodeVars(ByVal RemoveDynamic As Boolean)
            Dim al As New ArrayList
            Dim m As Method
            Try
                For Each m In Me.InnerList
                    If m.VISType > 0 AndAlso m.VISType <> Method.VISTYPE_GLOBAL Then
                        If RemoveDynamic Then
                            al.Add(m)
                        Else
                            If m.VISType = Method.VISTYPE_CODEVAR Then
                                al.Add(m)
                            End If
                        End If
                    End If
                Next
                If Not al Is Nothing AndAlso al.Count > 0 Then
                    RemoveRange(al)

                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Aborts the remove thread only when its state is exactly Running, so a thread that is
        ''' sleeping or waiting is left alone. Exceptions from the state checks or the abort are
        ''' swallowed.
        ''' </summary>
        Public Sub AbortRemoveThreads()
            Try
                m_AbortThread = True
                If Not m_RemoveThread Is Nothing Then
                    If m_RemoveThread.IsAlive Then
                        If m_RemoveThread.ThreadState = Threading.ThreadState.Running Then
                            m_RemoveThread.Abort()

                        End If
                    End If
                End If
            Catch ex As Exception
            End Try


        End Sub
        ''' <summary>
        ''' Public entry point that swallows any exception from the rebuild.
        ''' </summary>
        Public Sub RemoveVISDefined()
            Try
                _RemoveVISDefined()
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Keeps only VISTYPE_KEEP records, so field, code-variable and global records all go. The
        ''' list is rebuilt by Clear plus AddRange so that the survivors keep their original order.
        ''' </summary>
        Private Sub _RemoveVISDefined()
            Dim al As New ArrayList
            Dim m As Method
            Try

                For Each m In Me.InnerList
                    Select Case m.VISType
                        Case Method.VISTYPE_KEEP
                            al.Add(m)
                        Case Else

                    End Select
                Next
                Me.InnerList.Clear()
                Me.InnerList.AddRange(al)

            Catch ex As Exception
            Finally
                al = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Collects the matches before removing them, for the same reason as RemoveCodeVars.
        ''' Records with Namespace Nothing are never removed here.
        ''' </summary>
        Public Sub RemoveByNamespace(ByVal ns As String)
            Dim A As New ArrayList
            Dim i As Method
            For Each i In Me.InnerList
                If Not i.Namespace Is Nothing Then
                    If i.Namespace = ns Then
                        A.Add(i)
                    End If
                End If
            Next
            Me.RemoveRange(A)
        End Sub

        ''' <summary>
        ''' ArrayList.Remove deletes the first equal occurrence and ignores items that are absent. A
        ''' record stored twice and listed once therefore leaves one copy behind.
        ''' </summary>
        Public Sub RemoveRange(ByVal al As ArrayList)
            Dim m As Method
            For Each m In al
                Me.InnerList.Remove(m)
            Next
        End Sub
    End Class
    ''' <summary>
    ''' One member entry. The XmlAttribute fields serialize as attributes, and VISType records which
    ''' of the constants below describes the entry's origin.
    ''' </summary>
    <Serializable()> Public Class Method
        ''' <summary>
        ''' Only VISTYPE_KEEP survives RemoveVISDefined. VISTYPE_GLOBAL is exempt from
        ''' RemoveCodeVars, and VISTYPE_CODEVAR is the only tag that RemoveCodeVars removes when
        ''' RemoveDynamic is False.
        ''' </summary>
        Public Const VISTYPE_KEEP As Short = 0
        Public Const VISTYPE_CODEVAR As Short = 10
        Public Const VISTYPE_FIELD As Short = 20
        Public Const VISTYPE_GLOBAL As Short = 30

        <XmlAttribute("VISType")> Public VISType As Short
        <XmlAttribute("Namespace")> Public [Namespace] As String
        <XmlAttribute("asmClass")> Public asmClass As String
        <XmlAttribute("Name")> Public Name As String
        <XmlAttribute("CanonicalName")> Public CanonicalName As String
        <XmlAttribute("ShortName")> Public ShortName As String
        <XmlAttribute("IsConstructor")> Public IsConstructor As Boolean = False
        <XmlAttribute("ReturnType")> Public ReturnType As String
        ''' <summary>
        ''' Without XmlAttribute, XmlSerializer writes TriggerIcon and pParams as child elements
        ''' rather than attributes.
        ''' </summary>
        Public TriggerIcon As Short
        ''' <summary>
        ''' Created with every Method, so the parameter list starts empty rather than Nothing.
        ''' </summary>
        Public pParams As New ParameterArray

    End Class
    ''' <summary>
    ''' One parameter entry: its name and its type as text, both serialized as attributes.
    ''' </summary>
    <Serializable()> Public Class LanriVia

        <XmlAttribute("Name")> Public Name As String
        <XmlAttribute("ParameterType")> Public ParameterType As String
    End Class
    ''' <summary>
    ''' XmlInclude lets XmlSerializer handle the LanriVia items in this untyped collection.
    ''' </summary>
    <Serializable(), System.Xml.Serialization.XmlIncludeAttribute(GetType(LanriVia))> _
  Public Class ParameterArray
        Inherits System.Collections.CollectionBase
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Appends without any duplicate check, keeping parameter order as added.
        ''' </summary>
        Public Sub Add(ByVal Value As LanriVia)
            Me.InnerList.Add(Value)
        End Sub
        Public Function ItemCount() As Integer
            Return Me.InnerList.Count
        End Function

        ''' <summary>
        ''' An out-of-range index throws ArgumentOutOfRangeException from the underlying ArrayList.
        ''' </summary>
        Default Public Property Item(ByVal Index As Integer) As LanriVia
            Get
                Return Me.InnerList(Index)
            End Get
            Set(ByVal Value As LanriVia)
                Me.InnerList(Index) = Value
            End Set
        End Property
        ''' <summary>
        ''' First position of an equal entry by Equals, or -1 when it is not in the list.
        ''' </summary>
        Public Function IndexOf(ByVal str As LanriVia) As Integer
            Dim I As Integer
            I = Me.InnerList.IndexOf(str)
            Return I
        End Function
    End Class

End Namespace
