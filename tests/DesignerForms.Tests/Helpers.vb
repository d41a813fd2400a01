Imports System.ComponentModel

' Acting on a modal form from inside its loop, and the context a property grid hands an editor.
Friend Module Helpers

    ''' <summary>
    ''' Runs action on the first shown form of type T, from inside that form's modal loop, once
    ''' ready (if given) holds for it.
    ''' </summary>
    Friend Function WhenShown(Of T As Form)(ByVal action As Action(Of T), Optional ByVal ready As Func(Of T, Boolean) = Nothing) As Timer
        Dim tm As New Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms
                                    If TypeOf f Is T AndAlso f.Visible AndAlso (ready Is Nothing OrElse ready(CType(f, T))) Then
                                        tm.Stop()
                                        action(CType(f, T))
                                        Exit For
                                    End If
                                Next
                            End Sub
        tm.Start()
        Return tm
    End Function

    ''' <summary>
    ''' Opens the property's editor as the grid does (EditProperty); on its form of type T, once
    ''' ready, fill acts as the user and then the OK button is pressed. Returns the editor's value.
    ''' </summary>
    Friend Function EditOnForm(Of T As Form)(ByVal icon As Object, ByVal prop As String, ByVal fill As Action(Of T), Optional ByVal ready As Func(Of T, Boolean) = Nothing, Optional ByVal okButton As String = "btnOK") As Object
        Using tm = WhenShown(Of T)(Sub(f)
                                       fill(f)
                                       Find(Of Button)(f, okButton).PerformClick()
                                   End Sub, ready)
            Return EditProperty(icon, prop)
        End Using
    End Function

    ''' <summary>A new job document on the designer's connection, as the designer opens one.</summary>
    Friend Function NewDocument(ByVal conn As PelreTo.PririRia.SmartConnection) As XDoc.AldaZo.XDocument
        Return New XDoc.AldaZo.XDocument("", New UserControl, Nothing, conn, 60, Nothing) With {.GridSize = 10}
    End Function

    ''' <summary>Adds an icon of the toolbox type dragType at x to doc, as a drop on the canvas does.</summary>
    Friend Function AddIcon(ByVal doc As XDoc.AldaZo.XDocument, ByVal dragType As String, ByVal x As Integer) As XDoc.AldaZo.CRObjectIcon
        Return doc.AddCRObjectIcon(New ImageList, New ImageList, True, dragType, x, 50)
    End Function

    ''' <summary>
    ''' Saves a job named name in SharedDomain under domainPath as job promotion saves a design;
    ''' the save enters the job in the domain's status file.
    ''' </summary>
    Friend Sub SaveJob(ByVal conn As PelreTo.PririRia.SmartConnection, ByVal name As String, ByVal domainPath As String)
        Dim design As New PelreTo.PririRia.RemoteDesignObject With {.JobType = "Job", .MemStream = New MemoryStream(Text.Encoding.UTF8.GetBytes("<design/>"))}
        Assert.True(New XDoc.AldaZo.JobPromo().SaveDesignDocument(conn, 30, design, New LanraTor.LanraTor.CRJobWorld(name, "\", "SharedDomain", domainPath)))
    End Sub

    ''' <summary>Removes the job SaveJob saved: its design file and its package folder.</summary>
    Friend Sub DeleteJob(ByVal name As String, ByVal domainPath As String)
        File.Delete(Path.Combine(domainPath, "SharedDomain", "Jobs", name & ".xml"))
        Directory.Delete(Path.Combine(domainPath, "SharedDomain", "Jobs", "crj_" & name), True)
    End Sub

    ''' <summary>Pumps messages until cond holds or 20 s pass; returns whether it held.</summary>
    Friend Function WaitUntil(ByVal cond As Func(Of Boolean)) As Boolean
        Dim till As Date = Now.AddSeconds(20)
        Do Until cond()
            If Now > till Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    Friend Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Opens the editor the property names, as the property grid does, writes a changed value
    ''' back through the property as the grid does, and returns the editor's value.
    ''' </summary>
    Friend Function EditProperty(ByVal icon As Object, ByVal prop As String) As Object
        Dim pd As PropertyDescriptor = TypeDescriptor.GetProperties(icon)(prop)
        Dim ed As Drawing.Design.UITypeEditor = CType(pd.GetEditor(GetType(Drawing.Design.UITypeEditor)), Drawing.Design.UITypeEditor)
        Dim old As Object = pd.GetValue(icon)
        Dim result As Object = ed.EditValue(New GridContext(icon, pd), Nothing, old)
        If Not pd.IsReadOnly AndAlso Not Equals(result, old) Then pd.SetValue(icon, result)
        Return result
    End Function

    Private Class GridContext
        Implements ITypeDescriptorContext
        Private ReadOnly m_Instance As Object
        Private ReadOnly m_Prop As PropertyDescriptor
        Public Sub New(ByVal instance As Object, ByVal prop As PropertyDescriptor)
            m_Instance = instance
            m_Prop = prop
        End Sub
        Public ReadOnly Property Container As IContainer Implements ITypeDescriptorContext.Container
        Public ReadOnly Property Instance As Object Implements ITypeDescriptorContext.Instance
            Get
                Return m_Instance
            End Get
        End Property
        Public ReadOnly Property PropertyDescriptor As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor
            Get
                Return m_Prop
            End Get
        End Property
        Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
        End Sub
        Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function
        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            Return Nothing
        End Function
    End Class
End Module
