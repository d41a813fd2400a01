Imports System.ComponentModel

' Acting on a modal form from inside its loop, and the context a property grid hands an editor.
Friend Module Helpers

    ''' <summary>Runs action on the first shown form of type T, from inside that form's modal loop.</summary>
    Friend Function WhenShown(Of T As Form)(ByVal action As Action(Of T)) As Timer
        Dim tm As New Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms
                                    If TypeOf f Is T AndAlso f.Visible Then
                                        tm.Stop()
                                        action(CType(f, T))
                                        Exit For
                                    End If
                                Next
                            End Sub
        tm.Start()
        Return tm
    End Function

    Friend Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Opens the editor the property names, as the property grid does, and returns its value.</summary>
    Friend Function EditProperty(ByVal icon As Object, ByVal prop As String) As Object
        Dim pd As PropertyDescriptor = TypeDescriptor.GetProperties(icon)(prop)
        Dim ed As Drawing.Design.UITypeEditor = CType(pd.GetEditor(GetType(Drawing.Design.UITypeEditor)), Drawing.Design.UITypeEditor)
        Return ed.EditValue(New GridContext(icon, pd), Nothing, pd.GetValue(icon))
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
