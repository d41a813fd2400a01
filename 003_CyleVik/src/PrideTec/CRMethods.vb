Option Explicit On
Option Strict On

Imports CyleVik.PrideTec
Imports CyleVik.ValteTia

Namespace PrideTec
    ''' <summary>
    ''' Strongly typed collection of Method objects.
    ''' </summary>
    <Serializable(), System.Xml.Serialization.XmlInclude(GetType(Method))> _
    Public Class Methods
        Inherits CollectionBase

        ''' <summary>
        ''' Adds a single Method to the collection
        ''' </summary>
        ''' <param name="Value">Value to add</param>
        Public Sub Add(ByVal Value As Method)
            Me.InnerList.Add(Value)
        End Sub

        ''' <summary>
        ''' Adds a collection of Methods to the collection
        ''' </summary>
        ''' <param name="MethodArray">Collection of Method objects</param>
        Public Sub AddRange(ByVal MethodArray As Methods)
            ' Adds the same Method objects, not copies, in their existing order; passing Nothing
            ' throws.
            Me.InnerList.AddRange(MethodArray)
        End Sub

        ''' <summary>
        ''' Returns the number of items in the collection.
        ''' </summary>
        ''' <returns>Integer value equal to the count of items in the collection.</returns>
        Public Function ItemCount() As Integer
            Return Me.InnerList.Count
        End Function

        ''' <summary>
        ''' Gets/Sets a Method at a specified index.
        ''' Use the RemoveRange method to delete items from the collection.
        ''' </summary>
        ''' <param name="Index">Index of item to return</param>
        ''' <value>Item at Index</value>
        Default Public Property Item(ByVal Index As Integer) As Method
            Get
                ' An Index outside 0 to ItemCount - 1 throws ArgumentOutOfRangeException.
                Return CType(Me.InnerList(Index), Method)
            End Get
            Set(ByVal Value As Method)
                Me.InnerList(Index) = Value
            End Set
        End Property

        ''' <summary>
        ''' The returned list holds the Method objects themselves, so changes made through it show
        ''' in this collection.
        ''' </summary>
        Public Function ItemArray(ByVal asmClass As String, ByVal methodName As String) As ArrayList
            Dim al As New ArrayList
            Dim currMethod As Method
            For Each currMethod In Me.InnerList
                ' Entries whose asmClass or Name is null are skipped, so they are never returned,
                ' not even for an empty-string argument. VB's = treats Nothing as "", so a Nothing
                ' argument matches entries whose field is "".
                If Not currMethod.asmClass Is Nothing Then
                    If Not currMethod.Name Is Nothing Then
                        If currMethod.asmClass = asmClass And currMethod.Name = methodName Then
                            al.Add(currMethod)
                        End If
                    End If
                End If
            Next
            Return al
        End Function

        ''' <summary>
        ''' Returns the distinct namespaces of all Methods in the collection
        ''' </summary>
        ''' <returns>An array of namespace names</returns>
        Public Function GetNamespaces() As ArrayList
            Dim al As New ArrayList
            Dim htFilter As Hashtable
            Try
                htFilter = New Hashtable
                Dim currMethod As Method
                For Each currMethod In Me.InnerList
                    ' A Method with a null Namespace is skipped, since it cannot be a Hashtable
                    ' key. Namespaces are returned in first-seen order.
                    If Not currMethod.Namespace Is Nothing AndAlso htFilter(currMethod.Namespace) Is Nothing Then
                        htFilter.Add(currMethod.Namespace, 1)
                        al.Add(currMethod.Namespace)
                    End If
                Next
            Catch ex As Exception
            Finally
                htFilter = Nothing
            End Try
            Return al
        End Function

        Public Function ByClassMethod(ByVal asmClass As String, ByVal methodName As String) As ArrayList
            Dim al As New ArrayList
            Dim currMethod As Method
            For Each currMethod In Me.InnerList
                If Not currMethod.asmClass Is Nothing Then
                    If Not currMethod.Name Is Nothing Then
                        If currMethod.asmClass = asmClass And currMethod.Name = methodName Then
                            al.Add(currMethod)
                        End If
                    End If
                End If
            Next
            Return al
        End Function

        ''' <summary>
        ''' Returns an array of Methods by the namespace and method
        ''' </summary>
        ''' <param name="ns">The Namespace for all items returned</param>
        ''' <param name="methodName">The method name</param>
        ''' <returns>An array of Method objects</returns>
        Public Function ByNamespaceMethod(ByVal ns As String, ByVal methodName As String) As ArrayList
            Dim al As New ArrayList
            Dim currMethod As Method
            For Each currMethod In Me.InnerList
                If Not currMethod.Namespace Is Nothing Then
                    If Not currMethod.Name Is Nothing Then
                        If currMethod.Namespace = ns And currMethod.Name = methodName Then
                            al.Add(currMethod)
                        End If
                    End If
                End If
            Next
            Return al
        End Function

        Public Function ByNamespaceClass(ByVal ns As String, ByVal c As String) As ArrayList
            Dim al As New ArrayList
            Dim currMethod As Method
            For Each currMethod In Me.InnerList
                If Not currMethod.Namespace Is Nothing Then
                    If Not currMethod.asmClass Is Nothing Then
                        If currMethod.Namespace = ns And currMethod.asmClass = c Then
                            al.Add(currMethod)
                        End If
                    End If
                End If
            Next
            Return al
        End Function

        Public Function ByNamespaceClassTriggerList(ByVal ns As String, ByVal c As String) As ArrayList
            Dim al As New ArrayList
            Dim htFilter As New Hashtable
            Try
                Dim currMethod As Method
                For Each currMethod In Me.InnerList
                    If Not currMethod.Namespace Is Nothing Then
                        If Not currMethod.asmClass Is Nothing Then
                            If currMethod.Namespace = ns And currMethod.asmClass = c Then
                                ' The Hashtable indexer throws on a null key, so a matching Method
                                ' with a null Name stops the loop, and the empty Catch returns
                                ' only the items gathered before it. The first Method of each name
                                ' supplies the icon.
                                If htFilter(currMethod.Name) Is Nothing Then
                                    htFilter.Add(currMethod.Name, 1)
                                    al.Add(BuildTriggerListItem(currMethod.Name, currMethod.TriggerIcon))
                                End If
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
            Finally
                htFilter = Nothing
            End Try
            Return al
        End Function

        Public Function ByNamespaceClassMethod(ByVal ns As String, ByVal asmClass As String, ByVal methodName As String) As ArrayList
            Dim al As New ArrayList
            Dim currMethod As Method
            For Each currMethod In Me.InnerList
                If Not currMethod.Namespace Is Nothing Then
                    If Not currMethod.asmClass Is Nothing Then
                        ' Name is not null-checked here. VB's = treats a null Name as "", so an
                        ' empty methodName matches Methods that have no name.
                        If currMethod.Namespace = ns And currMethod.asmClass = asmClass And currMethod.Name = methodName Then
                            al.Add(currMethod)
                        End If
                    End If
                End If
            Next
            Return al
        End Function

        ''' <summary>
        ''' Returns an array of Methods by the asmClass
        ''' </summary>
        ''' <param name="asmClass">The asmClass for all items returned</param>
        ''' <returns>An array of Method objects</returns>
        Public Function ClassArray(ByVal asmClass As String) As ArrayList
            Dim al As New ArrayList
            Dim currMethod As Method
            For Each currMethod In Me.InnerList
                If Not currMethod.asmClass Is Nothing Then
                    If currMethod.asmClass = asmClass Then
                        al.Add(currMethod)
                    End If
                End If
            Next
            Return al
        End Function

        Private Function BuildTriggerListItem(ByVal DisplayName As String, ByVal TriggerIcon As Short) As PopUpTypesList.TriggerListItem
            Return New PopUpTypesList.TriggerListItem(DisplayName, TriggerIcon)
        End Function

        ''' <summary>
        ''' Returns a list of distinct method names by the asmClass
        ''' </summary>
        ''' <param name="asmClass">The asmClass for all items returned</param>
        ''' <returns>An array of TriggerListItem objects</returns>
        Public Function ClassArrayTriggerList(ByVal asmClass As String) As ArrayList
            Dim al As New ArrayList
            Dim htFilter As New Hashtable
            Try
                Dim currMethod As Method
                For Each currMethod In Me.InnerList
                    If Not currMethod.asmClass Is Nothing Then
                        If currMethod.asmClass = asmClass Then
                            ' A matching Method with a null Name throws in this lookup, and only
                            ' the entries gathered before it are returned. The first Method of
                            ' each name supplies the icon.
                            If htFilter(currMethod.Name) Is Nothing Then
                                htFilter.Add(currMethod.Name, 1)
                                al.Add(BuildTriggerListItem(currMethod.Name, currMethod.TriggerIcon))
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
            Finally
                htFilter = Nothing
            End Try
            Return al
        End Function

        ''' <summary>
        ''' Returns an array of constructor Methods by the asmClass
        ''' </summary>
        ''' <param name="asmClass">The asmClass for all items returned</param>
        ''' <returns>An array of Method objects</returns>
        Public Function ClassArrayConstructorsOnly(ByVal asmClass As String) As ArrayList
            Dim al As New ArrayList
            Dim currMethod As Method
            For Each currMethod In Me.InnerList
                If Not currMethod.asmClass Is Nothing Then
                    If currMethod.asmClass = asmClass Then
                        If currMethod.IsConstructor Then
                            al.Add(currMethod)
                        End If
                    End If
                End If
            Next
            Return al
        End Function


        ''' <summary>
        ''' Returns the return type by the asmClass... Only use with Constructors
        ''' </summary>
        ''' <param name="asmClass">The asmClass for the return value</param>
        ''' <returns>A String value with the return type</returns>
        Public Function GetReturnTypeByClass(ByVal asmClass As String) As String
            Dim retVal As String = ""
            Dim currMethod As Method
            For Each currMethod In Me.InnerList
                If Not currMethod.asmClass Is Nothing Then
                    If currMethod.asmClass = asmClass Then
                        If currMethod.IsConstructor Then
                            ' The loop runs to the end, so for a class with several constructors
                            ' the ReturnType of the last one in the collection is returned. The
                            ' result is "" when there is none.
                            retVal = currMethod.ReturnType
                        End If
                    End If
                End If
            Next
            Return retVal
        End Function

        ''' <summary>
        ''' Returns the return type by the Method.
        ''' </summary>
        ''' <param name="Meth">The Method for the return value</param>
        ''' <returns>A String value with the return type</returns>
        Public Function GetReturnTypeByMethod(ByVal Meth As String) As String
            Dim retVal As String = ""
            Dim currMethod As Method
            For Each currMethod In Me.InnerList
                If Not currMethod.Name Is Nothing Then
                    If currMethod.Name = Meth Then
                        If currMethod.IsConstructor Then
                            ' Matches by Name across every class, and only among constructors. The
                            ' last match wins, and "" means no match.
                            retVal = currMethod.ReturnType
                        End If
                    End If
                End If
            Next
            Return retVal
        End Function

        ''' <summary>
        ''' Returns an array of Methods of a given Namespace
        ''' </summary>
        ''' <param name="ns">The Namespace for all items returned</param>
        ''' <returns>An array of Method objects</returns>
        Public Function NamespaceArray(ByVal ns As String) As ArrayList
            Dim al As New ArrayList
            Dim currClass As Method
            For Each currClass In Me.InnerList
                If Not currClass.Namespace Is Nothing Then
                    If currClass.Namespace = ns Then
                        al.Add(currClass)
                    End If
                End If
            Next
            Return al
        End Function

        Public Function StartsWith(ByVal Code As String) As ArrayList
            Dim al As New ArrayList
            Try
                Dim m As Method
                For Each m In Me.InnerList
                    ' String.StartsWith(String) compares using the current culture. A null
                    ' CanonicalName is skipped. A null Code throws, and the Catch then discards
                    ' every match found so far and returns an empty list.
                    If Not m.CanonicalName Is Nothing AndAlso m.CanonicalName.StartsWith(Code) Then
                        al.Add(m)
                    End If
                Next
            Catch ex As Exception
                al = Nothing
                al = New ArrayList
            Finally

            End Try
            Return al
        End Function

        Public Function StartsWithTriggerList(ByVal Code As String) As ArrayList
            Dim sTemp, sName As String
            Dim arrayString As String()
            Dim al As New ArrayList()
            Dim htFilter As New Hashtable()
            Try
                Dim m As Method
                For Each m In Me.InnerList
                    ' A Method with a null CanonicalName, or a null Code, throws here, and the
                    ' whole call then returns an empty list.
                    If m.CanonicalName.StartsWith(Code) AndAlso m.CanonicalName.Length > Code.Length Then
                        sTemp = m.CanonicalName
                        ' Skips the prefix and the one separator after it, so Code "System" and
                        ' canonical name "System.IO.File" give "IO.File", whose first segment "IO"
                        ' becomes the popup entry. A canonical name exactly equal to Code has no
                        ' segment after it and is passed over.
                        sName = sTemp.Substring(Code.Length + 1)
                        arrayString = sName.Split("."c)
                        If arrayString.Length > 0 Then
                            sTemp = arrayString(0)
                            ' Segments longer than two characters that begin with "__" are blanked
                            ' so the length check below drops them; a bare "__" is still listed.
                            If sTemp.Length > 2 Then
                                If sTemp.StartsWith("__") Then
                                    sTemp = ""
                                End If
                            End If
                        End If
                        If sTemp.Trim.Length > 0 Then
                            ' Each segment is listed once, with the TriggerIcon of the first
                            ' Method that produced it. The Hashtable compares keys
                            ' case-sensitively, so "IO" and "io" are both kept.
                            If htFilter(sTemp) Is Nothing Then
                                htFilter.Add(sTemp, 1)
                                al.Add(BuildTriggerListItem(sTemp, m.TriggerIcon))
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
                al = Nothing
                al = New ArrayList
            Finally
                htFilter.Clear()
                htFilter = Nothing
            End Try
            Return al
        End Function

        Public Function CanonicalName(ByVal cn As String) As ArrayList
            Dim al As New ArrayList
            Dim m As Method
            For Each m In Me.InnerList
                If Not m.CanonicalName Is Nothing Then
                    If m.CanonicalName = cn Then
                        al.Add(m)
                    End If
                End If
            Next
            Return al
        End Function

        Public Function CanonicalNameTriggerList(ByVal cn As String) As ArrayList
            Dim al As New ArrayList
            Dim htFilter As New Hashtable
            Try
                Dim m As Method
                For Each m In Me.InnerList
                    If Not m.CanonicalName Is Nothing Then
                        If m.CanonicalName = cn Then

                            ' A null Name throws in this lookup, and the entries gathered before
                            ' it are returned. The first Method of each name supplies the icon.
                            If htFilter(m.Name) Is Nothing Then
                                htFilter.Add(m.Name, 1)
                                al.Add(BuildTriggerListItem(m.Name, m.TriggerIcon))
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception

            Finally
                htFilter = Nothing
            End Try

            Return al
        End Function

        Public Function CanonicalNameConstructorsOnly(ByVal cn As String) As ArrayList
            Dim al As New ArrayList
            Dim m As Method
            For Each m In Me.InnerList
                If Not m.CanonicalName Is Nothing Then
                    If m.CanonicalName = cn Then
                        If m.IsConstructor = True Then
                            al.Add(m)
                        End If
                    End If
                End If
            Next
            Return al
        End Function

        Public Function ShortName(ByVal sn As String) As ArrayList
            Dim al As New ArrayList
            Dim m As Method
            For Each m In Me.InnerList
                If Not m.ShortName Is Nothing Then
                    If m.ShortName = sn Then
                        al.Add(m)
                    End If
                End If
            Next
            Return al
        End Function

        Public Function ShortNameTriggerList(ByVal sn As String) As ArrayList
            Dim al As New ArrayList
            Dim htFilter As New Hashtable
            Try
                Dim m As Method
                For Each m In Me.InnerList
                    If Not m.ShortName Is Nothing Then
                        If m.ShortName = sn Then
                            ' A null Name throws in this lookup, and the entries gathered before
                            ' it are returned. The first Method of each name supplies the icon.
                            If htFilter(m.Name) Is Nothing Then
                                htFilter.Add(m.Name, 1)
                                al.Add(BuildTriggerListItem(m.Name, m.TriggerIcon))
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception

            Finally
                htFilter = Nothing
            End Try

            Return al
        End Function

        ''' <summary>
        ''' Gets the location of a specified item
        ''' </summary>
        ''' <param name="str">The Method item to find</param>
        ''' <returns>Integer value of the location</returns>
        Public Function IndexOf(ByVal str As Method) As Integer
            ' Returns -1 when the object is not in the collection; matching is by reference.
            Dim retVal As Integer

            'Search for specified item
            retVal = Me.InnerList.IndexOf(str)

            'Return location
            Return retVal
        End Function


        Public Sub RemoveCodeVars(ByVal RemoveDynamic As Boolean)
            Dim alRemove As New ArrayList
            Try
                Dim m As Method
                For Each m In Me.InnerList
                    ' Only values above VISTYPE_KEEP are candidates, and VISTYPE_GLOBAL is always
                    ' kept. With RemoveDynamic every other such value is removed, e.g. 10 and 20.
                    ' Without it, only VISTYPE_CODEVAR (10) is removed. Zero and negative values
                    ' are never removed.
                    If m.VISType > Method.VISTYPE_KEEP Then
                        If m.VISType <> Method.VISTYPE_GLOBAL Then
                            If RemoveDynamic Then
                                alRemove.Add(m)
                            Else
                                If m.VISType = Method.VISTYPE_CODEVAR Then
                                    alRemove.Add(m)
                                End If
                            End If
                        End If
                    End If
                Next
                If Not alRemove Is Nothing Then
                    If alRemove.Count > 0 Then
                        Me.RemoveRange(alRemove)
                    End If
                End If
            Catch ex As Exception

            End Try
        End Sub

        Public Sub RemoveVISDefined()
            Dim alRemove As New ArrayList
            Dim m As Method
            For Each m In Me.InnerList
                ' Unlike RemoveCodeVars, this also removes VISTYPE_GLOBAL entries, since every
                ' value above VISTYPE_KEEP goes.
                If m.VISType > Method.VISTYPE_KEEP Then
                    alRemove.Add(m)
                End If
            Next
            Me.RemoveRange(alRemove)
        End Sub

        Public Sub RemoveByNamespace(ByVal ns As String)
            Dim alRemove As New ArrayList
            Dim m As Method
            For Each m In Me.InnerList
                If Not m.Namespace Is Nothing Then
                    If m.Namespace = ns Then
                        alRemove.Add(m)
                    End If
                End If
            Next
            Me.RemoveRange(alRemove)
        End Sub

        ''' <summary>
        ''' Removes a range of Method's from the collection
        ''' </summary>
        ''' <param name="al">An array of items to remove.</param>
        ''' <remarks>The InnerList cannot be modified while the collection is enumerated, so items to remove are gathered first</remarks>
        Public Sub RemoveRange(ByVal al As ArrayList)
            Dim m As Method
            ' ArrayList.Remove drops the first entry equal to m. Method does not override Equals,
            ' so that means the same object. Entries not in the collection are ignored, and a
            ' Method listed twice removes two occurrences. Passing Nothing throws.
            For Each m In al
                Me.InnerList.Remove(m)
            Next
        End Sub
    End Class


    <Serializable()> _
    Public Class Method
        ''' <summary>
        ''' RemoveCodeVars and RemoveVISDefined compare with &gt;, so every value above VISTYPE_KEEP
        ''' counts as added for user code. A new kind has to be ordered with that in mind.
        ''' </summary>
        Public Const VISTYPE_KEEP As Short = 0
        Public Const VISTYPE_CODEVAR As Short = 10
        Public Const VISTYPE_FIELD As Short = 20
        Public Const VISTYPE_GLOBAL As Short = 30

        <Xml.Serialization.XmlAttributeAttribute("VISType")> Public VISType As Short
        <Xml.Serialization.XmlAttributeAttribute("Namespace")> Public [Namespace] As String
        <Xml.Serialization.XmlAttributeAttribute("asmClass")> Public asmClass As String
        <Xml.Serialization.XmlAttributeAttribute("Name")> Public Name As String
        <Xml.Serialization.XmlAttributeAttribute("CanonicalName")> Public CanonicalName As String
        <Xml.Serialization.XmlAttributeAttribute("ShortName")> Public ShortName As String
        <Xml.Serialization.XmlAttributeAttribute("IsConstructor")> Public IsConstructor As Boolean = False
        <Xml.Serialization.XmlAttributeAttribute("ReturnType")> Public ReturnType As String
        ''' <summary>
        ''' Without an XmlAttribute mark, XmlSerializer writes TriggerIcon and pParams as child
        ''' elements rather than attributes.
        ''' </summary>
        Public TriggerIcon As Short
        ''' <summary>
        ''' Created with each Method, so callers can add parameters without a null check.
        ''' </summary>
        Public pParams As New ParameterArray
    End Class

    <Serializable()> _
    Public Class LanriVia
        <Xml.Serialization.XmlAttributeAttribute("Name")> Public Name As String
        <Xml.Serialization.XmlAttributeAttribute("ParameterType")> Public ParameterType As String
    End Class

    <Serializable(), System.Xml.Serialization.XmlInclude(GetType(LanriVia))> _
    Public Class ParameterArray
        Inherits CollectionBase

        Public Sub Add(ByVal Value As LanriVia)
            Me.InnerList.Add(Value)
        End Sub

        Public Function ItemCount() As Integer
            Return Me.InnerList.Count()
        End Function

        Default Public Property Item(ByVal Index As Integer) As LanriVia
            Get
                Return CType(Me.InnerList.Item(Index), LanriVia)
            End Get
            Set(ByVal Value As LanriVia)
                Me.InnerList.Item(Index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns -1 when the parameter object is not in the collection; matching is by reference.
        ''' </summary>
        Public Function IndexOf(ByVal str As LanriVia) As Integer
            Dim retVal As Integer

            'Search for specified item
            retVal = Me.InnerList.IndexOf(str)

            'Return location
            Return retVal
        End Function

    End Class

End Namespace
