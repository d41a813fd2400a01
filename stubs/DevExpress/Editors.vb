' Stand-in (not the vendor's code): the splitter control, written from the calls the project makes.
' It is a Windows Forms Splitter: docked between two controls, dragging it resizes them.
Namespace DevExpress.XtraEditors

    Public Class SplitterControl
        Inherits Splitter
    End Class

End Namespace
