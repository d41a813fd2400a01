Namespace AldaZo
    ''' <summary>
    ''' A window that shows the properties of the selected object in a property grid. The document
    ''' keeps one (XDocument.Properties) and closes it, and removes any from its container, when it
    ''' closes its properties.
    ''' </summary>
    Public Class PropertyForm

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public Property SelectedObject() As Object
            Get
                Return PropertyGrid1.SelectedObject
            End Get
            Set(ByVal Value As Object)
                PropertyGrid1.SelectedObject = Value
            End Set
        End Property

    End Class
End Namespace
